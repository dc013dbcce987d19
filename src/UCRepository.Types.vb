' Supplies the nested types that UCRepository uses: the signatures of the events the control
' raises toward its host, the enums that classify tree nodes, animation and group-number display,
' and small structures that bundle data about tree nodes and selections. Most public event
' signatures pass the DLRepositoryCollection along, so a handler can act on the repository without
' holding its own reference. Each enum starts at an explicit 0 member, so a field or variable of
' that type that has not been set reads as that member.
Option Explicit On
Option Strict On

Imports GalteZa
Imports GalteZa.Interfaces
Imports MRG.Controls.UI

Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Takes a tree node name and an image key. Being Private, it can only be created and called
    ''' from inside UCRepository.
    ''' </summary>
    Private Delegate Sub _FindAndMarkDelegate(ByVal NodeName As String, ByVal NodeImageKey As String)
    ''' <summary>
    ''' Carries one query outcome: the result enum, the connection settings of the server it ran on,
    ''' the query text and extra text.
    ''' </summary>
    Private Delegate Sub _SqlMultiListener_ServerQueryExecutionResult_Delegate(ByVal QueryExecutionResult As GalteZa.SqlLib.QueryExecutionResultEnum, ByVal ServerDetails As GalteZa.SQLLibConnectionSettings, ByVal QueryText As String, ByVal ExtraInfo As String)

    Public Delegate Sub ClosedEventHandler()
    Public Delegate Sub RepositoryRefreshStartedEventHandler()
    Public Delegate Sub RepositoryRefreshCompletedEventHandler()
    ''' <summary>
    ''' The server, group, config, database, table and code-object request events below ask the host
    ''' to show a window or details for the named item, and pass the collection that holds it.
    ''' </summary>
    Public Delegate Sub RepositoryRequestServerInfoEventHandler(ByVal ServerName As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)
    ''' <summary>
    ''' The enforceInsert flag travels with a proposed server name and address to the add/edit
    ''' server request.
    ''' </summary>
    Public Delegate Sub RepositoryRequestAddEditServerWindowEventHandler(ByVal enforceInsert As Boolean, ByVal NewServerName As String, ByVal NewServerAddress As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)
    Public Delegate Sub RepositoryRequestAddEditGroupWindowEventHandler(ByVal GroupName As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)
    Public Delegate Sub RepositoryRequestGroupInfoEventHandler(ByVal GroupName As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)
    Public Delegate Sub RepositoryRequestConfigEventHandler()
    Public Delegate Sub RepositoryRequestDatabaseInfoEventHandler(ByVal SqlLibControl As GalteZa.SqlLib, ByVal DatabaseName As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)
    Public Delegate Sub RepositoryRequestTableInfoEventHandler(ByVal SqllibControl As GalteZa.SqlLib, ByVal DatabaseName As String, ByVal TableName As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)
    Public Delegate Sub RepositoryRequestStoredProcFuncInfoEventHandler(ByVal SqlLibControl As GalteZa.SqlLib, ByVal DatabaseName As String, ByVal CodeObjectName As String, ByVal RepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection)

    ''' <summary>
    ''' Used for a single selection, which can carry both a server and a group; the plural form
    ''' below carries only a list of servers.
    ''' </summary>
    Public Delegate Sub RepositoryItemSelectedEventHandler(ItemType As GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum, ServerDetails As DLGlobalInterfaces.IRepositoryServer, GroupDetails As DLGlobalInterfaces.IRepositoryGroup)
    Public Delegate Sub RepositoryItemsSelectedEventHandler(ItemType As GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum, ServersDetails As List(Of DLGlobalInterfaces.IRepositoryServer))

    ''' <summary>
    ''' Values run 0 to 7, ordered from the root down through group, server and database to table,
    ''' view and code objects.
    ''' </summary>
    Public Enum RepositoryObjectType
        RepositoryObjectTypeUnknown = 0
        RepositoryObjectTypeRoot = 1
        RepositoryObjectTypeGroup = 2
        RepositoryObjectTypeServer = 3
        RepositoryObjectTypeDatabase = 4
        RepositoryObjectTypeTable = 5
        RepositoryObjectTypeView = 6
        RepositoryObjectTypeCode = 7
    End Enum

    Private Enum AnimationStyleEnum
        None = 0
        InFocus = 1
        OutFocus = 2
    End Enum
    ''' <summary>
    ''' As a Structure it is a value type, so assigning or passing it ByVal copies the fields,
    ''' although DesiredTreeNode and sqlObjects still point at the same objects.
    ''' </summary>
    Public Structure FillDatabaseObjectsStruct
        Public DesiredTreeNode As TreeNode
        Public DesiredTreeNodeName As String
        Public sqlObjects As GalteZa.DLSqlServerObjectList
        Public RunStatus As Integer
    End Structure

    ''' <summary>
    ''' Pairs an object name with its tree type; a default instance has a Nothing name and type
    ''' RepositoryObjectTypeUnknown.
    ''' </summary>
    Public Structure SelectedObjectStruct
        Public SelectedObjectName As String
        Public SelectedObjectType As RepositoryObjectType
    End Structure

    Public Enum GroupNumberDisplayEnum
        None = 0
        DisplayTextNumber = 1
        DisplayIconNumber = 2
    End Enum

End Class
