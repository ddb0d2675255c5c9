Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Soap
Imports System.Xml
Imports System.Xml.Schema
Imports System.Linq
Public Class UserOption
    Private _filepath As String
    Private _database As String
    ''' <summary>
    ''' Colors are held as ARGB integers, matching the int fields of MySettings; the Color
    ''' properties convert on each get and set.
    ''' </summary>
    Private _color As Integer
    Private _colortext As Integer
    Private _gestion As Boolean
    Private _gestionloc As String
    Private _inventory As Boolean
    Private _tree As String

    ''' <summary>
    ''' UserPath is the folder holding both userconfig.ini and the database file, and must not end
    ''' with a separator since one is appended; each outcome may ask the user through message boxes.
    ''' </summary>
    Sub New(UserPath As String)
        _filepath = UserPath & "\userconfig.ini"
        'Vérifie l'existence du fichier ini utilisateur
        If My.Computer.FileSystem.FileExists(_filepath) Then
            'Lecture du fichier d'initialisation 
            Dim fs As New FileStream(_filepath, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The stream is read more than once, so each reader rewinds it first; the Finally
            ' closes it on every path, including the Exit Sub branches.
            Try
                Dim formatter As New SoapFormatter
                ' A file failing the shape check goes into the same recovery path as a failed
                ' deserialization.
                If Not IsSettingsDocument(fs) Then
                    Throw New SerializationException()
                End If
                ' IsSettingsDocument read the stream through, so it is rewound before
                ' deserializing.
                fs.Seek(0, SeekOrigin.Begin)
                Dim settings As MySettings = CType(formatter.Deserialize(fs), MySettings)
                _database = settings.database
                _color = settings.color
                _colortext = settings.colortext
                _gestion = settings.gestion
                _gestionloc = settings.gestionloc
                _inventory = settings.inventory
                _tree = settings.tree
            Catch ex As SerializationException
                MsgBox("Il y a eu un problème lors de la lecture du fichier d'initialisation." & vbCrLf &
                       "L'application va tenter une récupération.")
                'Récupération manuelle des données
                Try
                    ' The check or the deserializer has moved the position, so recovery starts
                    ' again from the beginning.
                    fs.Seek(0, SeekOrigin.Begin)
                    Dim databaseName As String = ""
                    Dim reader As XmlReader
                    reader = XmlReader.Create(fs)
                    ' ReadToFollowing jumps to the first element named database anywhere, matching
                    ' the MySettings field name; if none exists, ReadInnerXml returns an empty
                    ' string and the test below treats it as a missing name.
                    reader.ReadToFollowing("database")
                    databaseName = reader.ReadInnerXml
                    If String.IsNullOrEmpty(databaseName) Then
                        If MsgBox("Le Nom de la base de donnée n'a pas été trouvé dans le fichier d'initialisation" & vbCrLf &
       "Le nom par défaut d'une base est : " & My.Settings.Database_app & vbCrLf &
       "Voulez-vous utiliser ce nom de base ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            _database = My.Settings.Database_app
                            _color = My.Settings.Color_app.ToArgb
                            _colortext = My.Settings.ColorText_app.ToArgb
                            _gestion = My.Settings.Gestion_app
                            ' GestionLoc_app and Tree_app are indexed settings whose first entry
                            ' serves as the default.
                            _gestionloc = My.Settings.GestionLoc_app(0)
                            ' Inventory has no application default and is set to False in each
                            ' branch that applies defaults.
                            _inventory = False
                            _tree = My.Settings.Tree_app(0)
                        Else
                            MsgBox("Impossible de démarrer l'application.")
                            Application.Exit()
                            ' Leaving here skips the database-file check below; the Finally still
                            ' closes the stream.
                            Exit Sub
                        End If
                    Else
                        ' Only the recovered name is kept; every other option reverts to its
                        ' default.
                        MsgBox("Le Nom de la base de donnée a été trouvé." & vbCrLf & "Les autres options sont remises à zéro")
                        _database = databaseName
                        _color = My.Settings.Color_app.ToArgb
                        _colortext = My.Settings.ColorText_app.ToArgb
                        _gestion = My.Settings.Gestion_app
                        _gestionloc = My.Settings.GestionLoc_app(0)
                        _inventory = False
                        _tree = My.Settings.Tree_app(0)
                    End If
                Catch ex2 As Exception
                    ' Any exception during recovery, such as malformed XML, lands here and ends
                    ' the application.
                    MsgBox("Impossible de lire le fichier d'initialisation via la récupération." & vbCrLf &
                           "L'application va fermer." & vbCrLf &
                           ex2.Message)
                    Application.Exit()
                    Exit Sub
                End Try
            Finally
                fs.Close()
            End Try
            ' The database file is looked up directly inside UserPath.
            If My.Computer.FileSystem.FileExists(UserPath & "\" & _database) Then
                'La base existe, ce fichier .ini a été créé par MySettings
            Else
                If MsgBox("La Base de données : " & _database & " n'est pas présente dans le dossier database." & vbCrLf & "Voulez-vous créer une nouvelle base ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' An empty name is the same marker set when neither file exists: a new
                    ' database must be created.
                    _database = ""
                Else
                    MsgBox("Impossible de démarrer l'application.")
                    Application.Exit()
                End If
            End If
        Else
            'Le fichier user .ini n'est pas présent, on vérifie quand même si la base par défaut est présente
            If My.Computer.FileSystem.FileExists(UserPath & "\" & My.Settings.Database_app) Then
                ' Without a config file, the default database is offered only when its file
                ' already exists in UserPath.
                If MsgBox("L'application n'a pas trouvé le fichier d'initialisation" & vbCrLf &
           "Cependant, il semble que la base de données par défaut soit présente" & vbCrLf &
           "Voulez-vous l'utiliser ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    _database = My.Settings.Database_app
                    _color = My.Settings.Color_app.ToArgb
                    _colortext = My.Settings.ColorText_app.ToArgb
                    _gestion = My.Settings.Gestion_app
                    _gestionloc = My.Settings.GestionLoc_app(0)
                    _inventory = False
                    _tree = My.Settings.Tree_app(0)
                Else
                    MsgBox("Impossible de démarrer l'application.")
                    Application.Exit()
                End If
            Else
                'La base par défaut et le fichier de configuration ne sont pas présents. 
                'L'utilisateur doit en créer une
                _database = ""
            End If
        End If
    End Sub

    Public Property Database_User As String
        Get
            Return _database
        End Get
        Set
            _database = Value
        End Set
    End Property

    ''' <summary>
    ''' FromArgb builds a new Color each time, so Color.Red set here comes back with the same ARGB
    ''' value but not as a named color.
    ''' </summary>
    Public Property Color_User As Color
        Get
            Return Color.FromArgb(_color)
        End Get
        Set
            _color = Value.ToArgb
        End Set
    End Property

    Public Property ColorText_User As Color
        Get
            Return Color.FromArgb(_colortext)
        End Get
        Set
            _colortext = Value.ToArgb
        End Set
    End Property

    Public Property Gestion_User As Boolean
        Get
            Return _gestion
        End Get
        Set
            _gestion = Value
        End Set
    End Property

    Public Property GestionLoc_User As String
        Get
            Return _gestionloc
        End Get
        Set
            _gestionloc = Value
        End Set
    End Property

    Public Property Inventory As Boolean
        Get
            Return _inventory
        End Get
        Set
            _inventory = Value
        End Set
    End Property

    Public Property Tree_User As String
        Get
            Return _tree
        End Get
        Set
            _tree = Value
        End Set
    End Property

    ''' <summary>
    ''' Parses the stream and compares its structure with a model envelope made by serializing a
    ''' default MySettings; any mismatch returns False rather than throwing.
    ''' </summary>
    Private Shared Function IsSettingsDocument(stream As Stream) As Boolean
        ' With no resolver and DTDs ignored, parsing fetches no external resources.
        Dim doc As New XmlDocument With {.XmlResolver = Nothing}
        Try
            Using reader As XmlReader = XmlReader.Create(stream, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing})
                doc.Load(reader)
            End Using
        Catch ex As XmlException
            Return False
        End Try
        Dim expected As New XmlDocument With {.XmlResolver = Nothing}
        Using ms As New MemoryStream
            Dim formatter As New SoapFormatter
            ' The model gives the expected Envelope, Body and settings element names and
            ' namespaces, so renaming MySettings or its namespace changes what is accepted.
            formatter.Serialize(ms, New MySettings)
            ms.Position = 0
            expected.Load(ms)
        End Using
        Dim envelope As XmlElement = doc.DocumentElement
        Dim model As XmlElement = expected.DocumentElement
        If envelope Is Nothing OrElse envelope.LocalName <> model.LocalName OrElse envelope.NamespaceURI <> model.NamespaceURI Then Return False
        Dim parts As List(Of XmlElement) = envelope.ChildNodes.OfType(Of XmlElement)().ToList()
        Dim modelBody As XmlElement = model.ChildNodes.OfType(Of XmlElement)().First()
        ' The envelope must hold exactly one child element, matching the model's Body.
        If parts.Count <> 1 OrElse parts(0).LocalName <> modelBody.LocalName OrElse parts(0).NamespaceURI <> modelBody.NamespaceURI Then Return False
        Dim modelSettings As XmlElement = modelBody.ChildNodes.OfType(Of XmlElement)().First()
        ' The settings namespace is cut at the first URL-encoded comma, and the check below
        ' accepts that prefix alone or followed by a comma, so details after the assembly name may
        ' differ.
        Dim assemblyNs As String = modelSettings.NamespaceURI.Split({"%2C"}, StringSplitOptions.None)(0)
        Dim items As List(Of XmlElement) = parts(0).ChildNodes.OfType(Of XmlElement)().ToList()
        ' An empty Body is rejected; the first item must be the settings object.
        If items.Count = 0 Then Return False
        Dim root As XmlElement = items(0)
        If root.LocalName <> modelSettings.LocalName OrElse Not (root.NamespaceURI = assemblyNs OrElse root.NamespaceURI.StartsWith(assemblyNs & "%2C", StringComparison.Ordinal)) Then Return False
        ' An explicit xsi:type on the settings element is refused, so the element type comes only
        ' from its name and namespace.
        If root.HasAttribute("type", XmlSchema.InstanceNamespace) Then Return False
        For Each field As XmlElement In root.ChildNodes.OfType(Of XmlElement)()
            If Not IsPlainField(field) Then Return False
        Next
        ' Any further top-level items are allowed only as plain SOAP-encoding string elements.
        For Each item As XmlElement In items.Skip(1)
            If item.LocalName <> "string" OrElse item.NamespaceURI <> "http://schemas.xmlsoap.org/soap/encoding/" OrElse Not IsPlainField(item) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' A field passes only if it has no child elements and every attribute is a namespace
    ''' declaration, an id, a local href, xsi:null, or an xsi:type naming an XML Schema type.
    ''' </summary>
    Private Shared Function IsPlainField(field As XmlElement) As Boolean
        If field.ChildNodes.OfType(Of XmlElement)().Any() Then Return False
        For Each attr As XmlAttribute In field.Attributes
            If attr.NamespaceURI = "http://www.w3.org/2000/xmlns/" Then Continue For
            If attr.NamespaceURI = "" AndAlso attr.LocalName = "id" Then Continue For
            ' Only fragment references inside the document pass, such as "#ref-4".
            If attr.NamespaceURI = "" AndAlso attr.LocalName = "href" AndAlso attr.Value.StartsWith("#", StringComparison.Ordinal) Then Continue For
            If attr.NamespaceURI = XmlSchema.InstanceNamespace AndAlso attr.LocalName = "null" Then Continue For
            If attr.NamespaceURI = XmlSchema.InstanceNamespace AndAlso attr.LocalName = "type" Then
                Dim typeParts As String() = attr.Value.Split(":"c)
                ' For example, xsi:type="xsd:int" passes when xsd is bound to the XML Schema
                ' namespace; "a:b:c" splits into three parts and fails.
                If typeParts.Length = 2 AndAlso field.GetNamespaceOfPrefix(typeParts(0)) = XmlSchema.Namespace Then Continue For
            End If
            Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Copies every field into a new MySettings and serializes it with FileMode.Create, replacing
    ''' any previous file; an empty database name is written as is.
    ''' </summary>
    Public Sub Save()
        Dim settings As New MySettings With {
            .database = _database,
            .color = _color,
            .colortext = _colortext,
            .gestion = _gestion,
            .gestionloc = _gestionloc,
            .inventory = _inventory,
            .tree = _tree
    }
        Dim formatter As New SoapFormatter
        'si le fichier existe, il est devient écrasé, pas de doublon.
        Dim fs As New FileStream(_filepath, FileMode.Create, FileAccess.Write, FileShare.None)
        formatter.Serialize(fs, settings)
        fs.Close()
    End Sub
End Class
<Serializable()>
Public Class MySettings
    ''' <summary>
    ''' The SOAP element names come from these field names, and the recovery path searches for
    ''' "database" by name.
    ''' </summary>
    Public database As String
    Public color As Integer
    Public colortext As Integer
    Public gestion As Boolean
    Public gestionloc As String
    Public inventory As Boolean
    Public tree As String
End Class
