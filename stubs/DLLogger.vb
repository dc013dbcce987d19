' Stand-in for GalteZa's DLLogger and DLProjectWrapper, an outside library that no registry
' serves: writes log lines to logFilename, or to the console when no file is set.
Namespace GalteZa
    Public Class DLLogger

        Public Enum LogSeverity_Enum
            Debug_Only = 0
            Verbose = 1
            Debug = 2
            Information = 3
            Status = 4
            Warning = 5
            LogWarning_MildError = 6
            Error_Normal = 7
            Error_Level2 = 8
            [Error] = 9
        End Enum

        Public Property Default_Severity As LogSeverity_Enum = LogSeverity_Enum.Debug
        Public Property logfileMaxSizeK As Long = 10240
        Public Property logFilename As String
        Public Property LogToTableDBSettings As SQLLibConnectionSettings
        Public Property LogType As Integer
        Public Property PipeName As String
        Public Property RaiseListViewWriteEvent As Boolean

        Public Sub WriteLog(text As String, source As String, severity As LogSeverity_Enum)
            Dim line = String.Format("{0:yyyy-MM-dd HH:mm:ss} {1} [{2}] {3}", Now, severity, source, text)
            SyncLock Me
                If String.IsNullOrEmpty(logFilename) Then
                    Console.WriteLine(line)
                Else
                    ' A file past logfileMaxSizeK starts again.
                    Dim info As New IO.FileInfo(logFilename)
                    If info.Exists AndAlso info.Length > logfileMaxSizeK * 1024 Then info.Delete()
                    IO.File.AppendAllText(logFilename, line & Environment.NewLine)
                End If
            End SyncLock
        End Sub

    End Class
End Namespace

Namespace GalteZa.Common
    Public Class DLProjectWrapper

        Public Property myLogger As DLLogger

        Public Sub WriteDebug(text As String, Optional source As String = "", Optional severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.Debug_Only)
            If myLogger IsNot Nothing Then myLogger.WriteLog(text, source, severity)
        End Sub

        Public Sub ReportError(ex As Exception, Optional source As String = "", Optional severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.Error_Normal,
                               Optional includeMsgBox As Boolean = False, Optional extraInfo As String = Nothing, Optional rethrow As Boolean = False)
            WriteDebug(ex.ToString() & If(extraInfo Is Nothing, "", " (" & extraInfo & ")"), source, severity)
            If includeMsgBox Then MsgBox(ex.Message, MsgBoxStyle.Critical)
            If rethrow Then Throw ex
        End Sub

    End Class
End Namespace
