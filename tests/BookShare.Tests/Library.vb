Imports System.Data.SQLite
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's main form as the program does (its default instance, so Biblio and the
''' other classes reach it through Form1), on a library of its own under a fresh HOME.
''' </summary>
Friend Class Library
    Implements IDisposable

    Public ReadOnly Home As String
    ''' <summary>The text of every message box shown while the library was open, answered with its default button.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>How to answer the next dialogs that are not message boxes; one left unanswered is closed.</summary>
    Public ReadOnly Dialogs As New Queue(Of Action(Of Form))
    ''' <summary>The buttons that answer the next message boxes; one left unanswered is closed.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly Answering As New HashSet(Of Form)
    Private WithEvents Watcher As New Timer With {.Interval = 100}

    ''' <summary>
    ''' Mono reads HOME (My Documents) once per process, so the test command gives it a scratch
    ''' folder, and each library starts by emptying the program's folder there.
    ''' </summary>
    Public Sub New()
        Home = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        If Not Home.StartsWith(Path.GetTempPath()) Then Throw New InvalidOperationException("Run the tests with HOME set to a scratch folder, as README says.")
        If Directory.Exists(Path.Combine(Home, "BookShare")) Then Directory.Delete(Path.Combine(Home, "BookShare"), True)
        Watcher.Start()
    End Sub

    Public ReadOnly Property DataDir As String
        Get
            Return Path.Combine(Home, "BookShare", "database")
        End Get
    End Property

    ''' <summary>Shows the main form: its Load builds the screens on the user's database.</summary>
    Public Function Start() As Book_Share.Form1
        Dim form As Book_Share.Form1 = Book_Share.My.MyProject.Forms.Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Closes the main form as the user does; the next Start makes a new one.</summary>
    Public Sub [Stop]()
        Book_Share.My.MyProject.Forms.Form1.Close()
        Book_Share.My.MyProject.Forms.Form1 = Nothing
    End Sub

    Public Function Query(sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using con As New SQLiteConnection("Data Source=" & Path.Combine(DataDir, "BookShare.db"))
            con.Open()
            Using reader = New SQLiteCommand(sql, con).ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    ''' <summary>A private field of the form or of its base classes (a WithEvents one is stored as "_" and its name).</summary>
    Public Shared Function Field(Of T)(target As Object, name As String) As T
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim type = target.GetType()
        Dim info = If(type.GetField(name, flags), type.GetField("_" & name, flags))
        Do While info Is Nothing
            type = type.BaseType
            info = type.GetField(name, flags)
        Loop
        Return CType(info.GetValue(target), T)
    End Function

    ''' <summary>Calls a method of the form, private ones too.</summary>
    Public Shared Function [Call](target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    ''' <summary>Clicks a control or menu item of the form as the user does; the handlers get it as sender.</summary>
    Public Shared Sub Click(target As Object, name As String)
        Dim item = Field(Of Object)(target, name)
        If TypeOf item Is ToolStripItem Then
            DirectCast(item, ToolStripItem).PerformClick()
        Else
            [Call](item, "OnClick", EventArgs.Empty)
        End If
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles Watcher.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
            Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
            If text IsNot Nothing Then
                Messages.Add(CStr(text.GetValue(box)))
                If Answers.Count > 0 Then box.DialogResult = Answers.Dequeue() Else box.Close()
            ElseIf Answering.Contains(box) Then
                Continue For
            ElseIf Dialogs.Count > 0 Then
                ' Answered from the dialog's own loop, so this timer goes on answering the message
                ' boxes that the answer opens.
                Dim answer = Dialogs.Dequeue()
                Answering.Add(box)
                box.BeginInvoke(Sub()
                                    answer(box)
                                    Answering.Remove(box)
                                End Sub)
            Else
                box.Close()
            End If
        Next
    End Sub

    ''' <summary>Presses the button of a dialog that shows this text.</summary>
    Public Shared Sub Press(box As Control, text As String)
        For Each child As Control In box.Controls
            If TypeOf child Is Button AndAlso child.Text = text Then
                DirectCast(child, Button).PerformClick()
                Return
            End If
            Press(child, text)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Watcher.Dispose()
        If Book_Share.My.MyProject.Forms.Form1 IsNot Nothing Then [Stop]()
    End Sub
End Class
