' Wraps one SQLite book database: the constructor builds or checks the schema, and the methods
' read lists, add and edit authors, books and borrowers, record loans, returns and restocking, and
' run an inventory. Methods that run statements open the shared connection Con for their own work
' and close it before returning, so a method that calls CheckDewey, CheckAuthor or BookFillDataset
' must do so while Con is closed. A book's loan status is never stored on the book: each change
' appends a Moves row, and the row with the highest MovesID gives the current status. Inventory
' work goes through LaunchInventory, CorrectInventory and FinalizeInventory in that order.
Imports System.Data.Common
Imports System.Data
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.IO

''' <summary>
''' Each instance is built around one file path; the constructor either seeds a new schema or only
''' checks an existing one, and ValidTable reports the outcome.
''' </summary>
Public Class Biblio

    ''' <summary>
    ''' Single connection for every statement; each method opens it and closes it before returning,
    ''' because opening an already open connection throws. RenameDatabase can replace it with one on
    ''' another file, or dispose it and set it to Nothing.
    ''' </summary>
    Dim Con As System.Data.SQLite.SQLiteConnection
    ''' <summary>
    ''' Adapter created by CreateTableau for the Dewey table and handed out through
    ''' TableauDataAdapter.
    ''' </summary>
    Dim da As System.Data.SQLite.SQLiteDataAdapter
    ''' <summary>
    ''' Dataset that CreateTableau clears and refills with the Dewey table; LaunchInventory and
    ''' FinalizeInventory declare a local ds that hides this one.
    ''' </summary>
    Dim ds As New System.Data.DataSet
    ''' <summary>
    ''' Read from Form1.UserSettings once, when the instance is created; Gestion_User,
    ''' GestionLoc_User and Database_User drive the status chosen for books, the required location
    ''' fields and the picture file names.
    ''' </summary>
    Dim UserSettings As UserOption = Form1.UserSettings
    ''' <summary>
    ''' Row id of the last book inserted by AddBook, read back with last_insert_rowid.
    ''' </summary>
    Dim _Identifiant As Int32
    ''' <summary>
    ''' Set by CheckTable: True after the creation pass, or after the check pass finds all ten
    ''' tables.
    ''' </summary>
    Dim _ValidTable As Boolean = False

    ''' <summary>
    ''' The path must pass IsValidFileNameOrPath, so its directory must already exist; with the
    ''' default connection settings SQLite creates the file on first open when it is absent.
    ''' FirstTime chooses between building the schema with its seed rows (CheckTable 1) and only
    ''' counting the expected tables (CheckTable 2).
    ''' </summary>
    Sub New(ByVal Fichier As String, ByVal FirstTime As Boolean)
        If IsValidFileNameOrPath(Fichier) = True Then
            Dim datasource As String = "Data Source=" & Fichier
            Con = New SQLite.SQLiteConnection(datasource)
            If FirstTime = True Then
                CheckTable(1)
            Else
                CheckTable(2)
            End If
        Else
            Dim argEx As ArgumentException = New ArgumentException("Le chemin d'accès n'est pas valide", "Fichier")
            Throw argEx
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty adapter when CreateTableau hasn't run yet, so callers never receive
    ''' Nothing; after CreateTableau it returns the adapter bound to the Dewey SELECT.
    ''' </summary>
    Public ReadOnly Property TableauDataAdapter() As System.Data.SQLite.SQLiteDataAdapter
        Get
            If IsNothing(da) = True Then
                da = New System.Data.SQLite.SQLiteDataAdapter
            End If
            Return da
        End Get
    End Property

    ''' <summary>
    ''' Holds whatever CreateTableau last loaded, and is empty until then.
    ''' </summary>
    Public ReadOnly Property TableauDataSet() As DataSet
        Get
            Return ds
        End Get
    End Property
    ''' <summary>
    ''' Meaningful only after AddBook created a book; editing a book or a failed insert leaves the
    ''' previous value.
    ''' </summary>
    Public ReadOnly Property Identifiant() As Int32
        Get
            Return _Identifiant
        End Get
    End Property


    Public ReadOnly Property ValidTable() As Boolean
        Get
            Return _ValidTable
        End Get
    End Property


    ''' <summary>
    ''' Type 1 creates every table with IF NOT EXISTS and seeds default rows; type 2 reads
    ''' sqlite_master and sets _ValidTable only when all ten table names are found. Any other value
    ''' does nothing.
    ''' </summary>
    Private Sub CheckTable(ByVal Type As Integer)

        Select Case Type
            Case 1
                ' SQLite does not enforce VARCHAR lengths, so the sizes here don't cap stored
                ' text. BookAuthorID, BookGenreID, BookFondID and BookStateID hold ids from
                ' Author, Genre, Fond and State, with no declared foreign keys.
                Dim tableauCommande As String = "CREATE TABLE IF NOT EXISTS Book (BookID INTEGER PRIMARY KEY ASC NOT NULL, BookTitle VARCHAR(50), BookAuthorID INTEGER, BookEditor VARCHAR(30), BookReleaseYear INTEGER, BookAcquisitionYear INTEGER, BookGenreID INTEGER, BookReference VARCHAR(10), BookPages INTEGER, BookLocation VARCHAR(20), BookTome VARCHAR(10), BookTags VARCHAR(50), BookChildTags VARCHAR(50), BookResume VARCHAR(8192), BookCotation VARCHAR(20), BookFondID VARCHAR(20), BookStateID INTEGER, BookStateDetail VARCHAR(128), BookCover VARCHAR(20));"
                Dim tableauCommande0 As String = "CREATE TABLE IF NOT EXISTS Author (AuthorID INTEGER PRIMARY KEY ASC NOT NULL, AuthorName VARCHAR(50), AuthorBirthDate VARCHAR(13), AuthorBirthPlace VARCHAR(30), AuthorDeathDate VARCHAR(13), AuthorDeathPlace VARCHAR(30), AuthorNationality VARCHAR(30), AuthorWikiLink VARCHAR(50), AuthorPic VARCHAR(50));"
                ' Author row 0, Choisir Auteur, is left out of author lists by the AuthorID > 0
                ' filters elsewhere. Its key is fixed, so on a database that already has it this
                ' insert fails and only shows a message.
                Dim tableauCommande2 As String = "INSERT INTO Author (AuthorID, AuthorName) VALUES (0, 'Choisir Auteur');"
                Dim tableauCommande3 As String = "CREATE TABLE IF NOT EXISTS Genre (GenreID INTEGER PRIMARY KEY ASC NOT NULL, GenreName VARCHAR(30));"
                Dim tableauCommande4 As String = "CREATE TABLE IF NOT EXISTS State (StateID INTEGER PRIMARY KEY ASC NOT NULL, StateName VARCHAR(30));"
                ' On a fresh table these rows get StateID 1 and 2. Seed inserts without fixed keys
                ' run unconditionally, so another creation pass on the same file adds them a
                ' second time.
                Dim tableauCommande5 As String = "INSERT INTO State (StateName) VALUES ('Perdu'),('Detruit');"
                Dim tableauCommande6 As String = "CREATE TABLE IF NOT EXISTS Status (StatusID INTEGER PRIMARY KEY ASC NOT NULL, StatusName VARCHAR(30));"
                ' Insertion order fixes the StatusID values on a fresh table: 1 Création, 2 Stock,
                ' 3 Pas Localisé, 4 Emprunté, 5 Retourné, 6 Annulé. Other methods use these
                ' numbers directly: 1 when a book is created, 2 or 3 when it is stocked, 4 for
                ' books currently on loan.
                Dim tableauCommande7 As String = "INSERT INTO Status (StatusName) VALUES ('Création'),('Stock'),('Pas Localisé'),('Emprunté'),('Retourné'),('Annulé');"
                Dim tableauCommande8 As String = "CREATE TABLE IF NOT EXISTS Fond (FondID INTEGER PRIMARY KEY ASC NOT NULL, FondName VARCHAR (50));"
                ' This row gets FondID 1, which AddBook substitutes when no fond is chosen (FondID
                ' 0).
                Dim tableauCommande9 As String = "INSERT INTO Fond (FondName) VALUES ('Aucun Fond');"
                Dim tableauCommande10 As String = "CREATE TABLE If NOT EXISTS Role (RoleID INTEGER PRIMARY KEY ASC NOT NULL, RoleName VARCHAR (50));"
                ' Value is UNIQUE, so the seed insert below fails as a whole if the two settings
                ' lists share a value.
                Dim tableauCommande11 As String = "CREATE TABLE IF Not EXISTS Dewey (DeweyID INTEGER PRIMARY KEY ASC Not NULL, Value VARCHAR(7) UNIQUE Not NULL, Definition VARCHAR(100));"
                Dim tableauCommande12 As String = "CREATE TABLE IF Not EXISTS Emprunteur (EmprunteurID INTEGER PRIMARY KEY ASC Not NULL, Name VARCHAR(40), FirstName VARCHAR(40), Pseudo VARCHAR(40), Age INTEGER, Sexe VARCHAR(10), RoleID INTEGER, Classe VARCHAR(40), Active INTEGER);"
                ' These rows get EmprunteurID 1 and 2: moves made by the program itself use 1,
                ' inventory corrections use 2, and borrower lists skip both with EmprunteurID > 2.
                Dim tableauCommande13 As String = "INSERT INTO Emprunteur (Name, FirstName) VALUES ('System', ''),('Inventory', '');"
                ' Moves is only ever appended to; for each book, the row with the highest MovesID
                ' gives its current status. Where this class builds MoveDate, it is text in
                ' yyyy-MM-dd HH:mm:ss form.
                Dim tableauCommande14 As String = "CREATE TABLE IF NOT EXISTS Moves (MovesID INTEGER PRIMARY KEY ASC NOT NULL, BookID INTEGER, StatusID INTEGER, EmprunteurID INTEGER, MoveDate TEXT);"
                ' One command object runs each statement in turn by changing CommandText.
                Dim cmd As System.Data.SQLite.SQLiteCommand = Con.CreateCommand
                Dim tmp As String
                Dim dewey_split(2) As String
                cmd.CommandText = tableauCommande
                Con.Open()
                ' Each statement has its own Try, so a failure shows a message and the remaining
                ' statements still run; they are not grouped in a transaction.
                Try

                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Book]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande0
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Author]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande2
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible d'insérer les valeurs par défaut de la Table [Auteur]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande3
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Genre]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande4
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [State]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande5
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible d'insérer les valeurs par défaut de la Table [State]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande6
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Status]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande7
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible d'insérer les valeurs par défaut de la Table [Status]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande8
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Fond]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande9
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible d'insérer les valeurs par défaut de la Table [Fond]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande10
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Role]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande11
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Dewey]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande12
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Emprunteur]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande13
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible d'insérer les valeurs par défaut de la Table [Emprunteur]" & vbNewLine & ex.Message)
                End Try
                cmd.CommandText = tableauCommande14
                Try
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table [Moves]" & vbNewLine & ex.Message)
                End Try

                ' Builds one multi-row insert from the Dewey_app and Dewey2_app settings, each
                ' entry in value|definition form. Single quotes are doubled for SQL: the entry
                ' X|l'Y becomes ('X','l''Y'),.
                tableauCommande11 = "INSERT INTO Dewey (Value, Definition) VALUES "
                Try
                    For Each entry As String In My.Settings.Dewey_app
                        tmp = entry
                        ' An entry without a | gives a one-element array, so index 1 throws and
                        ' the whole Dewey seed is skipped with a message.
                        dewey_split = Split(tmp, "|")
                        tableauCommande11 += "('" & Replace(dewey_split(0), "'", "''") & "','" & Replace(dewey_split(1), "'", "''") & "'),"
                    Next
                    For Each entry As String In My.Settings.Dewey2_app
                        tmp = entry
                        dewey_split = Split(tmp, "|")
                        tableauCommande11 += "('" & Replace(dewey_split(0), "'", "''") & "','" & Replace(dewey_split(1), "'", "''") & "'),"
                    Next
                    ' Removes the trailing comma. With both lists empty it cuts the space after
                    ' VALUES instead, and the incomplete statement fails into the Catch.
                    tableauCommande11 = tableauCommande11.Substring(0, tableauCommande11.Length - 1)
                    cmd.CommandText = tableauCommande11
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible d'insérer les valeurs par défaut de la Table [Dewey]" & vbNewLine & ex.Message & vbNewLine & ex.ToString)
                Finally
                    ' Closes the connection opened before the first CREATE, whether or not the
                    ' Dewey seed worked.
                    Con.Close()
                End Try
                ' Set regardless of the individual failures above, which are only shown to the
                ' user.
                _ValidTable = True

            Case 2
                Con.Open()
                Dim OkTable As Integer = 0
                Dim cmd As System.Data.SQLite.SQLiteCommand
                ' Lists every table in the file, including ones this class doesn't check, such as
                ' Inventory or the full-text search tables and their internal tables.
                Dim tableauCommande3 As String = "SELECT name FROM sqlite_master WHERE type='table'"
                cmd = Con.CreateCommand
                cmd.CommandText = tableauCommande3
                Try
                    Dim SqlResult As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
                    ' HasRows False means the file has no tables at all, e.g. a new empty file.
                    If SqlResult.HasRows = True Then

                        While SqlResult.Read
                            ' Table names are unique in sqlite_master, so each of the ten cases
                            ' can add at most one and a count of 10 means all are present; other
                            ' names are ignored.
                            Select Case SqlResult.GetString(0)
                                Case "Book"
                                    OkTable += 1
                                Case "Author"
                                    OkTable += 1
                                Case "Genre"
                                    OkTable += 1
                                Case "State"
                                    OkTable += 1
                                Case "Status"
                                    OkTable += 1
                                Case "Fond"
                                    OkTable += 1
                                Case "Role"
                                    OkTable += 1
                                Case "Dewey"
                                    OkTable += 1
                                Case "Emprunteur"
                                    OkTable += 1
                                Case "Moves"
                                    OkTable += 1

                            End Select
                        End While
                        If OkTable = 10 Then
                            _ValidTable = True
                        Else
                            _ValidTable = False
                        End If
                    Else
                        _ValidTable = False
                    End If
                Catch ex As Exception
                    ' A failed query is only logged; _ValidTable keeps its current value, False
                    ' unless set earlier.
                    Debug.WriteLine(ex.Message)
                End Try

                Con.Close()
        End Select


    End Sub

    ''' <summary>
    ''' Accepts xxx[.yyy]-AAA or letters-AAA: the text must split on - into exactly two parts, the
    ''' first part must be a number or one of A, C, R, P, T, BD, PL, and that first part must exist
    ''' in the Dewey table. Each failure shows a message and returns False. Example: 843.9-HUG
    ''' splits into 843.9 and HUG and passes if Dewey holds 843.9; BD-HER passes the format test but
    ''' still needs a BD row in Dewey; 843-HU-G has three parts and is rejected.
    ''' </summary>
    Public Function CheckDewey(ByVal CotationDewey As String) As Boolean
        Dim retour As Boolean = True
        Dim ResultDewey() As String = Split(CotationDewey, "-")
        Dim NumDewey As Double
        If ResultDewey.Length <> 2 Then
            MsgBox("La Cotation Dewey est invalide" & vbNewLine & "Format Valide : xxx[.yyy]-AAA" & vbNewLine & "xxx : Valeur de la cotation" & vbNewLine & "[.yyy] : Optionnel, Décimale de la cotation (sans les [])" & vbNewLine & "AAA : 3 premières lettres du nom de l'auteur" & vbNewLine & vbNewLine & "Autre Format Valide : AA-AAA" & vbNewLine & "AA Une ou deux lettres spécifiant la Nature du Livre" & vbNewLine & "AAA : 3 premières lettres du nom de l'auteur")
            Return False
        Else
            'Pas un Numéro de Cotation
            If Double.TryParse(ResultDewey(0), NumDewey) = False Then
                'Verification du Format Autre
                If ResultDewey(0) Like "[ACRPT]" = False And ResultDewey(0) Like "BD" = False And ResultDewey(0) Like "PL" = False Then
                    ' Reached when the first part neither parses as a Double under the current
                    ' culture's number format nor matches a single letter from the Like set
                    ' [ACRPT], BD or PL.
                    MsgBox("La Cotation Dewey est invalide" & vbNewLine & "Format Valide : xxx[.yyy]-AAA" & vbNewLine & "xxx : Valeur de la cotation" & vbNewLine & "[.yyy] : Optionnel, Décimale de la cotation (sans les [])" & vbNewLine & "AAA : 3 premières lettres du nom de l'auteur" & vbNewLine & vbNewLine & "Autre Format Valide : AA-AAA" & vbNewLine & "AA Une ou deux lettres spécifiant la Nature du Livre" & vbNewLine & "AAA : 3 premières lettres du nom de l'auteur")
                    Return False
                End If

            End If

            'Vérification de la Valeur de la Cotation dans la Base de données
            Con.Open()
            Try
                Dim cmd As System.Data.SQLite.SQLiteCommand
                ' Without wildcards, SQLite's LIKE acts as an equality test that ignores ASCII
                ' letter case, so bd finds a BD row; a % or _ typed into the cotation acts as a
                ' wildcard.
                cmd = New System.Data.SQLite.SQLiteCommand("SELECT * FROM Dewey WHERE Value LIKE @VALUE;", Con)
                cmd.Parameters.Add("@VALUE", DbType.String).Value = ResultDewey(0)
                Dim Sql As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader()
                ' Only the existence of a row matters; its content isn't read.
                If Sql.HasRows = False Then
                    MsgBox("La Valeur de Cotation n'est pas définie dans la Table [Dewey]" & vbNewLine & "Veuillez ajouter cette Valeur dans la Table [Dewey] avant de poursuivre")
                    retour = False
                End If
                Sql.Close()
            Catch ex As Exception
                ' If the query throws, the error is only logged and retour stays True, so the
                ' cotation is accepted.
                Debug.WriteLine(ex.Message)
            End Try
            Con.Close()

            Return retour
        End If

    End Function

    ''' <summary>
    ''' Runs any SELECT text on Con and returns the filled dataset. On failure it shows the error
    ''' with the SQL text and returns an empty DataSet with no tables, which LaunchInventory detects
    ''' through Tables.Count = 0. Con must be closed when this is called.
    ''' </summary>
    Public Function BookFillDataset(ByVal BookFillSQLString As String) As DataSet
        Dim BookFilljeu As DataSet = New DataSet
        Try
            Con.Open()
            Dim BookFillAdapter As SQLite.SQLiteDataAdapter = New SQLite.SQLiteDataAdapter(BookFillSQLString, Con)
            ' Fill adds the result as the first table, which callers read as Tables(0).
            BookFillAdapter.Fill(BookFilljeu)
        Catch ex As Exception
            MsgBox("Impossible de charger les données" & vbNewLine & ex.Message & vbNewLine & BookFillSQLString, MsgBoxStyle.OkOnly, vbNullString)
        Finally
            Con.Close()
        End Try

        Return BookFilljeu
    End Function

    Public Function BookFillDataset(ByVal BookFillSQLString As String, ByVal BookFillParameter As String) As DataSet
        Dim BookFilljeu As DataSet = New DataSet

        Try
            Con.Open()
            Dim BookFillAdapter As SQLite.SQLiteDataAdapter = New SQLite.SQLiteDataAdapter(BookFillSQLString, Con)
            Dim BookFillSqlParameters As SQLite.SQLiteParameterCollection = BookFillAdapter.SelectCommand.Parameters

            BookFillSqlParameters.Add("@Parameter", DbType.String).Value = BookFillParameter
            BookFillAdapter.Fill(BookFilljeu)
        Catch ex As Exception
            MsgBox("Impossible de charger les données" & vbNewLine & ex.Message & vbNewLine & BookFillSQLString, MsgBoxStyle.OkOnly, vbNullString)

        Finally
            Con.Close()
        End Try


        Return BookFilljeu
    End Function
    Public Function BookFillDataset(ByVal BookFillSQLString As String, ByVal BookFillParameter As List(Of String)) As DataSet
        Dim BookFilljeu As DataSet = New DataSet

        Try
            Con.Open()
            Dim i As Int32 = 0
            Dim BookFillAdapter As SQLite.SQLiteDataAdapter = New SQLite.SQLiteDataAdapter(BookFillSQLString, Con)
            Dim BookFillSqlParameters As SQLite.SQLiteParameterCollection = BookFillAdapter.SelectCommand.Parameters

            For Each sqlValue In BookFillParameter
                ' Reads the item by index i, which equals sqlValue because i counts iterations
                ' from 0.
                BookFillSqlParameters.Add("@Parameter" & i & "", DbType.String).Value = BookFillParameter(i)
                i = i + 1
            Next

            BookFillAdapter.Fill(BookFilljeu)
        Catch ex As Exception
            MsgBox("Impossible de charger les données" & vbNewLine & ex.Message & vbNewLine & BookFillSQLString, MsgBoxStyle.OkOnly, vbNullString)
        Finally
            Con.Close()
        End Try

        Return BookFilljeu
    End Function

    ''' <summary>
    ''' Builds the autocomplete list for one search screen from several single-column queries,
    ''' appended in query order without removing duplicates or empty strings. Auteur, Livre,
    ''' Emprunteur and Editor choose the sources, Null gives a list holding one empty string, and
    ''' any other value an empty list. Each query opens and closes the connection through
    ''' BookFillDataset, and reads Tables(0), which doesn't exist when that call failed.
    ''' </summary>
    Public Function FillSearchCollection(ByVal Type As String) As AutoCompleteStringCollection
        Dim FillSearchjeu As DataSet
        Dim FillSearchRow As DataRow
        Dim FillSearchJeuAuto As AutoCompleteStringCollection = New AutoCompleteStringCollection

        Select Case Type
            Case "Auteur"
                ' AuthorID > 0 leaves out the seeded Choisir Auteur row.
                FillSearchjeu = BookFillDataset("SELECT AuthorName FROM Author WHERE AuthorID > 0")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT AuthorBirthPlace FROM Author WHERE AuthorID > 0")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT AuthorDeathPlace FROM Author WHERE AuthorID > 0")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
            Case "Livre"
                FillSearchjeu = BookFillDataset("SELECT BookTitle FROM Book")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                ' This query has no AuthorID filter, so the Choisir Auteur row is offered as well.
                FillSearchjeu = BookFillDataset("SELECT AuthorName FROM Author")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT BookEditor FROM Book")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT GenreName FROM Genre")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT BookTags FROM Book")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    ' Tags are stored comma-separated and split without trimming: a,b gives a and
                    ' b, while a, b gives a second entry starting with a space; an empty tag field
                    ' adds one empty string.
                    FillSearchJeuAuto.AddRange(Split(FillSearchRow(0).ToString, ","))
                Next
                FillSearchjeu = BookFillDataset("SELECT BookChildTags FROM Book")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.AddRange(Split(FillSearchRow(0).ToString, ","))
                Next
                FillSearchjeu = BookFillDataset("SELECT StateName FROM State")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT FondName FROM Fond")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
            Case "Emprunteur"
                FillSearchjeu = BookFillDataset("SELECT RoleName FROM Role")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                ' Ids 1 and 2 are the seeded System and Inventory rows; only borrowers with Active
                ' = 1 are offered.
                FillSearchjeu = BookFillDataset("SELECT FirstName FROM Emprunteur WHERE EmprunteurID > 2 AND Active = 1")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT Name FROM Emprunteur WHERE EmprunteurID > 2 AND Active = 1")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                FillSearchjeu = BookFillDataset("SELECT Pseudo FROM Emprunteur WHERE EmprunteurID > 2 AND Active = 1")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                ' In SQLite, || yields NULL when either name is NULL, and ToString turns that
                ' DBNull into an empty entry.
                FillSearchjeu = BookFillDataset("SELECT FirstName || ' ' || Name AS EmprunteurName FROM Emprunteur WHERE EmprunteurID > 2 AND Active = 1")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
                ' For each book, joins only its Moves row with the highest MovesID and keeps the
                ' book when that row has StatusID 4, so only titles currently on loan are listed.
                ' The same latest-move subquery appears in FillVirtualTable and LaunchInventory.
                FillSearchjeu = BookFillDataset("SELECT Book.BookTitle AS BookTitle FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 4")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
            Case "Editor"
                ' GROUP BY lists each editor once, with all NULL editors forming one group.
                FillSearchjeu = BookFillDataset("SELECT Book.BookEditor AS Editor From Book GROUP BY Book.BookEditor")
                For Each FillSearchRow In FillSearchjeu.Tables(0).Rows
                    FillSearchJeuAuto.Add(FillSearchRow(0).ToString)
                Next
            Case "Null"
                FillSearchJeuAuto.Add("")
        End Select

        Return FillSearchJeuAuto
    End Function

    ''' <summary>
    ''' Rebuilds one FTS3 full-text table from the base tables: create it if missing, empty it, copy
    ''' the current rows. The copy is a snapshot, so later changes only show after another rebuild.
    ''' Returns False after showing the error; an unknown type does nothing and returns True.
    ''' </summary>
    Public Function FillVirtualTable(ByVal Type As String) As Boolean
        Dim cmd As System.Data.SQLite.SQLiteCommand = Con.CreateCommand
        Dim tmp As String
        Select Case Type
            Case "Auteur"
                Try
                    Con.Open()
                    tmp = "CREATE VIRTUAL TABLE IF NOT EXISTS AuthorSearch USING fts3(AuthorID, AuthorName, AuthorBirthPlace, AuthorDeathPlace);"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                    ' Emptying the table first keeps each id from appearing twice after repeated
                    ' calls.
                    tmp = "DELETE FROM AuthorSearch;"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                    tmp = "INSERT INTO AuthorSearch (AuthorID, AuthorName, AuthorBirthPlace, AuthorDeathPlace) SELECT AuthorID, AuthorName, AuthorBirthPlace, AuthorDeathPlace FROM Author WHERE AuthorID > 0;"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table indexée virtuelle." & vbNewLine & ex.Message & vbNewLine & ex.ToString)
                    Return False
                Finally
                    Con.Close()
                End Try
            Case "Livre"
                Try
                    Con.Open()
                    tmp = "CREATE VIRTUAL TABLE IF NOT EXISTS BookSearch USING fts3(BookID, BookTitle, AuthorName, BookEditor, GenreName, BookTags, BookChildTags, BookReference, BookLocation, BookCotation, BookResume, FondName, StateName);"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                    tmp = "DELETE FROM BookSearch;"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                    ' LEFT JOINs keep books whose author, genre, fond or state id has no match;
                    ' those columns come through as NULL.
                    tmp = "INSERT INTO BookSearch (BookID, BookTitle, AuthorName, BookEditor, GenreName, BookTags, BookChildTags, BookReference, BookLocation, BookCotation, BookResume, FondName, StateName) SELECT Book.BookID, Book.BookTitle, Author.AuthorName, Book.BookEditor, Genre.GenreName, Book.BookTags, Book.BookChildTags, Book.BookReference, Book.BookLocation, Book.BookCotation, Book.BookResume, Fond.FondName, State.StateName FROM Book LEFT JOIN Author ON Book.BookAuthorID = Author.AuthorID LEFT JOIN Genre ON Book.BookGenreID = Genre.GenreID LEFT JOIN Fond ON Book.BookFondID = Fond.FondID LEFT JOIN State ON Book.BookStateID = State.StateID;"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table indexée virtuelle." & vbNewLine & ex.Message & vbNewLine & ex.ToString)
                    Return False
                Finally
                    Con.Close()
                End Try
            Case "Emprunteur"
                Try
                    Con.Open()
                    tmp = "CREATE VIRTUAL TABLE IF NOT EXISTS EmprunteurSearch USING fts3(EmprunteurID, FirstName, Name, Pseudo, Role, Classe, BookTitle);"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                    tmp = "DELETE FROM EmprunteurSearch;"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                    ' The subquery lists each title currently on loan with its borrower, by the
                    ' latest-move rule with StatusID 4. The LEFT JOIN gives one row per loaned
                    ' book for a borrower with several loans and one row with a NULL BookTitle for
                    ' a borrower with none; only active borrowers past the two seeded rows are
                    ' copied.
                    tmp = "INSERT INTO EmprunteurSearch (EmprunteurID, FirstName, Name, Pseudo, Role, Classe, BookTitle) SELECT Emprunteur.EmprunteurID AS EmprunteurID, Emprunteur.FirstName AS FirstName, Emprunteur.Name AS Name, Emprunteur.Pseudo AS Pseudo, Role.RoleName AS Role, Emprunteur.Classe AS Classe, SubTable.BookTitle AS BookTitle FROM Emprunteur LEFT JOIN Role ON Emprunteur.RoleID = Role.RoleID LEFT JOIN (SELECT Book.BookTitle AS BookTitle, Moves.EmprunteurID AS EmprunteurID FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) WHERE Moves.StatusID = 4) SubTable ON Emprunteur.EmprunteurID = SubTable.EmprunteurID WHERE Emprunteur.EmprunteurID > 2 AND Emprunteur.Active = 1;"
                    cmd.CommandText = tmp
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Impossible de créer la Table indexée virtuelle." & vbNewLine & ex.Message & vbNewLine & ex.ToString)
                    Return False
                Finally
                    Con.Close()
                End Try


        End Select
        Return True

    End Function
    ''' <summary>
    ''' Returns True only when the text has no character from Path.GetInvalidPathChars and its
    ''' directory part exists; the file itself need not exist. A bare name such as biblio.db has an
    ''' empty directory part, which Directory.Exists reports as missing, so it is rejected. InStr
    ''' returns 0 when the character is absent.
    ''' </summary>
    Public Function IsValidFileNameOrPath(ByVal name As String) As Boolean
        If name Is Nothing Then
            Return False
        End If

        ' Check for invalid characters in path.
        For Each badChar As Char In Path.GetInvalidPathChars
            If InStr(name, badChar) > 0 Then
                Return False
            End If
        Next

        ' If name includes directories, make sure they all exist.
        Dim dir As String = Path.GetDirectoryName(name)
        If Directory.Exists(dir) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Validates the form values, then inserts a new author when ID is 0 or updates author ID
    ''' otherwise, giving the picture file its standard name. A year of 0 means no date: an empty
    ''' string is stored. Dates are stored as day/month/year era text: 5, 3, 1802 and AD give
    ''' 5/3/1802 AD. Returns False after a message when validation fails; database errors after
    ''' validation are only logged and it still returns True.
    ''' </summary>
    Public Function AddAuthor(ByVal ID As Int32, ByVal Nom As String, ByVal BirthDay As Int32, ByVal BirthMonth As Int32, ByVal BirthYear As Int32, ByVal BirthEra As String, ByVal DeathDay As Int32, ByVal DeathMonth As Int32, ByVal DeathYear As Int32, ByVal DeathEra As String, ByVal Dead As Boolean, ByVal BirthPlace As String, ByVal DeathPlace As String, ByVal Nationality As String, ByVal Wiki As String, ByVal PicFile As String, ByVal AuthorDir As String) As Boolean
        ' Seven slots; CheckAuthor fills indices 0 to 5 from the first author with the same name.
        Dim Existing(6) As String
        Dim dateNaissance As String
        Dim dateDeces As String
        If Nom = vbNullString Then
            MsgBox("Le Champ Nom ne peut être vide")
            Return False
        End If
        'Verification de la Date de Naissance
        If BirthYear > 0 Then
            If IsValidDate(BirthDay, BirthMonth, BirthYear) = False Then
                MsgBox("La Date de Naissance n'est pas valide")
                Return False
            End If
            ' Compares the year alone, without the era, so any year above the current one is
            ' refused.
            If BirthYear > Year(Today) Then
                MsgBox("La date de Naissance ne peut être dans le futur")
                Return False
            End If
            dateNaissance = BirthDay & "/" & BirthMonth & "/" & BirthYear & " " & BirthEra
        Else
            dateNaissance = ""
        End If
        'Verification de la date de Décès
        If Dead = False Then
            dateDeces = ""
        Else
            ' Death data is used only when Dead is set and a death year is given; otherwise the
            ' death date is stored empty and no age check runs.
            If DeathYear > 0 Then
                If IsValidDate(DeathDay, DeathMonth, DeathYear) = False Then
                    MsgBox("La date de Décès n'est pas valide")
                    Return False
                End If
                If DeathYear > Year(Today) Then
                    MsgBox("La date de Décès ne peut être dans le futur")
                    Return False
                End If
                dateDeces = DeathDay & "/" & DeathMonth & "/" & DeathYear & " " & DeathEra
                'VERIFICATION SI AGE SUPERIEUR A 12 ANS
                If BirthEra = "BC" And DeathEra = "BC" Then 'Deces avant BC
                    ' Both BC: years count down, so the birth year must be at least 12 above the
                    ' death year. Born 100 BC, died 90 BC: 100 < 102, refused; died 80 BC: 100 <
                    ' 92 is false, accepted.
                    If BirthYear < DeathYear + 12 Then
                        MsgBox("L'âge de l'auteur doit être supérieur à 12 ans")
                        Return False
                    End If
                ElseIf BirthEra = "BC" And DeathEra = "AD" Then
                    ' Birth BC, death AD: the age is taken as the sum of both years. 5 BC to 5 AD
                    ' gives 10 < 12, refused.
                    If BirthYear + DeathYear < 12 Then
                        MsgBox("L'âge de l'auteur doit être supérieur à 12 ans")
                        Return False
                    End If
                ElseIf BirthEra = "AD" And DeathEra = "AD" Then
                    ' Both AD: born 1900, died 1910 gives 1912 > 1910, refused; a death in 1912
                    ' passes.
                    If BirthYear + 12 > DeathYear Then
                        MsgBox("L'âge de l'auteur doit être supérieur à 12 ans")
                        Return False
                    End If
                Else
                    ' Reached for a birth AD with a death BC, and for any era text other than
                    ' exactly BC or AD.
                    MsgBox("La date de Décès ne peut être inférieure à la Date de naissance")
                    Return False
                End If
            Else
                dateDeces = ""
            End If
        End If

        ' New author: a same-name match only asks for confirmation, so duplicate names are stored
        ' when the user answers Yes. CheckAuthor opens and closes Con itself, so it must run
        ' before the Con.Open below.
        If ID = 0 Then
            If CheckAuthor(Existing, Nom) = True Then
                If MsgBox("Un auteur avec ce nom existe déjà dans la base de données." & vbNewLine & "Nom : " & Existing(0) & vbNewLine & "Date de Naissance : " & Existing(1) & vbNewLine & "Lieu de Naissance : " & Existing(2) & vbNewLine & "Date de Décès : " & Existing(3) & vbNewLine & "Lieu de Décès : " & Existing(4) & vbNewLine & "Nationalité : " & Existing(5) & vbNewLine & "Poursuivre la création ?", MsgBoxStyle.YesNo, "Auteur existant") = MsgBoxResult.No Then
                    Return False
                End If
            End If
            Con.Open()
            Try
                Dim cmd As System.Data.SQLite.SQLiteCommand
                ' No AuthorID is supplied, so SQLite assigns a new key and OR REPLACE has no
                ' existing row to replace.
                cmd = New System.Data.SQLite.SQLiteCommand("INSERT OR REPLACE INTO Author (AuthorName, AuthorBirthDate, AuthorBirthPlace, AuthorDeathDate, AuthorDeathPlace, AuthorNationality, AuthorWikiLink, AuthorPic) VALUES (@AuthorName, @BirthDate, @BirthPlace, @DeathDate, @DeathPlace, @Nationality, @WikiLink, @AuthorPic);", Con)
                cmd.Parameters.Add("@AuthorName", DbType.String).Value = Nom
                cmd.Parameters.Add("@BirthDate", DbType.String).Value = dateNaissance
                cmd.Parameters.Add("@BirthPlace", DbType.String).Value = BirthPlace
                cmd.Parameters.Add("@DeathDate", DbType.String).Value = dateDeces
                cmd.Parameters.Add("@DeathPlace", DbType.String).Value = DeathPlace
                cmd.Parameters.Add("@Nationality", DbType.String).Value = Nationality
                cmd.Parameters.Add("@WikiLink", DbType.String).Value = Wiki
                cmd.Parameters.Add("@AuthorPic", DbType.String).Value = PicFile
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
            Try
                Dim cmd2 As System.Data.SQLite.SQLiteCommand
                cmd2 = New System.Data.SQLite.SQLiteCommand("SELECT last_insert_rowid();", Con)
                ' last_insert_rowid is kept per connection, so it returns the id of the row
                ' inserted on Con just above.
                Dim Identifiant As Int32 = cmd2.ExecuteScalar()
                If String.IsNullOrEmpty(PicFile) = False Then
                    ' RenameFile takes only the new name and keeps the file in AuthorDir. The name
                    ' is the part of Database_User before its first dot, _Author_, the new id and
                    ' the picture's last extension: Database_User Biblio.db, PicFile
                    ' photo.face.jpg and id 42 give Biblio_Author_42.jpg. AuthorPic is then
                    ' updated, since the insert stored the old name.
                    My.Computer.FileSystem.RenameFile(AuthorDir & "\" & PicFile, Split(UserSettings.Database_User, ".")(0) & "_Author_" & Identifiant & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1))
                    cmd2.CommandText = "UPDATE Author SET AuthorPic = @AuthorPic WHERE AuthorID = @AuthorID;"
                    cmd2.Parameters.Clear()
                    cmd2.Parameters.Add("@AuthorPic", DbType.String).Value = Split(UserSettings.Database_User, ".")(0) & "_Author_" & Identifiant & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1)
                    cmd2.Parameters.Add("@AuthorID", DbType.Int32).Value = Identifiant
                    cmd2.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
            Con.Close()
        Else
            ' Existing author: the picture move and the UPDATE share one Try on the open
            ' connection, and any error is only logged.
            Con.Open()
            Try
                If String.IsNullOrEmpty(PicFile) = False Then
                    ' Moves the picture only when it doesn't already carry its standard name,
                    ' staying in AuthorDir and overwriting any file of that name; PicFile then
                    ' holds the new name for the UPDATE below.
                    If PicFile <> Split(UserSettings.Database_User, ".")(0) & "_Author_" & ID & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1) Then
                        My.Computer.FileSystem.MoveFile(AuthorDir & "\" & PicFile, AuthorDir & "\" & Split(UserSettings.Database_User, ".")(0) & "_Author_" & ID & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1), True)
                        PicFile = Split(UserSettings.Database_User, ".")(0) & "_Author_" & ID & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1)
                    End If
                End If
                Dim cmd As System.Data.SQLite.SQLiteCommand
                cmd = New System.Data.SQLite.SQLiteCommand("UPDATE Author SET AuthorName=@AuthorName, AuthorBirthDate=@BirthDate, AuthorBirthPlace=@BirthPlace, AuthorDeathDate=@DeathDate, AuthorDeathPlace=@DeathPlace, AuthorNationality=@Nationality, AuthorWikiLink=@WikiLink, AuthorPic=@AuthorPic WHERE AuthorID=@ID;", Con)
                cmd.Parameters.Add("@AuthorName", DbType.String).Value = Nom
                cmd.Parameters.Add("@BirthDate", DbType.String).Value = dateNaissance
                cmd.Parameters.Add("@BirthPlace", DbType.String).Value = BirthPlace
                cmd.Parameters.Add("@DeathDate", DbType.String).Value = dateDeces
                cmd.Parameters.Add("@DeathPlace", DbType.String).Value = DeathPlace
                cmd.Parameters.Add("@Nationality", DbType.String).Value = Nationality
                cmd.Parameters.Add("@WikiLink", DbType.String).Value = Wiki
                cmd.Parameters.Add("@AuthorPic", DbType.String).Value = PicFile
                cmd.Parameters.Add("@ID", DbType.Int32).Value = ID
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
            Con.Close()
        End If


        Return True
    End Function
    ''' <summary>
    ''' Looks up authors with exactly this name and, when one exists, copies the first row's name,
    ''' birth date, birth place, death date, death place and nationality into slots 0 to 5 of
    ''' AuthorArray, which needs at least six. Returns False and leaves the array untouched when
    ''' none exists. NULL columns become empty strings through ToString.
    ''' </summary>
    Private Function CheckAuthor(ByRef AuthorArray As String(), ByVal Nom As String) As Boolean
        Con.Open()
        Dim cmd As System.Data.SQLite.SQLiteCommand
        cmd = New System.Data.SQLite.SQLiteCommand("SELECT AuthorName, AuthorBirthDate, AuthorBirthPlace, AuthorDeathDate, AuthorDeathPlace, AuthorNationality FROM Author WHERE AuthorName = @AuthorName;", Con)
        cmd.Parameters.Add("@AuthorName", DbType.String).Value = Nom
        Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader()
        If cmd2.HasRows = True Then
            cmd2.Read()
            AuthorArray(0) = cmd2.Item(0).ToString
            AuthorArray(1) = cmd2.Item(1).ToString
            AuthorArray(2) = cmd2.Item(2).ToString
            AuthorArray(3) = cmd2.Item(3).ToString
            AuthorArray(4) = cmd2.Item(4).ToString
            AuthorArray(5) = cmd2.Item(5).ToString
            cmd2.Close()
            Con.Close()
        Else
            Con.Close()
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Validates the book form, resolves the genre and state names to ids (creating a name that is
    ''' new), then inserts a new book with its first two moves when ID is 0, or rewrites every
    ''' column of book ID otherwise. Returns False after a message when validation or the book write
    ''' fails; errors in the genre and state steps are only logged. An edited book keeps its current
    ''' status, since no move is added.
    ''' </summary>
    Public Function AddBook(ByVal ID As Int32, ByVal Titre As String, ByVal AuthorID As Int32, ByVal Editeur As String, ByVal Parution As String, ByVal Acquisition As String, ByVal Genre As String, ByVal Pages As String, ByVal Tome As String, ByVal Emplacement As String, ByVal Resumed As String, ByVal Reference As String, ByVal CotationDewey As String, ByVal Etat As String, ByVal DetailEtat As String, ByVal FondID As Int32, ByVal Tags As String, ByVal ChildTags As String, ByVal PicFile As String, ByVal CoverDir As String) As Boolean
        Dim GenreID As Int32
        Dim EtatID As Int32
        Dim BookStatus As Int32
        ' FondID 0 means no fond chosen; 1 is the seeded Aucun Fond row.
        If FondID = 0 Then
            FondID = 1
        End If

        If Titre = vbNullString Then
            MsgBox("Le Titre ne peut être vide")
            Return False
        End If

        If AuthorID = 0 Then
            MsgBox("Aucun Auteur Sélectionné")
            Return False
        End If

        If Genre = vbNullString Or Genre = "Choisir ou Ecrire Genre" Then
            MsgBox("Le Genre ne peut être vide")
            Return False
        End If

        If Parution <> vbNullString Then
            ' Parution is a String compared with a number, so VB converts it to a number first; a
            ' non-numeric year throws InvalidCastException out of the method instead of showing a
            ' message. The same applies to Acquisition below.
            If Parution > CInt(Year(Today)) Then
                MsgBox("L'année de Parution ne peut être dans le futur")
                Return False
            End If
        End If

        If Acquisition <> vbNullString Then
            If Acquisition > CInt(Year(Today)) Then
                MsgBox("L'année d'Acquisition ne peut être dans le futur")
                Return False
            End If
        End If

        'GESTION DU DEWEY 

        If UserSettings.Gestion_User = True Then
            ' In Gestion mode the field or fields named by GestionLoc_User are required, and the
            ' book enters stock with status 2. A GestionLoc_User value other than the three cases
            ' leaves BookStatus at 0. Each GoTo lands on TARDIS right after End Select, where the
            ' branch would continue anyway.
            Select Case UserSettings.GestionLoc_User
                Case "Emplacement"
                    If String.IsNullOrEmpty(Emplacement) = True Then
                        MsgBox("Le Mode Gestion est activé avec [Emplacement]" & vbNewLine & "Emplacement ne peut être vide")
                        Return False
                    Else
                        BookStatus = 2
                        GoTo TARDIS
                    End If
                Case "Cotation DEWEY"
                    If String.IsNullOrEmpty(CotationDewey) = True Then
                        MsgBox("Le Mode Gestion est activé avec [Cotation DEWEY]" & vbNewLine & "Cotation Dewey ne peut être vide")
                        Return False
                    Else
                        BookStatus = 2
                        GoTo TARDIS
                    End If
                Case "Les Deux"
                    ' Les Deux needs at least one of the two fields, not both.
                    If String.IsNullOrEmpty(Emplacement) = True And String.IsNullOrEmpty(CotationDewey) = True Then
                        MsgBox("Le Mode Gestion est activé avec [Les Deux]" & vbNewLine & "Une Valeur doit être introduite dans le champ Emplacement ou Cotation Dewey")
                        Return False
                    Else
                        BookStatus = 2
                        GoTo TARDIS
                    End If
            End Select
TARDIS:
        Else
            ' Outside Gestion mode nothing is required: a book with neither location nor cotation
            ' gets status 3, otherwise 2.
            If String.IsNullOrEmpty(Emplacement) = True And String.IsNullOrEmpty(CotationDewey) = True Then
                BookStatus = 3
            Else
                BookStatus = 2
            End If
        End If

        ' An empty cotation skips the Dewey check. CheckDewey opens Con itself, so it has to run
        ' while Con is still closed.
        If String.IsNullOrEmpty(CotationDewey) = False Then
            If CheckDewey(CotationDewey) = False Then
                Return False
            End If
        End If

        ' The combo box's prompt text counts as empty, as with the genre above.
        If String.IsNullOrEmpty(Etat) = True Or Etat = "Choisir ou Ecrire Etat du Livre" Then
            MsgBox("Le Champ Etat du Livre ne peut être vide")
            Return False
        End If
        ' From here Con stays open until the Con.Close at the end or one of the early returns in
        ' the book write steps.
        Con.Open()
        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand
            ' Find-or-create by exact name: an existing genre is reused, so every book with that
            ' genre name gets the same GenreID.
            cmd = New System.Data.SQLite.SQLiteCommand("SELECT GenreName FROM Genre WHERE GenreName = @GenreName;", Con)
            cmd.Parameters.Add("@GenreName", DbType.String).Value = Genre
            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
            If cmd2.HasRows = False Then
                cmd2.Close()
                cmd.CommandText = "INSERT Or REPLACE INTO Genre (GenreName) VALUES (@GenreName);"
                cmd.ExecuteNonQuery()
            Else
                cmd2.Close()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand
            ' If this read fails, GenreID stays 0 and the book is still written with genre 0.
            cmd = New System.Data.SQLite.SQLiteCommand("Select GenreID FROM Genre WHERE GenreName = @GenreName;", Con)
            cmd.Parameters.Add("@GenreName", DbType.String).Value = Genre
            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
            cmd2.Read()
            GenreID = CInt(cmd2.GetValue(0))
            cmd2.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand
            ' Same find-or-create for the state name, giving EtatID; a failed read leaves it 0.
            cmd = New System.Data.SQLite.SQLiteCommand("SELECT StateName FROM State WHERE StateName = @StateName;", Con)
            cmd.Parameters.Add("@StateName", DbType.String).Value = Etat
            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
            If cmd2.HasRows = False Then
                cmd2.Close()
                cmd.CommandText = "INSERT Or REPLACE INTO State (StateName) VALUES (@StateName);"
                cmd.ExecuteNonQuery()
            Else
                cmd2.Close()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand
            cmd = New System.Data.SQLite.SQLiteCommand("Select StateID FROM State WHERE StateName = @StateName;", Con)
            cmd.Parameters.Add("@StateName", DbType.String).Value = Etat
            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
            cmd2.Read()
            EtatID = CInt(cmd2.GetValue(0))
            cmd2.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Dim tableauCommande As String
        Dim cmd3 As System.Data.SQLite.SQLiteCommand
        If ID = 0 Then
            Try

                ' With no BookID supplied, INSERT OR REPLACE always adds a new row. Parution,
                ' Acquisition and Pages are numeric strings bound to Int32 parameters, and an
                ' empty one becomes NULL.
                tableauCommande = "INSERT OR REPLACE INTO Book (BookTitle, BookAuthorID, BookEditor, BookReleaseYear, BookAcquisitionYear, BookGenreID, BookReference, BookPages, BookLocation, BookTome, BookTags, BookChildTags, BookResume, BookCotation, BookFondID, BookStateID, BookStateDetail, BookCover) VALUES (@BookTitle, @BookAuthorID, @BookEditor, @BookReleaseYear, @BookAcquisitionYear, @BookGenreID, @BookReference, @BookPages, @BookLocation, @BookTome, @BookTags, @BookChildTags, @BookResume, @BookCotation, @BookFondID, @BookStateID, @BookStateDetail, @BookCover);"
                cmd3 = New System.Data.SQLite.SQLiteCommand(tableauCommande, Con)
                cmd3.Parameters.Add("@BookTitle", DbType.String).Value = Titre
                cmd3.Parameters.Add("@BookAuthorID", DbType.Int32).Value = AuthorID
                cmd3.Parameters.Add("@BookEditor", DbType.String).Value = Editeur
                If Parution = "" Then
                    cmd3.Parameters.Add("@BookReleaseYear", DbType.Int32).Value = System.DBNull.Value
                Else
                    cmd3.Parameters.Add("@BookReleaseYear", DbType.Int32).Value = Parution
                End If
                If Acquisition = "" Then
                    cmd3.Parameters.Add("@BookAcquisitionYear", DbType.Int32).Value = System.DBNull.Value
                Else
                    cmd3.Parameters.Add("@BookAcquisitionYear", DbType.Int32).Value = Acquisition
                End If
                cmd3.Parameters.Add("@BookReference", DbType.String).Value = Reference
                cmd3.Parameters.Add("@BookGenreID", DbType.Int32).Value = GenreID
                If Pages = "" Then
                    cmd3.Parameters.Add("@BookPages", DbType.Int32).Value = System.DBNull.Value
                Else
                    cmd3.Parameters.Add("@BookPages", DbType.Int32).Value = Pages
                End If
                cmd3.Parameters.Add("@BookTome", DbType.String).Value = Tome
                cmd3.Parameters.Add("@BookTags", DbType.String).Value = Tags
                cmd3.Parameters.Add("@BookChildTags", DbType.String).Value = ChildTags
                cmd3.Parameters.Add("@BookLocation", DbType.String).Value = Emplacement
                cmd3.Parameters.Add("@BookResume", DbType.String).Value = Resumed
                cmd3.Parameters.Add("@BookCotation", DbType.String).Value = CotationDewey
                cmd3.Parameters.Add("@BookFondID", DbType.Int32).Value = FondID
                cmd3.Parameters.Add("@BookStateID", DbType.Int32).Value = EtatID
                cmd3.Parameters.Add("@BookStateDetail", DbType.String).Value = DetailEtat
                cmd3.Parameters.Add("@BookCover", DbType.String).Value = PicFile
                cmd3.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox(ex.Message)
                Con.Close()
                Return False
            End Try

            Try
                Dim cmd2 As System.Data.SQLite.SQLiteCommand
                cmd2 = New System.Data.SQLite.SQLiteCommand("SELECT last_insert_rowid();", Con)
                ' The new book's id goes into _Identifiant, read by the Identifiant property and
                ' used for the moves below.
                _Identifiant = cmd2.ExecuteScalar()
                ' Two moves with one timestamp, both by System (EmprunteurID 1): status 1 for
                ' creation, then BookStatus. The second row gets the higher MovesID, so BookStatus
                ' becomes the book's current status under the latest-move rule.
                cmd2.CommandText = "INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date), (@BookID, @Status2ID, @EmprunteurID, @Date);"
                cmd2.Parameters.Add("@BookID", DbType.Int32).Value = _Identifiant
                cmd2.Parameters.Add("@StatusID", DbType.Int32).Value = 1
                cmd2.Parameters.Add("@Status2ID", DbType.Int32).Value = BookStatus
                cmd2.Parameters.Add("@EmprunteurID", DbType.Int32).Value = 1
                ' The invariant culture keeps the yyyy-MM-dd HH:mm:ss form whatever the user's
                ' locale, so text order matches date order.
                cmd2.Parameters.Add("@Date", DbType.String).Value = Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                cmd2.ExecuteNonQuery()
                If String.IsNullOrEmpty(PicFile) = False Then
                    ' Same naming rule as for authors with _Book_: Database_User Biblio.db,
                    ' PicFile scan.jpg and book 7 give Biblio_Book_7.jpg in CoverDir, and
                    ' BookCover is then updated to that name.
                    My.Computer.FileSystem.RenameFile(CoverDir & "\" & PicFile, Split(UserSettings.Database_User, ".")(0) & "_Book_" & _Identifiant & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1))
                    cmd2.CommandText = "UPDATE Book SET BookCover = @BookCover WHERE BookID = @BookID;"
                    cmd2.Parameters.Clear()
                    cmd2.Parameters.Add("@BookCover", DbType.String).Value = Split(UserSettings.Database_User, ".")(0) & "_Book_" & _Identifiant & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1)
                    cmd2.Parameters.Add("@BookID", DbType.Int32).Value = _Identifiant
                    cmd2.ExecuteNonQuery()
                End If
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
            End Try
        Else
            Try
                If String.IsNullOrEmpty(PicFile) = False Then
                    ' Edited book: the cover is moved to its standard name only when it differs,
                    ' overwriting any file already there, and the UPDATE stores the new name.
                    If PicFile <> Split(UserSettings.Database_User, ".")(0) & "_Book_" & ID & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1) Then
                        My.Computer.FileSystem.MoveFile(CoverDir & "\" & PicFile, CoverDir & "\" & Split(UserSettings.Database_User, ".")(0) & "_Book_" & ID & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1), True)
                        PicFile = Split(UserSettings.Database_User, ".")(0) & "_Book_" & ID & "." & Split(PicFile, ".")(Split(PicFile, ".").Length - 1)
                    End If
                End If
                cmd3 = New System.Data.SQLite.SQLiteCommand("UPDATE Book SET BookTitle=@BookTitle, BookAuthorID=@BookAuthorID, BookEditor=@BookEditor, BookReleaseYear=@BookReleaseYear, BookAcquisitionYear=@BookAcquisitionYear, BookGenreID=@BookGenreID, BookReference=@BookReference, BookPages=@BookPages, BookLocation=@BookLocation, BookTome=@BookTome, BookTags=@BookTags, BookChildTags=@BookChildTags, BookResume=@BookResume, BookCotation=@BookCotation, BookFondID=@BookFondID, BookStateID=@BookStateID, BookStateDetail=@BookStateDetail, BookCover=@BookCover WHERE BookID=@BookID;", Con)
                cmd3.Parameters.Add("@BookTitle", DbType.String).Value = Titre
                cmd3.Parameters.Add("@BookAuthorID", DbType.Int32).Value = AuthorID
                cmd3.Parameters.Add("@BookEditor", DbType.String).Value = Editeur
                If Parution = "" Then
                    cmd3.Parameters.Add("@BookReleaseYear", DbType.Int32).Value = System.DBNull.Value
                Else
                    cmd3.Parameters.Add("@BookReleaseYear", DbType.Int32).Value = Parution
                End If
                If Acquisition = "" Then
                    cmd3.Parameters.Add("@BookAcquisitionYear", DbType.Int32).Value = System.DBNull.Value
                Else
                    cmd3.Parameters.Add("@BookAcquisitionYear", DbType.Int32).Value = Acquisition
                End If
                cmd3.Parameters.Add("@BookReference", DbType.String).Value = Reference
                cmd3.Parameters.Add("@BookGenreID", DbType.Int32).Value = GenreID
                If Pages = "" Then
                    cmd3.Parameters.Add("@BookPages", DbType.Int32).Value = System.DBNull.Value
                Else
                    cmd3.Parameters.Add("@BookPages", DbType.Int32).Value = Pages
                End If
                cmd3.Parameters.Add("@BookTome", DbType.String).Value = Tome
                cmd3.Parameters.Add("@BookTags", DbType.String).Value = Tags
                cmd3.Parameters.Add("@BookChildTags", DbType.String).Value = ChildTags
                cmd3.Parameters.Add("@BookLocation", DbType.String).Value = Emplacement
                cmd3.Parameters.Add("@BookResume", DbType.String).Value = Resumed
                cmd3.Parameters.Add("@BookCotation", DbType.String).Value = CotationDewey
                cmd3.Parameters.Add("@BookFondID", DbType.Int32).Value = FondID
                cmd3.Parameters.Add("@BookStateID", DbType.Int32).Value = EtatID
                cmd3.Parameters.Add("@BookStateDetail", DbType.String).Value = DetailEtat
                cmd3.Parameters.Add("@BookCover", DbType.String).Value = PicFile
                cmd3.Parameters.Add("@BookID", DbType.Int32).Value = ID
                cmd3.ExecuteNonQuery()
            Catch ex As Exception
                MsgBox(ex.Message)
                Con.Close()
                Return False
            End Try
        End If
        Con.Close()
        Return True
    End Function

    ''' <summary>
    ''' Adds an active borrower after checking that neither the pseudo nor the Name FirstName pair
    ''' is already used. Returns False after a message on a duplicate or a database error, True
    ''' after the insert.
    ''' </summary>
    Public Function AddEmprunteur(ByVal Pseudo As String, ByVal Nom As String, ByVal Prénom As String, ByVal Age As Integer, ByVal Sexe As String, ByVal RoleID As String, ByVal Classe As String) As Boolean
        ' Either a pseudo or both name parts are needed. Pseudo empty, Nom Dupont and Prénom empty
        ' is refused; pseudo Max with both names empty passes.
        If String.IsNullOrEmpty(Pseudo) = True And (String.IsNullOrEmpty(Nom) = True Or String.IsNullOrEmpty(Prénom) = True) Then
            MsgBox("Erreur de Validation du Formulaire Emprunteur" & vbNewLine & "Le champ pseudo ou la combinaison Nom/Prénom ne peut être vide")
            Return False
        End If
        Dim PseudoTrouve As Boolean = False
        Dim NomTrouve As Boolean = False
        Dim ReaderSql As System.Data.SQLite.SQLiteDataReader
        ' One command serves the scan and the insert; Parameters.Clear before the insert leaves
        ' only the insert's bindings.
        Dim cmd As New System.Data.SQLite.SQLiteCommand(Con)
        Try
            Con.Open()
            ' Scans every borrower row, including System, Inventory and inactive ones. A pseudo
            ' counts as taken when it equals a stored pseudo or a stored "Name FirstName" string; an
            ' empty pseudo is never taken. Comparisons are exact.
            cmd.CommandText = "SELECT Name || ' ' || FirstName AS Emprunteur, Pseudo FROM Emprunteur;"
            ReaderSql = cmd.ExecuteReader()
            Dim CmpNom As String = ""
            While ReaderSql.Read
                ' Built as Nom then Prénom to match the Name || ' ' || FirstName column; with both
                ' empty it is a single space, which the test below ignores.
                CmpNom = Nom & " " & Prénom
                If Pseudo <> "" And (Pseudo = ReaderSql.GetValue(1).ToString Or Pseudo = ReaderSql.GetValue(0).ToString) Then
                    PseudoTrouve = True
                End If
                If CmpNom = ReaderSql.GetValue(0).ToString And CmpNom <> " " Then
                    NomTrouve = True
                End If
            End While
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
            MsgBox("Erreur d'insertion dans la base de données" & vbNewLine & ex.Message)
            Return False
        Finally
            ' The Finally closes the reader before the connection, also when the Catch returns.
            If ReaderSql IsNot Nothing Then ReaderSql.Close()
            Con.Close()
        End Try
        If NomTrouve = True Or PseudoTrouve = True Then
            MsgBox("Cet Emprunteur existe déjà")
            Return False
        Else
            Try
                Con.Open()
                ' Emprunteur has no unique key besides EmprunteurID, which isn't supplied, so this
                ' always adds a row, with Active 1. RoleID is bound as a string.
                cmd.CommandText = "INSERT Or REPLACE INTO Emprunteur (Name, FirstName, Pseudo, Age, Sexe, RoleID, Classe, Active) VALUES (@Name, @FirstName, @Pseudo, @Age, @Sexe, @RoleID, @Classe, 1);"
                cmd.Parameters.Clear()
                cmd.Parameters.Add("@Name", DbType.String).Value = Nom
                cmd.Parameters.Add("@FirstName", DbType.String).Value = Prénom
                cmd.Parameters.Add("@Pseudo", DbType.String).Value = Pseudo
                cmd.Parameters.Add("@Age", DbType.Int32).Value = Age
                cmd.Parameters.Add("@Sexe", DbType.String).Value = Sexe
                cmd.Parameters.Add("@RoleID", DbType.String).Value = RoleID
                cmd.Parameters.Add("@Classe", DbType.String).Value = Classe
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Debug.WriteLine(ex.Message)
                MsgBox("Erreur d'insertion dans la base de données" & vbNewLine & ex.Message)
                Return False
            Finally
                Con.Close()
            End Try

            Return True
        End If


    End Function
    ''' <summary>
    ''' Appends one move with the caller's status, borrower and date text; under the latest-move
    ''' rule it becomes the book's current status. Nothing else about the book changes.
    ''' </summary>
    Public Function BorrowBook(ByVal BookID As Integer, ByVal StatusID As Integer, ByVal EmprunteurID As Integer, ByVal MyDate As String) As Boolean
        Try
            Con.Open()
            Dim cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date);", Con)
            cmd.Parameters.Add("@BookID", DbType.Int32).Value = BookID
            cmd.Parameters.Add("@StatusID", DbType.Int32).Value = StatusID
            cmd.Parameters.Add("@EmprunteurID", DbType.Int32).Value = EmprunteurID
            cmd.Parameters.Add("@Date", DbType.String).Value = MyDate
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Il y a eu un problème dans la base de données pour valider l'emprunt." & vbNewLine & ex.Message)
            Return False
        Finally
            Con.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Appends the return move, finds or creates the state name and writes it with its detail to
    ''' the book. The steps share one open connection without a transaction, so a failure after the
    ''' first leaves the move recorded. If the state lookup fails, EtatID stays 0 and 0 is written
    ''' as the book's state.
    ''' </summary>
    Public Function ReturnBook(ByVal BookID As Integer, ByVal StatusID As Integer, ByVal EmprunteurID As Integer, ByVal MyDate As String, ByVal Etat As String, ByVal DetailEtat As String) As Boolean
        Dim EtatID As Integer
        Con.Open()
        Try
            Dim cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date);", Con)
            cmd.Parameters.Add("@BookID", DbType.Int32).Value = BookID
            cmd.Parameters.Add("@StatusID", DbType.Int32).Value = StatusID
            cmd.Parameters.Add("@EmprunteurID", DbType.Int32).Value = EmprunteurID
            cmd.Parameters.Add("@Date", DbType.String).Value = MyDate
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Il y a eu un problème dans la base de données pour valider le retour." & vbNewLine & ex.Message)
            Con.Close()
            Return False
        End Try

        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand
            cmd = New System.Data.SQLite.SQLiteCommand("SELECT StateName FROM State WHERE StateName = @StateName;", Con)
            cmd.Parameters.Add("@StateName", DbType.String).Value = Etat
            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
            If cmd2.HasRows = False Then
                cmd2.Close()
                cmd.CommandText = "INSERT Or REPLACE INTO State (StateName) VALUES (@StateName);"
                cmd.ExecuteNonQuery()
            Else
                cmd2.Close()
            End If
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Try
            Dim cmd As System.Data.SQLite.SQLiteCommand
            cmd = New System.Data.SQLite.SQLiteCommand("SELECT StateID FROM State WHERE StateName = @StateName;", Con)
            cmd.Parameters.Add("@StateName", DbType.String).Value = Etat
            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
            cmd2.Read()
            EtatID = CInt(cmd2.GetValue(0))
            cmd2.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try

        Try
            ' Overwrites the book's state and detail; the status of the return itself is whatever
            ' StatusID the caller passed for the move.
            Dim cmd As New System.Data.SQLite.SQLiteCommand("UPDATE Book SET BookStateID = @BookStateID, BookStateDetail = @BookStateDetail WHERE BookID = @BookID;", Con)
            cmd.Parameters.Add("@BookStateID", DbType.Int32).Value = EtatID
            cmd.Parameters.Add("@BookStateDetail", DbType.String).Value = DetailEtat
            cmd.Parameters.Add("@BookID", DbType.Int32).Value = BookID
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Il y a eu un problème dans la base de données pour la mise à jour de l'Etat du livre" & vbNewLine & ex.Message)
            Con.Close()
            Return False
        End Try

        Con.Close()

        Return True
    End Function

    ''' <summary>
    ''' Puts a book back in stock with a System move (EmprunteurID 1): status 2 when the location
    ''' field that counts is filled, 3 when it is empty. In Gestion mode GestionLoc_User picks that
    ''' field and Les Deux accepts either; outside it either field is enough. An unexpected
    ''' GestionLoc_User value leaves status 0.
    ''' </summary>
    Public Function StockBook(ByVal BookID As Integer, ByVal Emplacement As String, ByVal CotationDewey As String, ByVal MyDate As String) As Boolean
        Dim localisation As Integer
        If UserSettings.Gestion_User = True Then
            Select Case UserSettings.GestionLoc_User
                Case "Emplacement"
                    If String.IsNullOrEmpty(Emplacement) = True Then
                        localisation = 3
                    Else
                        localisation = 2
                    End If
                Case "Cotation DEWEY"
                    If String.IsNullOrEmpty(CotationDewey) = True Then
                        localisation = 3
                    Else
                        localisation = 2
                    End If
                Case "Les Deux"
                    If String.IsNullOrEmpty(Emplacement) = True And String.IsNullOrEmpty(CotationDewey) = True Then
                        localisation = 3
                    Else
                        localisation = 2
                    End If
            End Select
        Else
            If String.IsNullOrEmpty(Emplacement) = True And String.IsNullOrEmpty(CotationDewey) = True Then
                localisation = 3
            Else
                localisation = 2
            End If
        End If
        ' Unlike AddBook, empty location fields don't refuse the request here; they only select
        ' status 3.
        Con.Open()
        Try
            Dim cmd As New System.Data.SQLite.SQLiteCommand("INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date);", Con)
            cmd.Parameters.Add("@BookID", DbType.Int32).Value = BookID
            cmd.Parameters.Add("@StatusID", DbType.Int32).Value = localisation
            cmd.Parameters.Add("@EmprunteurID", DbType.Int32).Value = 1
            cmd.Parameters.Add("@Date", DbType.String).Value = MyDate

            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Il y a eu un problème dans la base de données pour valider le retour." & vbNewLine & ex.Message)
            Con.Close()
            Return False
        End Try

        Con.Close()
        Return True
    End Function

    ''' <summary>
    ''' Sets the Active flag of one borrower; rows whose Active isn't 1 drop out of the borrower
    ''' autocomplete lists and the EmprunteurSearch table.
    ''' </summary>
    Public Function ChangeEmprunteur(ByVal EmprunteurID As Integer, ByVal Active As Integer) As Boolean
        Con.Open()
        Try
            Dim cmd As New System.Data.SQLite.SQLiteCommand("UPDATE Emprunteur SET Active = @Active WHERE EmprunteurID = " & EmprunteurID & ";", Con)
            cmd.Parameters.Add("@Active", DbType.Int32).Value = Active
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox("Il y a eu un problème lors de la mise à jour de cet Emprunteur." & vbNewLine & ex.Message)
            Return False
        Finally
            Con.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' For each selected status, collects the books whose latest move has that status and whose
    ''' fond is selected, optionally limited to a location or cotation range, and adds one Inventory
    ''' row per book. Rows from an earlier run are kept, since the table is only created if missing.
    ''' Form1.InventoryProgress follows the statuses. Returns False after a message when creating
    ''' the table, a query or an insert fails.
    ''' </summary>
    Public Function LaunchInventory(ByVal StatusSelected As List(Of Integer), ByVal FondSelected As List(Of Integer), ByVal FullInventory As Boolean, ByVal EmFrom As String, ByVal EmTo As String, ByVal CotFrom As String, ByVal CotTo As String, ByVal EmCheck As Boolean, ByVal CotCheck As Boolean)
        ' Rows start with Change 0; CorrectInventory sets 1 with the target table, column and new
        ' value, and FinalizeInventory applies the change and resets it to 0.
        Dim tableauCommande As String = "CREATE TABLE IF NOT EXISTS Inventory (InventoryID INTEGER PRIMARY KEY ASC NOT NULL, BookID INTEGER, StatusID INTEGER, Change INTEGER, TableName VARCHAR(50), ColumnName VARCHAR(50), ColumnForUser VARCHAR(50), NewValue VARCHAR(50), NewValueForUser VARCHAR(50));"
        Dim cmd As System.Data.SQLite.SQLiteCommand = Con.CreateCommand
        cmd.CommandText = tableauCommande
        Con.Open()
        Try
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Impossible de créer la Table [Inventory]" & vbNewLine & ex.Message)
            Con.Close()
            Return False
        End Try
        Con.Close()
        'Si pas taille 0 faire une requête pour chaque statuts
        'Si FullInventory = false limiter par Emplacement ou Cotation
        Dim i As Int32 = StatusSelected.Count
        Dim DewQuery As String
        ' This local ds hides the class field, so the dataset exposed by TableauDataSet is left
        ' alone.
        Dim ds As DataSet
        Dim BookQueue As String
        '@Parameter0 = EmFrom, @Parameter1 = EmTo, @Parameter2 = CotFrom, @Parameter3 = CotTo
        Dim InventoryParameters As New List(Of String) From {EmFrom, EmTo, CotFrom, CotTo}
        For Each StatusID In StatusSelected
            'Si pas taille 0 faire une requête pour chaque fond
            DewQuery = ""
            For Each FondID In FondSelected
                ' StatusID and FondID come from integer lists and are written into the text as
                ' numbers; the range bounds are bound through @Parameter0 to 3 instead.
                DewQuery = DewQuery & "SELECT Book.BookID AS ID, Book.BookLocation, Book.BookCotation FROM Book INNER JOIN Moves ON MovesID = (SELECT MovesID FROM Moves WHERE BookID = Book.BookID ORDER BY MovesID DESC LIMIT 1) LEFT JOIN Status ON Moves.StatusID = Status.StatusID WHERE Moves.StatusID = " & StatusID & " AND Book.BookFondID = " & FondID
                If FullInventory = False Then
                    Select Case UserSettings.GestionLoc_User
                        Case "Emplacement"
                            ' BETWEEN needs the lower bound first, so the bounds are swapped when
                            ' From sorts after To: EmFrom C and EmTo A give BETWEEN A AND C.
                            If EmFrom > EmTo Then
                                DewQuery = DewQuery & " AND Book.BookLocation BETWEEN @Parameter1 AND @Parameter0"
                            Else
                                DewQuery = DewQuery & " AND Book.BookLocation BETWEEN @Parameter0 AND @Parameter1"
                            End If
                        Case "Cotation DEWEY"
                            If CotFrom > CotTo Then
                                DewQuery = DewQuery & " AND Book.BookCotation BETWEEN @Parameter3 AND @Parameter2"
                            Else
                                DewQuery = DewQuery & " AND Book.BookCotation BETWEEN @Parameter2 AND @Parameter3"
                            End If
                        Case "Les Deux"

                            ' With both ranges checked a book matches when it lies in either one;
                            ' with one checked only that one limits the query, and with neither
                            ' checked the cotation range applies.
                            If EmCheck = True And CotCheck = True Then
                                If EmFrom > EmTo Then
                                    DewQuery = DewQuery & " AND (Book.BookLocation BETWEEN @Parameter1 AND @Parameter0"
                                Else
                                    DewQuery = DewQuery & " AND (Book.BookLocation BETWEEN @Parameter0 AND @Parameter1"
                                End If
                                If CotFrom > CotTo Then
                                    DewQuery = DewQuery & " OR Book.BookCotation BETWEEN @Parameter3 AND @Parameter2)"
                                Else
                                    DewQuery = DewQuery & " OR Book.BookCotation BETWEEN @Parameter2 AND @Parameter3)"
                                End If
                            Else
                                If EmCheck = True Then
                                    If EmFrom > EmTo Then
                                        DewQuery = DewQuery & " AND Book.BookLocation BETWEEN @Parameter1 AND @Parameter0"
                                    Else
                                        DewQuery = DewQuery & " AND Book.BookLocation BETWEEN @Parameter0 AND @Parameter1"
                                    End If
                                Else
                                    If CotFrom > CotTo Then
                                        DewQuery = DewQuery & " AND Book.BookCotation BETWEEN @Parameter3 AND @Parameter2"
                                    Else
                                        DewQuery = DewQuery & " AND Book.BookCotation BETWEEN @Parameter2 AND @Parameter3"
                                    End If
                                End If
                            End If
                    End Select
                End If
                DewQuery = DewQuery & " UNION ALL "
            Next
            ' Cuts the final UNION ALL, 11 characters with its surrounding spaces. FondSelected
            ' must hold at least one id: otherwise DewQuery is empty and Substring gets length -11
            ' and throws.
            DewQuery = DewQuery.Substring(0, DewQuery.Length - 11) 'Supprimer UNION ALL
            'tri selon option
            If FullInventory = False Then
                Select Case UserSettings.GestionLoc_User
                    Case "Emplacement"
                        DewQuery = DewQuery & " ORDER BY Book.BookLocation ASC"
                    Case "Cotation DEWEY"
                        DewQuery = DewQuery & " ORDER BY Book.BookCotation ASC"
                    Case "Les Deux"
                        If EmCheck = True And CotCheck = True Then
                            DewQuery = DewQuery & " ORDER BY Book.BookCotation ASC"
                        Else
                            If EmCheck = True Then
                                DewQuery = DewQuery & " ORDER BY Book.BookLocation ASC"
                            Else
                                DewQuery = DewQuery & " ORDER BY Book.BookCotation ASC"
                            End If
                        End If
                End Select
            Else
                Select Case UserSettings.GestionLoc_User
                    Case "Emplacement"
                        DewQuery = DewQuery & " ORDER BY Book.BookLocation ASC"
                    Case "Cotation DEWEY"
                        DewQuery = DewQuery & " ORDER BY Book.BookCotation ASC"
                    Case "Les Deux"
                        DewQuery = DewQuery & " ORDER BY Book.BookCotation ASC"
                End Select
            End If
            DewQuery = DewQuery & ";"

            ' Uses the list overload, so @Parameter0 to 3 are bound even when the text uses none
            ' of them.
            ds = BookFillDataset(DewQuery, InventoryParameters)
            ' i counts down from the number of statuses, so each status starts at its share of
            ' 100: with 4 statuses the bar reads 0, 25, 50 and 75 at the start of each. DoEvents
            ' lets the form repaint during the loop.
            Form1.InventoryProgress.Value = 100 - (100 / StatusSelected.Count * i)
            Application.DoEvents()
            Dim q As Int32 = 0
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    'Si > 0, update Inventory

                    BookQueue = "INSERT INTO Inventory (BookID, StatusID, Change) VALUES "
                    For Each row As DataRow In ds.Tables(0).Rows
                        q += 1
                        ' Adds each row's part of the current status's share: with 4 statuses and
                        ' 10 rows each row adds 2.5, so the last row of the first status reaches
                        ' 25, where the next status starts.
                        Form1.InventoryProgress.Value = 100 - (100 / StatusSelected.Count * i) + ((100 / StatusSelected.Count / ds.Tables(0).Rows.Count) * q)
                        Application.DoEvents()
                        ' The values are quoted, but SQLite's INTEGER column affinity stores '12'
                        ' as the number 12.
                        BookQueue = BookQueue & "('" & row("ID").ToString & "','" & StatusID & "','0'),"
                    Next
                    ' Removes the trailing comma; this runs only when there is at least one row,
                    ' so the VALUES list is never empty.
                    BookQueue = BookQueue.Substring(0, BookQueue.Length - 1)
                    ' BookFillDataset closed Con, so it is opened again for the insert.
                    Con.Open()
                    Try
                        Dim cmd3 As New System.Data.SQLite.SQLiteCommand(BookQueue, Con)
                        cmd3.ExecuteNonQuery()

                    Catch ex As Exception
                        MsgBox("Il y a eu un problème d'insertion de données dans la base Inventory" & vbNewLine & ex.Message)
                        Return False
                    Finally
                        Con.Close()
                    End Try

                End If
            Else
                ' No table means BookFillDataset failed and has already shown the query error.
                MsgBox("Il y a eu un problème d'insertion de données dans la base Inventory")
                Return False
            End If
            i = i - 1
        Next
        Form1.InventoryProgress.Value = 100
        Return True
    End Function

    ''' <summary>
    ''' Records a correction for Inventory row Ligne: ColumnName in Table.Column form is split into
    ''' TableName and ColumnName, the value to store and its display text are saved, and Change is
    ''' set to 1 until FinalizeInventory applies it. Book.BookTitle gives TableName Book and
    ''' ColumnName BookTitle. A name without a dot makes index 1 throw before the Try, so the
    ''' exception reaches the caller.
    ''' </summary>
    Public Function CorrectInventory(ByVal Ligne As Int32, ByVal ColumnName As String, ByVal ColumnUser As String, ByVal NewUserValue As String, ByVal NewValue As String) As Boolean
        Dim cmd As New System.Data.SQLite.SQLiteCommand("UPDATE Inventory SET Change = 1, TableName = @TableName, ColumnName = @ColumnName, ColumnForUser = @ColumnForUser, NewValue = @NewValue, NewValueForUser = @NewValueForUser WHERE InventoryID = @InventoryID;", Con)
        cmd.Parameters.Add("@TableName", DbType.String).Value = Split(ColumnName, ".")(0)
        cmd.Parameters.Add("@ColumnName", DbType.String).Value = Split(ColumnName, ".")(1)
        cmd.Parameters.Add("@ColumnForUser", DbType.String).Value = ColumnUser
        cmd.Parameters.Add("@NewValue", DbType.String).Value = NewValue
        cmd.Parameters.Add("@NewValueForUser", DbType.String).Value = NewUserValue
        cmd.Parameters.Add("@InventoryID", DbType.Int32).Value = Ligne

        Try
            Con.Open()
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            MsgBox("Erreur d'insertion dans la base [Inventory]" & vbNewLine & ex.Message)
            Return False
        Finally
            Con.Close()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Mode 1 applies the pending correction of Inventory row Ligne to its book and resets Change
    ''' to 0; mode 2 drops the Inventory table, ending the inventory. Other modes do nothing and
    ''' return True.
    ''' </summary>
    Public Function FinalizeInventory(ByVal mode As Integer, ByVal Ligne As Int32, ByVal AdditionalValue As String) As Boolean
        Dim Retour As Boolean = True
        Dim Check As Boolean
        Dim ds As New DataSet
        Select Case mode
            Case 1

                ' Ligne must name an existing row, since Rows(0) on an empty result throws outside
                ' any Try. This local ds hides the class field.
                ds = BookFillDataset("SELECT * FROM Inventory WHERE InventoryID = " & Ligne & ";")
                Dim TypeValeur = ds.Tables(0).Rows(0).Item("ColumnName")

                ' Text columns of Book are written as strings. The column name is written into the
                ' SQL text, and this branch is reached only when it equals one of these seven
                ' names; an unmatched ColumnName changes nothing and the method returns True.
                Check = TypeValeur = "BookTitle" OrElse TypeValeur = "BookEditor" OrElse TypeValeur = "BookLocation" OrElse TypeValeur = "BookReference" OrElse TypeValeur = "BookTags" OrElse TypeValeur = "BookChildTags" OrElse TypeValeur = "BookCotation"
                If Check = True Then
                    Try
                        Con.Open()
                        Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET " & ds.Tables(0).Rows(0).Item("ColumnName").ToString & " = @Value WHERE BookID = @ID;", Con)
                        cmd.Parameters.Add("@Value", DbType.String).Value = ds.Tables(0).Rows(0).Item("NewValue").ToString
                        cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                        cmd.ExecuteNonQuery()
                        cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                        cmd.Parameters.Clear()
                        cmd.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                        Retour = False
                    Finally
                        Con.Close()
                    End Try
                Else
                    ' Numeric columns: an empty NewValue stores NULL, otherwise the value is bound
                    ' to an Int32 parameter.
                    Check = TypeValeur = "BookReleaseYear" OrElse TypeValeur = "BookAcquisitionYear" OrElse TypeValeur = "BookPages"
                    If Check = True Then
                        Try
                            Con.Open()
                            Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET " & ds.Tables(0).Rows(0).Item("ColumnName").ToString & " = @Value WHERE BookID = @ID;", Con)
                            If String.IsNullOrEmpty(ds.Tables(0).Rows(0).Item("NewValue").ToString) = True Then
                                cmd.Parameters.Add("@Value", DbType.Int32).Value = System.DBNull.Value
                            Else
                                cmd.Parameters.Add("@Value", DbType.Int32).Value = ds.Tables(0).Rows(0).Item("NewValue")
                            End If
                            cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                            cmd.ExecuteNonQuery()
                            cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                            cmd.Parameters.Clear()
                            cmd.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                            Retour = False
                        Finally
                            Con.Close()
                        End Try
                    Else
                        ' For author and fond corrections, NewValue holds the chosen id and
                        ' NewValueForUser only the name shown.
                        Check = TypeValeur = "AuthorName"
                        If Check = True Then
                            Try
                                Con.Open()
                                Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET BookAuthorID = @Value WHERE BookID = @ID;", Con)
                                cmd.Parameters.Add("@Value", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("NewValue").ToString)
                                cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                cmd.ExecuteNonQuery()
                                cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                                cmd.Parameters.Clear()
                                cmd.ExecuteNonQuery()
                            Catch ex As Exception
                                MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                                Retour = False
                            Finally
                                Con.Close()
                            End Try
                        Else
                            Check = TypeValeur = "FondName"
                            If Check = True Then
                                Try
                                    Con.Open()
                                    Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET BookFondID = @Value WHERE BookID = @ID;", Con)
                                    cmd.Parameters.Add("@Value", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("NewValue").ToString)
                                    cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                    cmd.ExecuteNonQuery()
                                    cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                                    cmd.Parameters.Clear()
                                    cmd.ExecuteNonQuery()
                                Catch ex As Exception
                                    MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                                    Retour = False
                                Finally
                                    Con.Close()
                                End Try
                            Else
                                Check = TypeValeur = "GenreName"
                                If Check = True Then
                                    Dim GenreID As Int32
                                    ' NewValue 0 means a genre typed by name: it is found or
                                    ' created from NewValueForUser and its id read back, staying 0
                                    ' if that read fails. Any other NewValue is used directly as
                                    ' GenreID. NewValue is compared as a number, so it must hold
                                    ' one.
                                    If ds.Tables(0).Rows(0).Item("NewValue") = 0 Then
                                        Try
                                            Con.Open()
                                            Dim cmd As System.Data.SQLite.SQLiteCommand
                                            cmd = New System.Data.SQLite.SQLiteCommand("SELECT GenreName FROM Genre WHERE GenreName = @GenreName;", Con)
                                            cmd.Parameters.Add("@GenreName", DbType.String).Value = ds.Tables(0).Rows(0).Item("NewValueForUser").ToString
                                            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
                                            If cmd2.HasRows = False Then
                                                cmd2.Close()
                                                cmd.CommandText = "INSERT Or REPLACE INTO Genre (GenreName) VALUES (@GenreName);"
                                                cmd.ExecuteNonQuery()
                                            Else
                                                cmd2.Close()
                                            End If
                                        Catch ex As Exception
                                            Debug.WriteLine(ex.Message)
                                        Finally
                                            Con.Close()
                                        End Try
                                        Try
                                            Con.Open()
                                            Dim cmd As System.Data.SQLite.SQLiteCommand
                                            cmd = New System.Data.SQLite.SQLiteCommand("Select GenreID FROM Genre WHERE GenreName = @GenreName;", Con)
                                            cmd.Parameters.Add("@GenreName", DbType.String).Value = ds.Tables(0).Rows(0).Item("NewValueForUser").ToString
                                            Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
                                            cmd2.Read()
                                            GenreID = CInt(cmd2.GetValue(0))
                                            cmd2.Close()
                                        Catch ex As Exception
                                            Debug.WriteLine(ex.Message)
                                        Finally
                                            Con.Close()
                                        End Try
                                    Else
                                        GenreID = CInt(ds.Tables(0).Rows(0).Item("NewValue"))
                                    End If

                                    Try
                                        Con.Open()
                                        Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET BookGenreID = @Value WHERE BookID = @ID;", Con)
                                        cmd.Parameters.Add("@Value", DbType.Int32).Value = GenreID
                                        cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                        cmd.ExecuteNonQuery()
                                        cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                                        cmd.Parameters.Clear()
                                        cmd.ExecuteNonQuery()
                                    Catch ex As Exception
                                        MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                                        Retour = False
                                    Finally
                                        Con.Close()
                                    End Try
                                Else
                                    Check = TypeValeur = "StateName"
                                    If Check = True Then
                                        Dim StateID As Int32
                                        ' Same rule as for genres, using the State table.
                                        If ds.Tables(0).Rows(0).Item("NewValue") = 0 Then
                                            'NouveauID
                                            Try
                                                Con.Open()
                                                Dim cmd As System.Data.SQLite.SQLiteCommand
                                                cmd = New System.Data.SQLite.SQLiteCommand("SELECT StateName FROM State WHERE StateName = @StateName;", Con)
                                                cmd.Parameters.Add("@StateName", DbType.String).Value = ds.Tables(0).Rows(0).Item("NewValueForUser").ToString
                                                Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
                                                If cmd2.HasRows = False Then
                                                    cmd2.Close()
                                                    cmd.CommandText = "INSERT Or REPLACE INTO State (StateName) VALUES (@StateName);"
                                                    cmd.ExecuteNonQuery()
                                                Else
                                                    cmd2.Close()
                                                End If
                                            Catch ex As Exception
                                                Debug.WriteLine(ex.Message)
                                            Finally
                                                Con.Close()
                                            End Try
                                            Try
                                                Con.Open()
                                                Dim cmd As System.Data.SQLite.SQLiteCommand
                                                cmd = New System.Data.SQLite.SQLiteCommand("Select StateID FROM State WHERE StateName = @StateName;", Con)
                                                cmd.Parameters.Add("@StateName", DbType.String).Value = ds.Tables(0).Rows(0).Item("NewValueForUser").ToString
                                                Dim cmd2 As System.Data.SQLite.SQLiteDataReader = cmd.ExecuteReader
                                                cmd2.Read()
                                                StateID = CInt(cmd2.GetValue(0))
                                                cmd2.Close()
                                            Catch ex As Exception
                                                Debug.WriteLine(ex.Message)
                                            Finally
                                                Con.Close()
                                            End Try
                                        Else
                                            StateID = CInt(ds.Tables(0).Rows(0).Item("NewValue"))
                                        End If
                                        Try
                                            Con.Open()
                                            Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET BookStateID = @Value WHERE BookID = @ID;", Con)
                                            cmd.Parameters.Add("@Value", DbType.Int32).Value = StateID
                                            cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                            cmd.ExecuteNonQuery()
                                            cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                                            cmd.Parameters.Clear()
                                            cmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                            MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                                            Retour = False
                                        Finally
                                            Con.Close()
                                        End Try
                                    Else
                                        Check = TypeValeur = "StatusName"
                                        If Check = True Then
                                            Try
                                                Con.Open()
                                                Dim cmd As New SQLite.SQLiteCommand(Con)
                                                ' A status change is an appended move. Status 4
                                                ' records the loan with the borrower id passed in
                                                ' AdditionalValue; status 6 first writes
                                                ' AdditionalValue to the book as its state id, then
                                                ' records the move; every other status is recorded
                                                ' by the seeded Inventory borrower, id 2.
                                                Select Case ds.Tables(0).Rows(0).Item("NewValue")
                                                    Case 4
                                                        cmd.CommandText = "INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date);"
                                                        cmd.Parameters.Add("@BookID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                                        cmd.Parameters.Add("@StatusID", DbType.Int32).Value = ds.Tables(0).Rows(0).Item("NewValue")
                                                        ' AdditionalValue is a string bound to an Int32
                                                        ' parameter, so it must hold a numeric borrower id.
                                                        cmd.Parameters.Add("@EmprunteurID", DbType.Int32).Value = AdditionalValue
                                                        cmd.Parameters.Add("@Date", DbType.String).Value = Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)

                                                    Case 6
                                                        cmd.CommandText = "UPDATE Book SET BookStateID = @Value WHERE BookID = @ID;"
                                                        cmd.Parameters.Add("@Value", DbType.Int32).Value = AdditionalValue
                                                        cmd.Parameters.Add("@ID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                                        cmd.ExecuteNonQuery()
                                                        cmd.Parameters.Clear()
                                                        cmd.CommandText = "INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date);"
                                                        cmd.Parameters.Add("@BookID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                                        cmd.Parameters.Add("@StatusID", DbType.Int32).Value = ds.Tables(0).Rows(0).Item("NewValue")
                                                        cmd.Parameters.Add("@EmprunteurID", DbType.Int32).Value = 2
                                                        cmd.Parameters.Add("@Date", DbType.String).Value = Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                                                    Case Else
                                                        cmd.CommandText = "INSERT INTO Moves (BookID, StatusID, EmprunteurID, MoveDate) VALUES (@BookID, @StatusID, @EmprunteurID, @Date);"
                                                        cmd.Parameters.Add("@BookID", DbType.Int32).Value = CInt(ds.Tables(0).Rows(0).Item("BookID").ToString)
                                                        cmd.Parameters.Add("@StatusID", DbType.Int32).Value = ds.Tables(0).Rows(0).Item("NewValue")
                                                        cmd.Parameters.Add("@EmprunteurID", DbType.Int32).Value = 2
                                                        cmd.Parameters.Add("@Date", DbType.String).Value = Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                                                End Select
                                                cmd.ExecuteNonQuery()
                                                ' Reset only after the change succeeded; after an
                                                ' error Change stays 1, so the row is still pending.
                                                cmd.CommandText = "UPDATE Inventory SET Change = 0 WHERE InventoryID = " & Ligne & ";"
                                                cmd.Parameters.Clear()
                                                cmd.ExecuteNonQuery()
                                            Catch ex As Exception
                                                MsgBox("Erreur lors de l'application des changements de la ligne " & Ligne & vbNewLine & ex.Message)
                                                Retour = False
                                            Finally
                                                Con.Close()
                                            End Try

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Case 2
                'fermer la table inventory
                Try
                    Con.Open()
                    ' Dropping the table discards every correction not yet applied.
                    Dim cmd As New SQLite.SQLiteCommand("DROP TABLE IF EXISTS Inventory;", Con)
                    cmd.ExecuteNonQuery()
                    Retour = True
                Catch ex As Exception
                    MsgBox("Il y a eu une erreur lors de la cloture de la table [Inventaire]" & vbNewLine & ex.Message)
                    Retour = False
                Finally
                    Con.Close()
                End Try

        End Select
        Return Retour
    End Function

    ''' <summary>
    ''' Book and Author store a new cover or picture file name for one id, Database points Con at
    ''' another file, and Release disposes the connection. ID is not used by the last two.
    ''' </summary>
    Public Function RenameDatabase(ByVal Table As String, ByVal ID As Int32, ByVal Value As String) As Boolean
        Dim Retour As Boolean = True
        Select Case Table
            Case "Book"
                Con.Open()
                Try
                    Dim cmd As New SQLite.SQLiteCommand("UPDATE Book SET BookCover = @BookCover WHERE BookID = @BookID;", Con)
                    cmd.Parameters.Add("@BookCover", DbType.String).Value = Value
                    cmd.Parameters.Add("@BookID", DbType.Int32).Value = ID
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Problème de mise à jour des noms dans la Base de données [Book]")
                    Retour = False
                End Try
                Con.Close()
            Case "Author"
                Con.Open()
                Try
                    Dim cmd As New SQLite.SQLiteCommand("UPDATE Author SET AuthorPic = @AuthorPic WHERE AuthorID = @AuthorID;", Con)
                    cmd.Parameters.Add("@AuthorPic", DbType.String).Value = Value
                    cmd.Parameters.Add("@AuthorID", DbType.Int32).Value = ID
                    cmd.ExecuteNonQuery()
                Catch ex As Exception
                    MsgBox("Problème de mise à jour des noms dans la Base de données [Book]")
                    Retour = False
                End Try
                Con.Close()
            ' Only the connection changes: CheckTable isn't run, so ValidTable keeps the value
            ' found for the previous file. An invalid path throws ArgumentException to the caller.
            Case "Database"
                If IsValidFileNameOrPath(Value) = True Then
                    Dim datasource As String = "Data Source=" & Value
                    Con = New SQLite.SQLiteConnection(datasource)
                Else
                    Dim argEx As ArgumentException = New ArgumentException("Le chemin d'accès n'est pas valide", "Fichier")
                    Retour = False
                    Throw argEx
                End If

            Case "Release"
                ' The WeakReference shows whether the connection object survives a forced
                ' collection once Con no longer refers to it; if it does, the user is told. After
                ' Release, Con is Nothing and any method that uses it fails until the Database
                ' case assigns a new connection.
                Dim ConC = New WeakReference(Con)
                Con.Dispose()
                Con = Nothing
                GC.Collect()
                GC.WaitForPendingFinalizers()
                Application.DoEvents()
                If ConC.IsAlive = True Then
                    MsgBox("Il y a un problème pour libérer la connexion à la base de données.")
                    Retour = False
                End If
        End Select
        Return Retour
    End Function

    ''' <summary>
    ''' Returns the definitions of the Dewey values in a comma-separated list, sorted by value.
    ''' Value must hold at least 11 items: a shorter list makes an index throw
    ''' IndexOutOfRangeException, which the ArgumentException handler doesn't catch, though Finally
    ''' still closes Con. Items past the eleventh are ignored, values missing from the table add
    ''' nothing, and a repeated value gives one definition.
    ''' </summary>
    Public Function GetDeweyText(ByVal Value As String, ByVal ID As Int32) As List(Of String)
        Dim Retour As New List(Of String)
        Dim cmd As New SQLite.SQLiteCommand(Con)
        Try
            Con.Open()
            cmd.CommandText = "SELECT Definition FROM Dewey WHERE Value IN (@Value1, @Value2, @Value3, @Value4, @Value5, @Value6, @Value7, @Value8, @Value9, @Value10, @Value11) ORDER BY Value ASC;"
            cmd.Parameters.Add("@Value1", DbType.String).Value = Split(Value, ",")(0)
            cmd.Parameters.Add("@Value2", DbType.String).Value = Split(Value, ",")(1)
            cmd.Parameters.Add("@Value3", DbType.String).Value = Split(Value, ",")(2)
            cmd.Parameters.Add("@Value4", DbType.String).Value = Split(Value, ",")(3)
            cmd.Parameters.Add("@Value5", DbType.String).Value = Split(Value, ",")(4)
            cmd.Parameters.Add("@Value6", DbType.String).Value = Split(Value, ",")(5)
            cmd.Parameters.Add("@Value7", DbType.String).Value = Split(Value, ",")(6)
            cmd.Parameters.Add("@Value8", DbType.String).Value = Split(Value, ",")(7)
            cmd.Parameters.Add("@Value9", DbType.String).Value = Split(Value, ",")(8)
            cmd.Parameters.Add("@Value10", DbType.String).Value = Split(Value, ",")(9)
            cmd.Parameters.Add("@Value11", DbType.String).Value = Split(Value, ",")(10)
            Dim Readcmd As SQLite.SQLiteDataReader = cmd.ExecuteReader
            While Readcmd.Read
                Retour.Add(Readcmd.GetValue(0))
            End While
            Readcmd.Close()
        Catch ex As ArgumentException
            Console.WriteLine(ex.Message)
        Finally
            Con.Close()
        End Try

        Return Retour
    End Function

    ''' <summary>
    ''' For Dewey, defines the table schema (auto-increment unique DeweyID as primary key, unique
    ''' Value, Definition), replaces the class dataset's tables with it and fills it through a new
    ''' adapter kept in da. Any other name does nothing and returns True.
    ''' </summary>
    Public Function CreateTableau(ByVal Name As String) As Boolean
        Dim SqlQuery As String
        Dim datatable As New DataTable
        Dim column As DataColumn
        Select Case Name
            Case "Dewey"
                SqlQuery = "Select * FROM Dewey"
                Try
                    Con.Open()
                    ' The adapter's default source table name, Table, is mapped to Dewey so Fill
                    ' loads rows into the table prepared here.
                    da = New SQLite.SQLiteDataAdapter(SqlQuery, Con)
                    da.TableMappings.Add("Table", "Dewey")
                    datatable.TableName = "Dewey"
                    column = New DataColumn("DeweyID", System.Type.GetType("System.Int32"))
                    column.Unique = True
                    column.AutoIncrement = True
                    column.AllowDBNull = False
                    datatable.Columns.Add(column)
                    column = New DataColumn("Value", System.Type.GetType("System.String"))
                    ' A repeated Value in the database would break this constraint and make Fill
                    ' throw into the Catch.
                    column.Unique = True
                    datatable.Columns.Add(column)
                    column = New DataColumn("Definition", System.Type.GetType("System.String"))
                    datatable.Columns.Add(column)
                    datatable.PrimaryKey = New DataColumn() {datatable.Columns(0)}
                    ds.Tables.Clear()
                    ds.Tables.Add(datatable)
                    da.Fill(ds, "Dewey")

                    Con.Close()
                Catch ex As Exception
                    MsgBox(ex.Message)
                    Con.Close()
                    Return False

                End Try
            Case Else
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Deletes one Fond or Role row only when no book or borrower still refers to it; otherwise it
    ''' shows a message and returns False. Only these two tables are handled.
    ''' </summary>
    Public Function RemoveValue(ByVal Table As String, ByVal ID As Int32) As Boolean
        Dim tmp As String = ""
        Dim tmp2 As String = ""
        Dim retour As Boolean = True
        Select Case Table
            Case "Fond"
                tmp2 = "DELETE FROM Fond Where FondID = @ID;"
                tmp = "SELECT * FROM Book Where BookFondID = @ID LIMIT 1"
            Case "Role"
                tmp2 = "DELETE FROM Role Where RoleID = @ID;"
                tmp = "SELECT * FROM Emprunteur Where RoleID = @ID LIMIT 1"
        End Select
        Try
            Dim cmd As New SQLite.SQLiteCommand(tmp, Con)
            cmd.Parameters.Add("@ID", DbType.Int32).Value = ID
            Con.Open()
            Dim cmd2 As SQLite.SQLiteDataReader = cmd.ExecuteReader
            ' The same command and @ID binding serve the usage check and then the delete; LIMIT 1
            ' stops at the first referencing row.
            If cmd2.HasRows = True Then
                MsgBox("Suppression Impossible. Ce " & Table & " est déjà utilisé dans la base de données")
                retour = False
                cmd2.Close()
            Else
                cmd2.Close()
                cmd.CommandText = tmp2
                cmd.ExecuteNonQuery()
            End If


        Catch ex As Exception
            MsgBox("Il y a eu une erreur lors de la suppression de la valeur")
            retour = False
        Finally
            Con.Close()
        End Try

        Return retour
    End Function

    ''' <summary>
    ''' Inserts a Fond or Role name and returns its new id. On error it shows a message and returns
    ''' False, which converts to 0; keys start at 1, so 0 marks failure.
    ''' </summary>
    Public Function AddValue(ByVal Table As String, ByVal Value As String) As Integer
        Dim tmp As String = ""
        Dim retour As Integer = 0
        Select Case Table
            Case "Fond"
                tmp = "INSERT INTO Fond (FondName) VALUES (@Value);"
            Case "Role"
                tmp = "INSERT INTO Role (RoleName) VALUES (@Value);"
        End Select
        Try
            Dim cmd As New SQLite.SQLiteCommand(tmp, Con)
            cmd.Parameters.Add("@Value", DbType.String).Value = Value
            Con.Open()
            cmd.ExecuteNonQuery()
            ' Read on the same connection right after the insert, so it gives that row's id.
            cmd.CommandText = "SELECT last_insert_rowid();"
            cmd.Parameters.Clear()
            retour = cmd.ExecuteScalar()
        Catch ex As Exception
            MsgBox("Il y a eu une erreur lors de la suppression de la valeur")
            Return False
        Finally
            Con.Close()
        End Try

        Return retour
    End Function

    ''' <summary>
    ''' Checks that Day fits the month, February taking 29 days in leap years by the Gregorian rule;
    ''' the year itself isn't range-checked and months outside 1 to 12 return False. 2024 is
    ''' divisible by 4 and not by 100, so 29 days; 1900 is divisible by 100 but not by 400, so 28;
    ''' 2000 is divisible by 400, so 29.
    ''' </summary>
    Public Function IsValidDate(ByVal Day As Int32, ByVal Month As Int32, ByVal Year As Int32) As Boolean
        Select Case Month
            Case 1 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case 2 '29 / 28
                ' Year / 4 is a Double, so Int(x) = x tests exact divisibility: 2024 / 4 = 506
                ' passes, 1900 / 400 = 4.75 fails.
                If Int(Year / 4) = (Year / 4) And Not Int(Year / 100) = (Year / 100) Then
                    If Day < 1 Or Day > 29 Then
                        Return False
                    End If
                Else
                    If Int(Year / 400) = (Year / 400) Then
                        If Day < 1 Or Day > 29 Then
                            Return False
                        End If
                    Else
                        If Day < 1 Or Day > 28 Then
                            Return False
                        End If
                    End If
                End If
            Case 3 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case 4 '30
                If Day < 1 Or Day > 30 Then
                    Return False
                End If
            Case 5 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case 6 '30
                If Day < 1 Or Day > 30 Then
                    Return False
                End If
            Case 7 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case 8 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case 9 '30
                If Day < 1 Or Day > 30 Then
                    Return False
                End If
            Case 10 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case 11 '30
                If Day < 1 Or Day > 30 Then
                    Return False
                End If
            Case 12 '31
                If Day < 1 Or Day > 31 Then
                    Return False
                End If
            Case Else
                Return False
        End Select
        Return True
    End Function

End Class
