' SQL Server stand-in (not Microsoft SQL Server): one server instance, with its catalog of attached
' databases (each one SQLite file, the .MDF) and its linked servers, kept in "<name>.catalog".
Imports System.IO
Imports Microsoft.Data.Sqlite

Public Class DatabaseEntry
    Public Name As String
    Public DataFile As String
    Public LogFile As String

    ''' <summary>The SQLite file's full path (file names are taken relative to the working folder).</summary>
    Public ReadOnly Property FullPath As String
        Get
            Return Path.GetFullPath(DataFile)
        End Get
    End Property
End Class

Public Class SqlInstance
    ''' <summary>Every server of this process (linked servers look here).</summary>
    Public Shared ReadOnly Instances As New List(Of SqlInstance)
    ''' <summary>All engine work of the process runs under this lock.</summary>
    Public Shared ReadOnly EngineLock As New Object()
    Private Shared ReadOnly MetaCache As New Dictionary(Of String, DbMeta)

    Private ReadOnly _name As String
    Private ReadOnly _address As String
    Public ReadOnly Databases As New List(Of DatabaseEntry)
    Public ReadOnly LinkedServers As New List(Of String)

    Public Sub New(ByVal name As String, ByVal address As String)
        _name = name
        _address = address
        LoadCatalog()
        SyncLock Instances
            Instances.Add(Me)
        End SyncLock
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _name
        End Get
    End Property

    Private ReadOnly Property CatalogFile As String
        Get
            Return _name & ".catalog"
        End Get
    End Property

    Private Sub LoadCatalog()
        If Not File.Exists(CatalogFile) Then Return
        For Each line In File.ReadAllLines(CatalogFile)
            Dim f = line.Split(ControlChars.Tab)
            If f(0) = "D" AndAlso f.Length >= 4 Then Databases.Add(New DatabaseEntry With {.Name = f(1), .DataFile = f(2), .LogFile = f(3)})
            If f(0) = "L" AndAlso f.Length >= 2 Then LinkedServers.Add(f(1))
        Next
    End Sub

    Public Sub SaveCatalog()
        Dim lines As New List(Of String)
        For Each d In Databases : lines.Add("D" & vbTab & d.Name & vbTab & d.DataFile & vbTab & d.LogFile) : Next
        For Each l In LinkedServers : lines.Add("L" & vbTab & l) : Next
        File.WriteAllLines(CatalogFile, lines)
    End Sub

    Public Function FindDatabase(ByVal n As String) As DatabaseEntry
        For Each d In Databases
            If String.Equals(d.Name, n, StringComparison.OrdinalIgnoreCase) Then Return d
        Next
        Return Nothing
    End Function

    ''' <summary>True when the name is this server's name or address.</summary>
    Public Function IsNamed(ByVal n As String) As Boolean
        If String.Equals(n, _name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(n, _address, StringComparison.OrdinalIgnoreCase) Then Return True
        Dim host = _address.Split(":"c)(0)
        If String.Equals(n, host, StringComparison.OrdinalIgnoreCase) Then Return True
        If (host = "127.0.0.1" OrElse host = "0.0.0.0") AndAlso (n = "(local)" OrElse n.ToLowerInvariant() = "localhost" OrElse n = ".") Then Return True
        Return False
    End Function

    ''' <summary>The server a four-part name's first part refers to: this one or one of its linked servers.</summary>
    Public Function ResolveServer(ByVal n As String) As SqlInstance
        If IsNamed(n) Then Return Me
        Dim linked = LinkedServers.Any(Function(l) String.Equals(l, n, StringComparison.OrdinalIgnoreCase))
        If linked Then
            SyncLock Instances
                For Each i In Instances
                    If i.IsNamed(n) Then Return i
                Next
            End SyncLock
        End If
        Throw New SqlServerError(7202, "Could not find server '" & n & "' in sys.servers. Verify that the correct server name was specified. If necessary, execute the stored procedure sp_addlinkedserver to add the server to sys.servers.", 11)
    End Function

    ''' <summary>Opens a session on the database named in LOGIN7 ("" or Nothing = master).</summary>
    Public Function Connect(ByVal database As String) As SqlSession
        SyncLock EngineLock
            If String.IsNullOrEmpty(database) OrElse database.ToLowerInvariant() = "master" Then Return New SqlSession(Me, Nothing)
            Dim d = FindDatabase(database)
            If d IsNot Nothing AndAlso Not File.Exists(d.FullPath) Then
                Databases.Remove(d)
                SaveCatalog()
                d = Nothing
            End If
            If d Is Nothing Then Throw New SqlServerError(4060, "Cannot open database """ & database & """ requested by the login. The login failed.", 11)
            Return New SqlSession(Me, d)
        End SyncLock
    End Function

    ''' <summary>Opens a SQLite connection with SQL Server's collations and functions.</summary>
    Public Shared Function OpenConnection(ByVal fullPath As String, ByVal create As Boolean, ByVal session As SqlSession) As SqliteConnection
        Dim b As New SqliteConnectionStringBuilder()
        b.DataSource = If(fullPath, ":memory:")
        b.Pooling = False
        b.Mode = If(create OrElse fullPath Is Nothing, SqliteOpenMode.ReadWriteCreate, SqliteOpenMode.ReadWrite)
        Dim cn As New SqliteConnection(b.ToString())
        cn.Open()
        RegisterFunctions(cn, session)
        Return cn
    End Function

    ''' <summary>The metadata of a database file (loaded once, kept while it is attached).</summary>
    Public Shared Function GetMeta(ByVal fullPath As String) As DbMeta
        Dim m As DbMeta = Nothing
        If MetaCache.TryGetValue(fullPath, m) Then Return m
        Using cn = OpenConnection(fullPath, False, Nothing)
            m = DbMeta.Load(cn, "main")
        End Using
        MetaCache(fullPath) = m
        Return m
    End Function

    Public Shared Sub ForgetMeta(ByVal fullPath As String)
        MetaCache.Remove(fullPath)
    End Sub
End Class
