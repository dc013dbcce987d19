Imports GalteZa
Imports GalteZa.Common
Imports GalteZa.Interfaces.DLGlobalInterfaces

Namespace GalteZaRepository.Repository

    ''' <summary>
    ''' The repository of servers and groups, kept in the DLRepository database that
    ''' DeployRepositoryDatabase creates. A server can belong to several groups; a group can sit
    ''' under a parent group. All SQL goes through Connection and takes values as parameters.
    ''' </summary>
    Public Class DLRepositoryCollection

        ''' <summary>
        ''' These values are the keys of _tables and the WhichObjects value of RepositoryChanged.
        ''' </summary>
        Public Enum RepositoryType_Enum
            Servers = 0
            Groups = 1
        End Enum

        Public Enum RepositoryState_Enum
            StateChanged = 1
        End Enum

        ''' <summary>
        ''' Each successful server write raises this with Servers, and each group write raises it
        ''' with Groups. Load raises nothing.
        ''' </summary>
        Public Event RepositoryChanged(NewState As RepositoryState_Enum, WhichObjects As RepositoryType_Enum)
        Public Event RepositoryDeployStarted()
        ''' <summary>
        ''' Item counts steps: one for the database check, then one for each schema statement. The
        ''' percent is computed with integer division.
        ''' </summary>
        Public Event SQLExecutionProgress(Item As Integer, OutOfItem As Integer, percent As Integer)
        Public Event RepositoryDeployCompleted()

        ''' <summary>
        ''' CREATE DATABASE quotes the name, so PostgreSQL keeps its mixed case. The pg_database
        ''' check compares the same exact spelling.
        ''' </summary>
        Public Const RepositoryDatabaseName As String = "DLRepository"

        ''' <summary>The repository's schema (PostgreSQL), one statement each.</summary>
        Private Shared ReadOnly Schema As String() = {
            "CREATE TABLE IF NOT EXISTS RepositoryServers (ServerGuid VARCHAR(36) PRIMARY KEY, ServerLogicalName VARCHAR(255) NOT NULL, " &
            "ServerAddress VARCHAR(255) NOT NULL, Port INTEGER NOT NULL DEFAULT 0, ServerType INTEGER NOT NULL DEFAULT 0, " &
            "AuthenticationType INTEGER NOT NULL DEFAULT 0, Username VARCHAR(255), Password VARCHAR(255), Encrypt BOOLEAN NOT NULL DEFAULT FALSE, " &
            "DefaultDatabase VARCHAR(255), Comments TEXT, LastConnection TIMESTAMP NULL, LastConnectionStatus TEXT)",
            "CREATE TABLE IF NOT EXISTS RepositoryGroups (GroupGuid VARCHAR(36) PRIMARY KEY, GroupName VARCHAR(255) NOT NULL UNIQUE, " &
            "ParentGroupGuid VARCHAR(36) NULL, GroupOrder INTEGER NOT NULL DEFAULT 0)",
            "CREATE TABLE IF NOT EXISTS RepositoryServerGroups (ServerGuid VARCHAR(36) NOT NULL, GroupGuid VARCHAR(36) NOT NULL, PRIMARY KEY (ServerGuid, GroupGuid))"}

        ''' <summary>
        ''' Callers append WHERE and ORDER BY clauses, so this text must end without a clause.
        ''' ServerFromRow reads the columns by name, not by position.
        ''' </summary>
        Private Const ServersSelect As String = "SELECT ServerGuid, ServerLogicalName, ServerAddress, Port, ServerType, AuthenticationType, Username, Password, " &
                                                "Encrypt, DefaultDatabase, Comments, LastConnection, LastConnectionStatus FROM RepositoryServers"

        ''' <summary>
        ''' Only Load fills this dictionary; each call replaces both entries.
        ''' </summary>
        Private ReadOnly _tables As New Dictionary(Of RepositoryType_Enum, DataTable)

        Public Property WR As New DLProjectWrapper
        Public Property Connection As SqlLib

        Public Property MyLogger As DLLogger
            Get
                Return WR.myLogger
            End Get
            Set(value As DLLogger)
                WR.myLogger = value
            End Set
        End Property

        ''' <summary>
        ''' This passes straight through to Connection, so setting it redirects every later
        ''' repository query.
        ''' </summary>
        Public Property ConnectionSettings As SQLLibConnectionSettings
            Get
                Return Connection.Settings
            End Get
            Set(value As SQLLibConnectionSettings)
                Connection.Settings = value
            End Set
        End Property

        ''' <summary>
        ''' The logger is set before Connection is built, and the same logger instance is given to
        ''' the SqlLib.
        ''' </summary>
        Public Sub New(logger As DLLogger)
            MyLogger = logger
            Connection = New SqlLib(logger)
        End Sub

        ''' <summary>The table that the last Load read, or Nothing before one.</summary>
        Default Public ReadOnly Property Item(which As RepositoryType_Enum) As DataTable
            Get
                ' The ContainsKey test lets the indexer return Nothing before the first Load
                ' instead of throwing.
                Return If(_tables.ContainsKey(which), _tables(which), Nothing)
            End Get
        End Property

        Private Sub Changed(which As RepositoryType_Enum)
            RaiseEvent RepositoryChanged(RepositoryState_Enum.StateChanged, which)
        End Sub

        ''' <summary>
        ''' Failed reports through WR and always returns False, so each Catch block can end with
        ''' Return Failed(...).
        ''' </summary>
        Private Function Failed(ex As Exception, source As String) As Boolean
            WR.ReportError(ex, source)
            Return False
        End Function

        ''' <summary>
        ''' Servers are read first; if the group read then throws, the Servers entry has already
        ''' been replaced and Load returns False.
        ''' </summary>
        Public Function Load() As Boolean
            Try
                _tables(RepositoryType_Enum.Servers) = Connection.ExecuteDataTable(ServersSelect & " ORDER BY ServerLogicalName")
                _tables(RepositoryType_Enum.Groups) = groupsLoadAll()
                Return True
            Catch ex As Exception
                Return Failed(ex, "Load")
            End Try
        End Function

#Region "Servers"

        ''' <summary>The servers of a group (its own, not its subgroups'), of "&lt;All&gt;", or
        ''' "&lt;Unassigned&gt;" to any group.</summary>
        Public Function ServersInGroup(groupName As String) As DataTable
            ' The two markers are checked before any group name, so a real group named "<All>" or
            ' "<Unassigned>" can't be listed by name.
            Select Case groupName
                Case "<All>"
                    Return Connection.ExecuteDataTable(ServersSelect & " ORDER BY ServerLogicalName")
                Case "<Unassigned>"
                    ' RepositoryServerGroups.ServerGuid is NOT NULL, so the NOT IN subquery never
                    ' meets a NULL that would make it match nothing.
                    Return Connection.ExecuteDataTable(ServersSelect & " WHERE ServerGuid NOT IN (SELECT ServerGuid FROM RepositoryServerGroups) ORDER BY ServerLogicalName")
                Case Else
                    ' The group is matched by name through the join. Using IN keeps each server to
                    ' one row.
                    Return Connection.ExecuteDataTable(ServersSelect & " WHERE ServerGuid IN (SELECT sg.ServerGuid FROM RepositoryServerGroups sg " &
                                                       "JOIN RepositoryGroups g ON g.GroupGuid = sg.GroupGuid WHERE g.GroupName = @group) ORDER BY ServerLogicalName", "@group", groupName)
            End Select
        End Function

        ''' <summary>The servers of the group and of all its subgroups, each counted once.</summary>
        Public Function GetTotalServerCountForGroup(groupName As String) As Integer
            ' Example: with A as root, B under A and C under B, a request for "B" skips A, adds B
            ' by name, then adds C because its parent B is already in the set. Root groups have
            ' DBNull parents, whose ToString is empty and never a group key.
            Dim groups = groupsLoadAll()
            Dim inGroup As New HashSet(Of String)
            For Each row As DataRow In groups.Rows
                ' Parents come before their children, so one pass gathers the whole subtree.
                If row("GroupName").ToString() = groupName OrElse inGroup.Contains(row("ParentGroupGuid").ToString()) Then inGroup.Add(row("GroupGuid").ToString())
            Next
            Dim servers As New HashSet(Of String)
            ' The HashSet counts a server assigned to both A and B once for "A". An unknown group
            ' name leaves the subtree empty, so the count is 0.
            For Each row As DataRow In Connection.ExecuteDataTable("SELECT ServerGuid, GroupGuid FROM RepositoryServerGroups").Rows
                If inGroup.Contains(row(1).ToString()) Then servers.Add(row(0).ToString())
            Next
            Return servers.Count
        End Function

        ''' <summary>
        ''' A non-empty guid is the only key tried, even when it finds nothing. Without one, the
        ''' name is tried first and then the address. ServerLogicalName is not unique, so only the
        ''' first returned row is used.
        ''' </summary>
        Private Function FindServerRow(serverGuid As Guid, serverAddress As String, serverName As String) As DataRow
            Dim dt As DataTable = Nothing
            If serverGuid <> Guid.Empty Then
                dt = Connection.ExecuteDataTable(ServersSelect & " WHERE ServerGuid = @guid", "@guid", serverGuid.ToString())
            Else
                If Not String.IsNullOrEmpty(serverName) Then dt = Connection.ExecuteDataTable(ServersSelect & " WHERE ServerLogicalName = @name", "@name", serverName)
                If (dt Is Nothing OrElse dt.Rows.Count = 0) AndAlso Not String.IsNullOrEmpty(serverAddress) Then
                    dt = Connection.ExecuteDataTable(ServersSelect & " WHERE ServerAddress = @address", "@address", serverAddress)
                End If
            End If
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Private Shared Function ServerFromRow(row As DataRow) As RepositoryServer
            ' Only the nullable text columns go through this DBNull check; the NOT NULL columns
            ' are cast directly.
            Dim text = Function(column As String) If(IsDBNull(row(column)), Nothing, row(column).ToString())
            Return New RepositoryServer With {
                .serverGuid = New Guid(row("ServerGuid").ToString()), .serverLogicalname = text("ServerLogicalName"),
                .serverAddress = text("ServerAddress"), .ServerPort = CInt(row("Port")),
                .serverType = CType(CInt(row("ServerType")), SQLLibConnectionSettings.Server_Type_Enum),
                .AuthenticationType = CType(CInt(row("AuthenticationType")), SQLLibConnectionSettings.Authentication_Type_Enum),
                .username = text("Username"), .password = text("Password"), .Encrypt = CBool(row("Encrypt")),
                .defaultDatabase = text("DefaultDatabase"), .serverComments = text("Comments"),
                .LastConnection = If(IsDBNull(row("LastConnection")), DateTime.MinValue, CDate(row("LastConnection"))),
                .LastConnectionStatus = text("LastConnectionStatus")}
        End Function

        ''' <summary>The server with that guid, else that name, else that address; a server with
        ''' no address when there is none.</summary>
        Public Function serverLoad(serverGuid As Guid, serverAddress As String, serverName As String) As IRepositoryServer
            Dim row = FindServerRow(serverGuid, serverAddress, serverName)
            ' A blank RepositoryServer has Guid.Empty, so callers can test serverGuid to tell that
            ' nothing was found.
            Return If(row Is Nothing, New RepositoryServer, ServerFromRow(row))
        End Function

        Public Function serverLoadSQLLibConnectionSettings(serverGuid As Guid, serverAddress As String, serverName As String) As SQLLibConnectionSettings
            Return IRepositoryServerToSqlLibSettings(serverLoad(serverGuid, serverAddress, serverName))
        End Function

        Public Function serverDataRowToSqlLibSettings(row As DataRow) As SQLLibConnectionSettings
            Return IRepositoryServerToSqlLibSettings(ServerFromRow(row))
        End Function

        ''' <summary>
        ''' Only connection fields are copied; guid, logical name, comments and last-connection data
        ''' are dropped.
        ''' </summary>
        Public Function IRepositoryServerToSqlLibSettings(server As IRepositoryServer) As SQLLibConnectionSettings
            Return New SQLLibConnectionSettings With {
                .Server_Address = server.serverAddress, .Server_Port = server.ServerPort, .Server_Type = server.serverType,
                .Authentication_Type = server.AuthenticationType, .Username = server.username, .Password = server.password,
                .Encrypt = server.Encrypt, .Database = server.defaultDatabase}
        End Function

        ''' <summary>Saves a new server, or updates the one with serverGuid unless enforceInsert.</summary>
        Public Function ServerSave(logicalName As String, settings As SQLLibConnectionSettings, comments As String, serverGuid As Guid,
                                   enforceInsert As Boolean, lastConnection As DateTime, lastConnectionStatus As String) As Boolean
            Try
                ' An update happens only when a non-empty guid already exists and enforceInsert is
                ' off. With enforceInsert and an existing guid, the INSERT hits the primary key,
                ' and the Catch block returns False.
                Dim update = Not enforceInsert AndAlso serverGuid <> Guid.Empty AndAlso
                             CInt(Connection.ExecuteScalar("SELECT COUNT(*) FROM RepositoryServers WHERE ServerGuid = @guid", "@guid", serverGuid.ToString())) > 0
                ' A non-empty guid that isn't in the table is inserted under that same guid; only
                ' Guid.Empty gets a fresh one.
                If serverGuid = Guid.Empty Then serverGuid = Guid.NewGuid()
                ' COALESCE keeps the stored last connection when @last is NULL, so an edit that
                ' passes DateTime.MinValue does not erase it; a NULL @status likewise keeps the
                ' stored status.
                Dim sql = If(update,
                    "UPDATE RepositoryServers SET ServerLogicalName = @name, ServerAddress = @address, Port = @port, ServerType = @type, AuthenticationType = @auth, " &
                    "Username = @user, Password = @password, Encrypt = @encrypt, DefaultDatabase = @database, Comments = @comments, " &
                    "LastConnection = COALESCE(@last, LastConnection), LastConnectionStatus = COALESCE(@status, LastConnectionStatus) WHERE ServerGuid = @guid",
                    "INSERT INTO RepositoryServers (ServerGuid, ServerLogicalName, ServerAddress, Port, ServerType, AuthenticationType, Username, Password, " &
                    "Encrypt, DefaultDatabase, Comments, LastConnection, LastConnectionStatus) VALUES (@guid, @name, @address, @port, @type, @auth, @user, " &
                    "@password, @encrypt, @database, @comments, @last, @status)")
                ' Parameters are passed as name/value pairs. MinValue becomes DBNull, the reverse
                ' of the mapping in ServerFromRow.
                Connection.ExecuteNonQuery(sql, "@guid", serverGuid.ToString(), "@name", logicalName, "@address", settings.Server_Address,
                    "@port", settings.Server_Port, "@type", CInt(settings.Server_Type), "@auth", CInt(settings.Authentication_Type),
                    "@user", settings.Username, "@password", settings.Password, "@encrypt", settings.Encrypt, "@database", settings.Database,
                    "@comments", comments, "@last", If(lastConnection = DateTime.MinValue, CObj(DBNull.Value), lastConnection), "@status", lastConnectionStatus)
                Changed(RepositoryType_Enum.Servers)
                Return True
            Catch ex As Exception
                Return Failed(ex, "ServerSave")
            End Try
        End Function

        ''' <summary>
        ''' The server is found by name only. Its group links are removed before the server row, so
        ''' no link is left pointing at a missing server.
        ''' </summary>
        Public Function serverDelete(serverName As String) As Boolean
            Try
                Dim row = FindServerRow(Guid.Empty, Nothing, serverName)
                If row Is Nothing Then Return False
                Connection.ExecuteNonQuery("DELETE FROM RepositoryServerGroups WHERE ServerGuid = @guid", "@guid", row("ServerGuid").ToString())
                Connection.ExecuteNonQuery("DELETE FROM RepositoryServers WHERE ServerGuid = @guid", "@guid", row("ServerGuid").ToString())
                Changed(RepositoryType_Enum.Servers)
                Return True
            Catch ex As Exception
                Return Failed(ex, "serverDelete")
            End Try
        End Function

        ''' <summary>Stores the last connection of the servers with that name or address. The tree
        ''' shows no status, so no change is raised.</summary>
        Public Function ServerLastConnectionSave(server As String, lastConnection As DateTime, status As String) As Boolean
            Try
                ' Every row whose name or address equals the text is updated; the result is True
                ' when at least one row changed. Here MinValue is stored as given, not turned into
                ' NULL.
                Return Connection.ExecuteNonQuery("UPDATE RepositoryServers SET LastConnection = @last, LastConnectionStatus = @status " &
                                                  "WHERE ServerLogicalName = @server OR ServerAddress = @server",
                                                  "@last", lastConnection, "@status", status, "@server", server) > 0
            Catch ex As Exception
                Return Failed(ex, "ServerLastConnectionSave")
            End Try
        End Function

        ''' <summary>
        ''' Both the server and the group are looked up by name; a missing one makes the call return
        ''' False without writing anything.
        ''' </summary>
        Public Function serverGroupAssign(serverName As String, groupName As String) As Boolean
            Try
                Dim server = FindServerRow(Guid.Empty, Nothing, serverName)
                Dim group = groupLoad(Guid.Empty, groupName)
                If server Is Nothing OrElse group.groupGuid = Guid.Empty Then Return False
                ' WHERE NOT EXISTS turns a repeated assignment into a no-op, yet the call still
                ' raises Changed and returns True.
                Connection.ExecuteNonQuery("INSERT INTO RepositoryServerGroups (ServerGuid, GroupGuid) SELECT @server, @group " &
                                           "WHERE NOT EXISTS (SELECT 1 FROM RepositoryServerGroups WHERE ServerGuid = @server AND GroupGuid = @group)",
                                           "@server", server("ServerGuid").ToString(), "@group", group.groupGuid.ToString())
                Changed(RepositoryType_Enum.Servers)
                Return True
            Catch ex As Exception
                Return Failed(ex, "serverGroupAssign")
            End Try
        End Function

        Public Function serverGroupUnassign(serverName As String, groupName As String) As Boolean
            Try
                ' One statement removes the link for every server with that name; Changed is
                ' raised only when some row was actually deleted.
                Dim removed = Connection.ExecuteNonQuery("DELETE FROM RepositoryServerGroups WHERE " &
                    "ServerGuid IN (SELECT ServerGuid FROM RepositoryServers WHERE ServerLogicalName = @server) AND " &
                    "GroupGuid IN (SELECT GroupGuid FROM RepositoryGroups WHERE GroupName = @group)", "@server", serverName, "@group", groupName)
                If removed > 0 Then Changed(RepositoryType_Enum.Servers)
                Return removed > 0
            Catch ex As Exception
                Return Failed(ex, "serverGroupUnassign")
            End Try
        End Function

#End Region

#Region "Groups"

        ''' <summary>All groups, GroupName second, each parent before its children.</summary>
        Public Function groupsLoadAll() As DataTable
            ' The LEFT JOIN gives root groups a NULL ParentGroupName. The SQL order by GroupOrder,
            ' then GroupName, is kept within each placement pass.
            Dim all = Connection.ExecuteDataTable("SELECT g.GroupGuid, g.GroupName, g.ParentGroupGuid, p.GroupName AS ParentGroupName, g.GroupOrder " &
                                                  "FROM RepositoryGroups g LEFT JOIN RepositoryGroups p ON p.GroupGuid = g.ParentGroupGuid ORDER BY g.GroupOrder, g.GroupName")
            ' Clone copies the columns without the rows, so ordered starts empty with the same
            ' schema.
            Dim ordered = all.Clone()
            Dim placed As New HashSet(Of String)
            Dim pending = all.Rows.Cast(Of DataRow)().ToList()
            While pending.Count > 0
                ' A group whose parent is missing, or a loop, is placed as it comes.
                Dim ready = pending.Where(Function(r) IsDBNull(r("ParentGroupGuid")) OrElse placed.Contains(r("ParentGroupGuid").ToString())).ToList()
                ' Taking every pending row when none is ready guarantees each pass removes at
                ' least one row, so the loop always ends.
                If ready.Count = 0 Then ready = pending
                For Each r In ready
                    ordered.ImportRow(r)
                    placed.Add(r("GroupGuid").ToString())
                    pending.Remove(r)
                Next
            End While
            Return ordered
        End Function

        ''' <summary>The group with that guid, else that name; an empty group when there is none.</summary>
        Public Function groupLoad(groupGuid As Guid, groupName As String) As IRepositoryGroup
            ' Each call reads and sorts the whole group table. Guids are compared as strings,
            ' matching the ToString form that groupSave writes.
            For Each row As DataRow In groupsLoadAll().Rows
                ' A non-empty guid decides the match alone, and the name is ignored in that case.
                If (groupGuid <> Guid.Empty AndAlso row("GroupGuid").ToString() = groupGuid.ToString()) OrElse
                   (groupGuid = Guid.Empty AndAlso row("GroupName").ToString() = groupName) Then
                    Return New RepositoryGroup With {.groupGuid = New Guid(row("GroupGuid").ToString()), .groupName = row("GroupName").ToString(),
                                                     .parentGroupName = If(IsDBNull(row("ParentGroupName")), Nothing, row("ParentGroupName").ToString())}
                End If
            Next
            Return New RepositoryGroup
        End Function

        ''' <summary>Saves a new group, or updates the one with groupGuid; an empty or unknown
        ''' parent name makes it a root group.</summary>
        Public Function groupSave(groupName As String, groupGuid As Guid, parentGroupName As String, groupOrder As Integer) As Boolean
            Try
                ' The parent is resolved by name; when no group matches, ParentGroupGuid is stored
                ' as NULL.
                Dim parent = groupLoad(Guid.Empty, parentGroupName)
                Dim parentGuid As Object = If(parent.groupGuid = Guid.Empty, CObj(DBNull.Value), parent.groupGuid.ToString())
                ' An update happens only when the guid already exists; otherwise the group is
                ' inserted under the given guid or a new one. A duplicate GroupName breaks the
                ' UNIQUE constraint, and the call returns False.
                Dim update = groupGuid <> Guid.Empty AndAlso groupLoad(groupGuid, Nothing).groupGuid <> Guid.Empty
                If groupGuid = Guid.Empty Then groupGuid = Guid.NewGuid()
                Connection.ExecuteNonQuery(If(update,
                    "UPDATE RepositoryGroups SET GroupName = @name, ParentGroupGuid = @parent, GroupOrder = @order WHERE GroupGuid = @guid",
                    "INSERT INTO RepositoryGroups (GroupGuid, GroupName, ParentGroupGuid, GroupOrder) VALUES (@guid, @name, @parent, @order)"),
                    "@guid", groupGuid.ToString(), "@name", groupName, "@parent", parentGuid, "@order", groupOrder)
                Changed(RepositoryType_Enum.Groups)
                Return True
            Catch ex As Exception
                Return Failed(ex, "groupSave")
            End Try
        End Function

        ''' <summary>Deletes the group and its server assignments; its subgroups become root groups.</summary>
        Public Function groupDelete(groupName As String, groupGuid As Guid) As Boolean
            Try
                Dim group = groupLoad(groupGuid, groupName)
                If group.groupGuid = Guid.Empty Then Return False
                Dim key = group.groupGuid.ToString()
                ' Children are detached first, then the group's assignments and the group row are
                ' removed, so no row is left referring to the deleted guid.
                Connection.ExecuteNonQuery("UPDATE RepositoryGroups SET ParentGroupGuid = NULL WHERE ParentGroupGuid = @guid", "@guid", key)
                Connection.ExecuteNonQuery("DELETE FROM RepositoryServerGroups WHERE GroupGuid = @guid", "@guid", key)
                Connection.ExecuteNonQuery("DELETE FROM RepositoryGroups WHERE GroupGuid = @guid", "@guid", key)
                Changed(RepositoryType_Enum.Groups)
                Return True
            Catch ex As Exception
                Return Failed(ex, "groupDelete")
            End Try
        End Function

#End Region

        ''' <summary>Creates the DLRepository database on ConnLib's server, if missing, and its
        ''' tables, raising SQLExecutionProgress after each step. Throws when a step fails.</summary>
        Public Sub DeployRepositoryDatabase(ConnLib As SqlLib)
            ' Started is raised before the Try and Completed in the Finally, so every Started is
            ' followed by a Completed, even when a step throws.
            RaiseEvent RepositoryDeployStarted()
            Try
                ' With three schema statements, total is 4, and the reported percents are 25, 50,
                ' 75 and 100.
                Dim total = Schema.Length + 1
                ' PostgreSQL's CREATE DATABASE has no IF NOT EXISTS, so the catalog is checked
                ' first.
                If CInt(ConnLib.ExecuteScalar("SELECT COUNT(*) FROM pg_database WHERE datname = @name", "@name", RepositoryDatabaseName)) = 0 Then
                    ConnLib.ExecuteNonQuery("CREATE DATABASE """ & RepositoryDatabaseName & """")
                End If
                RaiseEvent SQLExecutionProgress(1, total, 100 \ total)
                ' The settings are cloned, so pointing the new connection at the repository
                ' database leaves the caller's ConnLib unchanged.
                Dim target As New SqlLib(MyLogger) With {.Settings = ConnLib.Settings.Clone()}
                target.Settings.Database = RepositoryDatabaseName
                For i = 0 To Schema.Length - 1
                    ' Each statement uses IF NOT EXISTS, so running the deployment again leaves
                    ' existing tables and their rows in place.
                    target.ExecuteNonQuery(Schema(i))
                    RaiseEvent SQLExecutionProgress(i + 2, total, 100 * (i + 2) \ total)
                Next
            Finally
                RaiseEvent RepositoryDeployCompleted()
            End Try
        End Sub

    End Class

    ''' <summary>A server as the repository stores it.</summary>
    Public Class RepositoryServer
        Implements IRepositoryServer
        Public Property serverGuid As Guid Implements IRepositoryServer.serverGuid
        Public Property serverLogicalname As String Implements IRepositoryServer.serverLogicalname
        Public Property serverAddress As String Implements IRepositoryServer.serverAddress
        Public Property ServerPort As Integer Implements IRepositoryServer.ServerPort
        Public Property serverType As SQLLibConnectionSettings.Server_Type_Enum Implements IRepositoryServer.serverType
        Public Property AuthenticationType As SQLLibConnectionSettings.Authentication_Type_Enum Implements IRepositoryServer.AuthenticationType
        Public Property username As String Implements IRepositoryServer.username
        Public Property password As String Implements IRepositoryServer.password
        Public Property Encrypt As Boolean Implements IRepositoryServer.Encrypt
        Public Property defaultDatabase As String Implements IRepositoryServer.defaultDatabase
        Public Property serverComments As String Implements IRepositoryServer.serverComments
        ''' <summary>
        ''' These two fields are not part of IRepositoryServer; only ServerFromRow fills them, and
        ''' callers of serverLoad reach them only by casting to RepositoryServer.
        ''' </summary>
        Public Property LastConnection As DateTime
        Public Property LastConnectionStatus As String
    End Class

    ''' <summary>A group as the repository stores it.</summary>
    Public Class RepositoryGroup
        Implements IRepositoryGroup
        Public Property groupGuid As Guid Implements IRepositoryGroup.groupGuid
        Public Property groupName As String Implements IRepositoryGroup.groupName
        ''' <summary>
        ''' The parent is held by name, not guid; groupSave resolves it back to a guid by name.
        ''' </summary>
        Public Property parentGroupName As String Implements IRepositoryGroup.parentGroupName
    End Class

End Namespace
