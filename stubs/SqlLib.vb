' Stand-in for GalteZa's SqlLib, an outside library that no registry serves: one SQL server's
' connection and queries. Each Server_Type goes to its real provider: PostgreSql to Npgsql,
' SQLSERVER and Sql_mi to the framework's System.Data.SqlClient, MySql to MySqlConnector.
' A connection is opened per call, since background workers call it in parallel.
' Query values are passed as parameters: name, value, name, value, ...
Imports System.Data.Common
Imports System.Data.SqlClient

Namespace GalteZa
    Public Class SqlLib

        Public Enum Connection_Status_Enum
            Unknown = 0
            Connected = 1
            LoginFailed = 2
            Offline = 3
        End Enum

        Public Enum QueryExecutionResultEnum
            QueryExecuting = 0
            QuerySuccess = 1
            QueryFail = 2
            PingSuccess = 3
            PingFail = 4
        End Enum

        Private ReadOnly _logger As DLLogger

        Public Property Settings As New SQLLibConnectionSettings

        ''' <summary>The message of the last failed connection or query.</summary>
        Public Property LastError As String

        Public Sub New(logger As DLLogger)
            _logger = logger
        End Sub

        Private ReadOnly Property UsesLogin As Boolean
            Get
                Return Settings.Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_SQL
            End Get
        End Property

        Public ReadOnly Property ConnectionString As String
            Get
                With Settings
                    Select Case .Server_Type
                        Case SQLLibConnectionSettings.Server_Type_Enum.PostgreSql
                            Dim b As New Npgsql.NpgsqlConnectionStringBuilder With {
                                .Host = Settings.Server_Address, .Database = Settings.Database,
                                .Timeout = Math.Max(1, Settings.ConnectionTimeout), .CommandTimeout = Settings.QueryTimeout,
                                .SslMode = If(Settings.Encrypt, Npgsql.SslMode.Require, Npgsql.SslMode.Disable), .Pooling = False}
                            If .Server_Port > 0 Then b.Port = .Server_Port
                            If UsesLogin Then
                                b.Username = .Username
                                b.Password = .Password
                            Else
                                b.IntegratedSecurity = True
                            End If
                            Return b.ConnectionString
                        Case SQLLibConnectionSettings.Server_Type_Enum.MySql
                            Return MySqlConnectionString()
                        Case Else
                            Dim b As New SqlConnectionStringBuilder With {
                                .DataSource = Settings.Server_Address & If(Settings.Server_Port > 0, "," & Settings.Server_Port, ""),
                                .ConnectTimeout = Settings.ConnectionTimeout, .Encrypt = Settings.Encrypt,
                                .MultipleActiveResultSets = Settings.Use_Mars, .IntegratedSecurity = Not UsesLogin}
                            If Not String.IsNullOrEmpty(.Database) Then b.InitialCatalog = .Database
                            If UsesLogin Then
                                b.UserID = .Username
                                b.Password = .Password
                            End If
                            Return b.ConnectionString
                    End Select
                End With
            End Get
        End Property

        ' MySqlConnector's types are touched only here and in OpenMySql, so its assembly loads
        ' only for a MySql server.
        Private Function MySqlConnectionString() As String
            Dim b As New MySqlConnector.MySqlConnectionStringBuilder With {
                .Server = Settings.Server_Address, .Database = Settings.Database,
                .UserID = Settings.Username, .Password = Settings.Password,
                .ConnectionTimeout = CUInt(Math.Max(1, Settings.ConnectionTimeout)),
                .SslMode = If(Settings.Encrypt, MySqlConnector.MySqlSslMode.Required, MySqlConnector.MySqlSslMode.None)}
            If Settings.Server_Port > 0 Then b.Port = CUInt(Settings.Server_Port)
            Return b.ConnectionString
        End Function

        Private Function OpenMySql() As DbConnection
            Return New MySqlConnector.MySqlConnection(ConnectionString)
        End Function

        Private Function OpenConnection() As DbConnection
            Dim conn As DbConnection
            Select Case Settings.Server_Type
                Case SQLLibConnectionSettings.Server_Type_Enum.PostgreSql
                    conn = New Npgsql.NpgsqlConnection(ConnectionString)
                Case SQLLibConnectionSettings.Server_Type_Enum.MySql
                    conn = OpenMySql()
                Case Else
                    conn = New SqlConnection(ConnectionString)
            End Select
            conn.Open()
            Return conn
        End Function

        Private Function IsLoginFailure(ex As Exception) As Boolean
            Dim pg = TryCast(ex, Npgsql.PostgresException)
            If pg IsNot Nothing Then Return pg.SqlState.StartsWith("28")
            Dim ms = TryCast(ex, SqlException)
            If ms IsNot Nothing Then Return ms.Number = 18456
            ' A password the server asks for but was not given, or MySQL's refusal.
            Return ex.Message.IndexOf("password", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                   ex.Message.IndexOf("Access denied", StringComparison.OrdinalIgnoreCase) >= 0
        End Function

        Public Function ValidateConnectionStatus() As Connection_Status_Enum
            Try
                Using conn = OpenConnection()
                End Using
                Return Connection_Status_Enum.Connected
            Catch ex As Exception
                LastError = ex.Message
                Log("ValidateConnectionStatus " & Settings.Server_Address & ": " & ex.Message)
                Return If(IsLoginFailure(ex), Connection_Status_Enum.LoginFailed, Connection_Status_Enum.Offline)
            End Try
        End Function

        Private Function Run(Of T)(query As String, nameValuePairs() As Object, work As Func(Of DbCommand, T)) As T
            Try
                Using conn = OpenConnection(), cmd = conn.CreateCommand()
                    cmd.CommandText = query
                    cmd.CommandTimeout = Settings.QueryTimeout
                    For i = 0 To nameValuePairs.Length - 2 Step 2
                        Dim p = cmd.CreateParameter()
                        p.ParameterName = CStr(nameValuePairs(i))
                        p.Value = If(nameValuePairs(i + 1), DBNull.Value)
                        cmd.Parameters.Add(p)
                    Next
                    Return work(cmd)
                End Using
            Catch ex As Exception
                LastError = ex.Message
                Log(ex.Message & " in: " & query)
                Throw
            End Try
        End Function

        Public Function ExecuteDataTable(query As String, ParamArray nameValuePairs() As Object) As DataTable
            Return Run(query, nameValuePairs, Function(cmd)
                                                  Dim dt As New DataTable
                                                  Using r = cmd.ExecuteReader()
                                                      dt.Load(r)
                                                  End Using
                                                  Return dt
                                              End Function)
        End Function

        Public Function ExecuteNonQuery(query As String, ParamArray nameValuePairs() As Object) As Integer
            Return Run(query, nameValuePairs, Function(cmd) cmd.ExecuteNonQuery())
        End Function

        Public Function ExecuteScalar(query As String, ParamArray nameValuePairs() As Object) As Object
            Return Run(query, nameValuePairs, Function(cmd) cmd.ExecuteScalar())
        End Function

        ''' <summary>The server's product or edition and, last, its version: e.g. "PostgreSQL 15.18".</summary>
        Public Function GetServerVersion() As String
            Select Case Settings.Server_Type
                Case SQLLibConnectionSettings.Server_Type_Enum.PostgreSql
                    Return "PostgreSQL " & CStr(ExecuteScalar("SHOW server_version")).Split(" "c)(0)
                Case SQLLibConnectionSettings.Server_Type_Enum.MySql
                    Return "MySQL " & CStr(ExecuteScalar("SELECT VERSION()"))
                Case Else
                    Return CStr(ExecuteScalar("SELECT CAST(SERVERPROPERTY('Edition') AS varchar(128)) + ' ' + CAST(SERVERPROPERTY('ProductVersion') AS varchar(64))"))
            End Select
        End Function

        ''' <summary>Management Studio's program (found on PATH) and its arguments.</summary>
        Public Function GetSSMSLaunchString() As String()
            Dim args As String = "-S " & Settings.Server_Address & If(Settings.Server_Port > 0, "," & Settings.Server_Port, "")
            If Not String.IsNullOrEmpty(Settings.Database) Then args &= " -d " & Settings.Database
            args &= If(UsesLogin, " -U " & Settings.Username, " -E")
            Return New String() {"ssms", args}
        End Function

        ''' <summary>The profiler's command line (program found on PATH).</summary>
        Public Function GetProfilerLaunchString() As String
            Return "profiler /S" & Settings.Server_Address & If(UsesLogin, " /U" & Settings.Username, " /E")
        End Function

        Private Sub Log(text As String)
            If _logger IsNot Nothing Then _logger.WriteLog(text, "SqlLib", DLLogger.LogSeverity_Enum.Warning)
        End Sub

    End Class
End Namespace
