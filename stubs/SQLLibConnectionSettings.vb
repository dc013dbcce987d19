' Stand-in for GalteZa's SQLLibConnectionSettings, an outside library that no registry serves:
' the connection details of one SQL server, as the project's code sets and reads them.
' Its default Server_Type is PostgreSql, the server this machine runs: the code never sets a type
' for the repository's own connection, so that connection goes to PostgreSQL.
Namespace GalteZa
    Public Class SQLLibConnectionSettings

        Public Enum Server_Type_Enum
            SQLSERVER = 0
            Sql_mi = 1
            MySql = 2
            PostgreSql = 3
        End Enum

        Public Enum Authentication_Type_Enum
            Integrated = 0
            Windows_Credentials = 1
            Authentication_SQL = 2
        End Enum

        Public Enum Server_Protocol_Enum
            SQLOLEDB = 0
        End Enum

        Public Property Server_Address As String
        ''' <summary>0 means the provider's default port.</summary>
        Public Property Server_Port As Integer
        Public Property Server_Type As Server_Type_Enum = Server_Type_Enum.PostgreSql
        Public Property Server_Protocol As Server_Protocol_Enum
        Public Property Authentication_Type As Authentication_Type_Enum
        Public Property Username As String
        Public Property Password As String
        Public Property Database As String
        Public Property Encrypt As Boolean
        Public Property ConnectionTimeout As Integer = 15
        Public Property QueryTimeout As Integer = 60
        Public Property AsyncConnection As Boolean
        Public Property IsDirty As Boolean
        Public Property Use_Mars As Boolean
        Public Property useDAC As Boolean

        Public Function Clone() As SQLLibConnectionSettings
            Return CType(MemberwiseClone(), SQLLibConnectionSettings)
        End Function

    End Class
End Namespace
