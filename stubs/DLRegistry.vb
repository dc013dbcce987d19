' Stand-in for GalteZa's DLRegistry, an outside library that no registry serves: the settings of
' one application, kept under HKEY_CURRENT_USER\Software\GalteZa\<AppName> (under Mono, the
' registry it emulates in the user's home, .mono/registry).
Imports Microsoft.Win32

Namespace GalteZa
    Public Class DLRegistry

        Public Property AppName As String
        Public Property LoggerObject As DLLogger

        Private Function OpenKey() As RegistryKey
            Return Registry.CurrentUser.CreateSubKey("Software\GalteZa\" & AppName)
        End Function

        ''' <summary>The stored value, else defaultValue, which is stored first when seedDefault
        ''' is True and it is not Nothing.</summary>
        Public Function GetValue(name As String, defaultValue As Object, seedDefault As Boolean) As Object
            Using key = OpenKey()
                Dim value = key.GetValue(name)
                If value IsNot Nothing Then Return value
            End Using
            If seedDefault AndAlso defaultValue IsNot Nothing Then SetValue(name, defaultValue)
            Return defaultValue
        End Function

        Public Sub SetValue(name As String, value As Object, Optional kind As RegistryValueKind = RegistryValueKind.String)
            Using key = OpenKey()
                If kind = RegistryValueKind.DWord Then
                    key.SetValue(name, CInt(value), kind)
                Else
                    key.SetValue(name, value.ToString(), RegistryValueKind.String)
                End If
            End Using
            If LoggerObject IsNot Nothing Then LoggerObject.WriteLog(AppName & "\" & name & " = " & value.ToString(), "DLRegistry", DLLogger.LogSeverity_Enum.Verbose)
        End Sub

    End Class
End Namespace
