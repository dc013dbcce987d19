' Stand-in for GalteZa's DLSqlServerObjectList, an outside library that no registry serves: reads
' a server's databases with their tables and code objects (procedures, functions) and adds them to
' a tree under a given node, with the image keys "database", "table" and "code".
Namespace GalteZa
    Public Class DLSqlServerObjectList

        Public Enum TreeFillStyleEnum
            Flat = 0
        End Enum

        Private ReadOnly _server As SqlLib
        ' Each database with its objects: column 0 the name, column 1 "table" or "code".
        Private ReadOnly _objects As New List(Of KeyValuePair(Of String, DataTable))

        Public Property AllDatabases As Boolean
        Public Property TreeFillStyle As TreeFillStyleEnum
        Public Property TreeImageList As ImageList

        Public Sub New(server As SqlLib)
            _server = server
        End Sub

        Private Function DatabasesQuery() As String
            Select Case _server.Settings.Server_Type
                Case SQLLibConnectionSettings.Server_Type_Enum.PostgreSql
                    Return "SELECT datname FROM pg_database WHERE NOT datistemplate AND datallowconn ORDER BY datname"
                Case SQLLibConnectionSettings.Server_Type_Enum.MySql
                    Return "SELECT schema_name FROM information_schema.schemata ORDER BY schema_name"
                Case Else
                    Return "SELECT name FROM sys.databases ORDER BY name"
            End Select
        End Function

        Private Function ObjectsQuery() As String
            Select Case _server.Settings.Server_Type
                Case SQLLibConnectionSettings.Server_Type_Enum.PostgreSql
                    Return "SELECT table_schema || '.' || table_name, 'table' FROM information_schema.tables WHERE table_schema NOT IN ('pg_catalog', 'information_schema') " &
                           "UNION ALL SELECT routine_schema || '.' || routine_name, 'code' FROM information_schema.routines WHERE routine_schema NOT IN ('pg_catalog', 'information_schema') ORDER BY 2 DESC, 1"
                Case SQLLibConnectionSettings.Server_Type_Enum.MySql
                    Return "SELECT table_name, 'table' FROM information_schema.tables WHERE table_schema = DATABASE() " &
                           "UNION ALL SELECT routine_name, 'code' FROM information_schema.routines WHERE routine_schema = DATABASE() ORDER BY 2 DESC, 1"
                Case Else
                    Return "SELECT s.name + '.' + o.name, CASE WHEN o.type = 'U' THEN 'table' ELSE 'code' END FROM sys.objects o JOIN sys.schemas s ON s.schema_id = o.schema_id " &
                           "WHERE o.type IN ('U', 'P', 'FN', 'IF', 'TF') ORDER BY 2 DESC, 1"
            End Select
        End Function

        ''' <summary>Reads the databases (all of them with AllDatabases, else the connection's
        ''' own) and their objects. False when the server cannot be read.</summary>
        Public Function FillObjectList() As Boolean
            Try
                _objects.Clear()
                Dim names As New List(Of String)
                If AllDatabases Then
                    For Each row As DataRow In _server.ExecuteDataTable(DatabasesQuery()).Rows
                        names.Add(row(0).ToString())
                    Next
                Else
                    names.Add(_server.Settings.Database)
                End If
                For Each name In names
                    Dim db As New SqlLib(Nothing) With {.Settings = _server.Settings.Clone()}
                    db.Settings.Database = name
                    _objects.Add(New KeyValuePair(Of String, DataTable)(name, db.ExecuteDataTable(ObjectsQuery())))
                Next
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub PopulateTreeView(tree As TreeView, parentNode As TreeNode, Optional expandParent As Boolean = True)
            Dim nodes = If(parentNode Is Nothing, tree.Nodes, parentNode.Nodes)
            tree.BeginUpdate()
            For Each db In _objects
                Dim dbNode = nodes.Add(db.Key, db.Key, "database", "database")
                For Each row As DataRow In db.Value.Rows
                    Dim kind = row(1).ToString()
                    dbNode.Nodes.Add(row(0).ToString(), row(0).ToString(), kind, kind)
                Next
            Next
            tree.EndUpdate()
            If expandParent AndAlso parentNode IsNot Nothing Then parentNode.Expand()
        End Sub

    End Class
End Namespace
