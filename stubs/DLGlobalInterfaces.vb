' Stand-in for GalteZa's global interfaces, an outside library that no registry serves: the
' members of a repository server and group that the project reads.
Namespace GalteZa.Interfaces.DLGlobalInterfaces
    Public Interface IRepositoryServer
        Property serverGuid As Guid
        Property serverLogicalname As String
        Property serverAddress As String
        Property ServerPort As Integer
        Property serverType As SQLLibConnectionSettings.Server_Type_Enum
        Property AuthenticationType As SQLLibConnectionSettings.Authentication_Type_Enum
        Property username As String
        Property password As String
        Property Encrypt As Boolean
        Property defaultDatabase As String
        Property serverComments As String
    End Interface

    Public Interface IRepositoryGroup
        Property groupGuid As Guid
        Property groupName As String
        Property parentGroupName As String
    End Interface
End Namespace
