' Stand-in for GalteZa's SQLLibMultiplier, an outside library that no registry serves: runs one
' request against many servers, up to MaximumThreads at once, raising ServerQueryExecutionResult
' as each server answers. Each call returns a row per server: column 0 the server's address,
' column 1 its port, column 2 the result text, and VersionString.
Imports System.Threading.Tasks

Namespace GalteZa
    Public Class SQLLibMultiplier

        Public Event ServerQueryExecutionResult(QueryExecutionResult As SqlLib.QueryExecutionResultEnum, ServerDetails As SQLLibConnectionSettings, QueryText As String, ExtraInfo As String)

        Private ReadOnly _logger As DLLogger

        Public Property SQLLibCollection As New List(Of SqlLib)
        Public Property MaximumThreads As Integer = 10
        ''' <summary>Set to stop starting further servers.</summary>
        Public Property RequestCancel As Boolean

        Public Sub New(logger As DLLogger)
            _logger = logger
        End Sub

        Private Function RunAll(queryText As String, work As Func(Of SqlLib, Tuple(Of Boolean, String, String)),
                                successResult As SqlLib.QueryExecutionResultEnum, failResult As SqlLib.QueryExecutionResultEnum) As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("ServerAddress", GetType(String))
            dt.Columns.Add("ServerPort", GetType(Integer))
            dt.Columns.Add("Result", GetType(String))
            dt.Columns.Add("VersionString", GetType(String))
            Dim options As New ParallelOptions With {.MaxDegreeOfParallelism = Math.Max(1, MaximumThreads)}
            Parallel.ForEach(SQLLibCollection.ToList(), options,
                Sub(sql, state)
                    If RequestCancel Then
                        state.Stop()
                        Return
                    End If
                    RaiseEvent ServerQueryExecutionResult(SqlLib.QueryExecutionResultEnum.QueryExecuting, sql.Settings, queryText, "")
                    Dim answer = work(sql)
                    SyncLock dt
                        dt.Rows.Add(sql.Settings.Server_Address, sql.Settings.Server_Port, answer.Item2, answer.Item3)
                    End SyncLock
                    RaiseEvent ServerQueryExecutionResult(If(answer.Item1, successResult, failResult), sql.Settings, queryText, answer.Item2)
                End Sub)
            Return dt
        End Function

        ''' <summary>Column 2: "Online", "Login Failed: …" or the failure's text.</summary>
        Public Function ValidateConnectionStatus() As DataTable
            Return RunAll("ValidateConnectionStatus",
                Function(sql)
                    Dim status = sql.ValidateConnectionStatus()
                    If status = SqlLib.Connection_Status_Enum.Connected Then Return Tuple.Create(True, "Online", "")
                    If status = SqlLib.Connection_Status_Enum.LoginFailed Then Return Tuple.Create(False, "Login Failed: " & sql.LastError, "")
                    Return Tuple.Create(False, sql.LastError, "")
                End Function, SqlLib.QueryExecutionResultEnum.PingSuccess, SqlLib.QueryExecutionResultEnum.PingFail)
        End Function

        ''' <summary>Column 2: the product and version ("" when the server does not answer);
        ''' with includeEdition False only the version number.</summary>
        Public Function getSQLServerVersion(includeEdition As Boolean) As DataTable
            Return RunAll("getSQLServerVersion",
                Function(sql)
                    Try
                        Dim text = sql.GetServerVersion()
                        Dim version = text.Substring(text.LastIndexOf(" "c) + 1)
                        Return Tuple.Create(True, If(includeEdition, text, version), version)
                    Catch ex As Exception
                        Return Tuple.Create(False, "", "")
                    End Try
                End Function, SqlLib.QueryExecutionResultEnum.QuerySuccess, SqlLib.QueryExecutionResultEnum.QueryFail)
        End Function

    End Class
End Namespace
