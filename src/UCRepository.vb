Imports DLCoreEngine

Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Cursors
Imports System.Data.SqlClient
Imports GalteZa
Imports System.ComponentModel
Imports GalteZa.DLEventsArr

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base class disposes the control's handle and children
        ' even if disposing the component container throws.
        Try
            ' When disposing is False the call comes from the finalizer, so other managed objects
            ' must not be touched. components stays Nothing when the designer adds no
            ' container-held component.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMain_Configuration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pProgressbarPanel As System.Windows.Forms.Panel
    Friend WithEvents pbProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents LoadingCircle1 As MRG.Controls.UI.LoadingCircle
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnZoomIn As DLAlphaButton
    Friend WithEvents btnZoomOut As DLAlphaButton
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMain_Version_Disabled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadingCircle2 As MRG.Controls.UI.LoadingCircle
    Friend WithEvents btnAddServer As DLAlphaButton
    ''' <summary>
    ''' Like the online-status worker, this one cannot be restarted while IsBusy is True.
    ''' </summary>
    Friend WithEvents BackgroundWorker2_VersionStatus As System.ComponentModel.BackgroundWorker
    Friend WithEvents ServerInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConnectWithToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Connect_RDP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Connect_SSMS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Connect_Profiler As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SwitchToMultipleSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cMenu_Connect_ClipTable As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Connect_DatabaseFileExplorer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Connect_LogTableViewer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoreActionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyConnectionStringToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuMain_RefreshInstantGroups As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Each database-object worker can run only one job at a time. Starting a busy worker throws,
    ''' so parallel loads need separate instances.
    ''' </summary>
    Friend WithEvents bgGetDatabaseObjects As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgGetDatabaseObjects2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents cMenu_Connect_SqlTableZip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnSelectOK As DLAlphaButton
    Friend WithEvents mnuObjectProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bgGetDatabaseObjects3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgGetDatabaseObjects4 As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgGetDatabaseObjects5 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Node image indexes refer to the ImageList assigned to the tree. Swapping lists of different
    ''' sizes can point indexes at missing images.
    ''' </summary>
    Friend WithEvents ImageList1_16x16 As System.Windows.Forms.ImageList

#Region "Declarations"



#Region "Events / EventHandlers"

    ' ------------------------------------------------ DLREpository ----

    ''' <summary>
    ''' Closed event. Occure by Close, Quit or MainCloseButton click
    '''     Handle by: Nothing or complete base form
    ''' </summary>
    ''' <remarks></remarks>
    Public Event Closed As ClosedEventHandler

    ''' <summary>
    ''' Follows the standard sender/EventArgs signature. RaiseEvent on an event with no handlers
    ''' attached does nothing.
    ''' </summary>
    Public Event AssignToGroupMenuEH As System.EventHandler

    ''' <summary>
    ''' Handlers run synchronously on the thread that raises the event. If it is raised from a
    ''' DoWork handler, subscribers must marshal to the UI thread themselves.
    ''' </summary>
    Public Event RepositoryItemSelected As RepositoryItemSelectedEventHandler

    ''' <summary>
    ''' Holds a single object or a multiselect collection can happen. Base Version. Can be used to add/remove itens form a collection */
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepositoryItemsSelected As RepositoryItemsSelectedEventHandler

    ''' ------------------------------------------------------------
    ''' ------------------- Repository actions ---------------------
    ''' ------------------------------------------------------------
    Public Event RepositoryRequestAddEditServerWindow As RepositoryRequestAddEditServerWindowEventHandler

    Public Event RepositoryRequestAddEditGroupWindow As RepositoryRequestAddEditGroupWindowEventHandler


    ''' ------------------------------------------------------------
    ''' ------------------- Repository informations ----------------
    ''' User would like to see informations (MainForm or any other target. Thats why no direct access to the Info object
    ''' ------------------------------------------------------------
    Public Event RepositoryRequestGroupInfo As RepositoryRequestGroupInfoEventHandler

    Public Event RepositoryRequestServerInfo As RepositoryRequestServerInfoEventHandler

#Region "More stuff to show the arguments"

    ''' <summary>
    ''' Enable program to fetch the info for the database selected object
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepositoryRequestDatabaseInfo As RepositoryRequestDatabaseInfoEventHandler

    ''' <summary>
    ''' Provide argument for the selected Table using this class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepositoryRequestTableInfo As RepositoryRequestTableInfoEventHandler

    ''' <summary>
    ''' Provide access to the info class for the selected stored proc or function
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepositoryRequestStoredProcFuncInfo As RepositoryRequestStoredProcFuncInfoEventHandler

#End Region


    ''' ------------------------------------------------------------
    ''' ------------------- Repository configuration ---------------
    ''' ------------------------------------------------------------
    ''' Configuration window
    Public Event RepositoryRequestConfig As RepositoryRequestConfigEventHandler

    ''' <summary>
    '''  Start the repository loader
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepositoryRefreshStarted As RepositoryRefreshStartedEventHandler

    ''' <summary>
    ''' Refresh is completetd
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RepositoryRefreshCompleted As RepositoryRefreshCompletedEventHandler


#End Region

#Region "Public variables"


    Private _AllowExpandDatabases As Boolean


#End Region

#Region "Private variables"


    ''' <summary>
    ''' Declared WithEvents, so Handles clauses attach to whatever instance is assigned. Assigning
    ''' Nothing or a new instance detaches the old one.
    ''' </summary>
    Private WithEvents _SqlMultiListener As GalteZa.SQLLibMultiplier

    Private Reg As GalteZa.DLRegistry

#End Region

    ''' <summary>
    ''' Declared WithEvents, so replacing the instance moves the Handles subscriptions to the new
    ''' one.
    ''' </summary>
    Private WithEvents PW As GalteZa.Common.DLProjectWrapper

    ''' <summary>
    ''' Adding some threading support / CircleBarStatus
    ''' </summary>
    ''' <remarks></remarks>
    Private Background1Complete As Boolean
    ''' <summary>
    ''' Shared by a background completion and the UI thread. Plain Boolean fields give no ordering
    ''' guarantee beyond what the worker's completion event provides.
    ''' </summary>
    Private Background2Complete As Boolean

    ''' <summary>
    ''' Defaults to False until it is set, so code that tests it before any load treats the table as
    ''' not ready.
    ''' </summary>
    Private DTIsReady As Boolean

    ''' <summary>
    ''' Holds the collection with all the items
    ''' Base Version
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents _RepositoryItems As GalteZaRepository.Repository.DLRepositoryCollection

#End Region

    ''' <summary>
    ''' Allow the ShowInitStatus and SearchBar 
    ''' </summary>
    ''' <remarks></remarks>
    Private _showLowerStats As Boolean



#Region "Front Office"


#Region "Back office"
#Region "Declare Events"

    ''' <summary>
    ''' A DataTable only allows concurrent reads. If a worker thread fills it, the UI should read it
    ''' only after that worker has completed.
    ''' </summary>
    Private DT As DataTable
    Private DT_Groups As DataTable
    Private DT_ServersByVersion As DataTable
    Private DT_ServersByStatus As DataTable


#End Region
#End Region

#End Region

#Region "Search Declarations"

    ''' <summary>
    ''' Starts at 0, the first position, until it is assigned.
    ''' </summary>
    Private _NodeNavigator As Integer

    Private _ThemeColor1 As System.Drawing.Color
    Private _ThemeColor2 As System.Drawing.Color


    ''' <summary>
    ''' Kept as its own instance, apart from the version multiplier, so status and version results
    ''' each reach their own handlers.
    ''' </summary>
    Private WithEvents mAllServerStatus As GalteZa.SQLLibMultiplier
    Private WithEvents mAllServerVersions As GalteZa.SQLLibMultiplier

    Private FX As GalteZa.Effects.DLEffects

    Private AnimationStyle As AnimationStyleEnum

    ''' <summary>
    ''' Info for the more information event
    ''' </summary>
    ''' <remarks></remarks>
    Private SearchNodeGotFocus As Boolean


    '' Holds reference to the simple object to track
    Private DLRepositoryCollection As GalteZaRepository.Repository.DLRepositoryCollection

    ''' <summary>
    ''' Struct which includes all Databases. User can add new databases and only objects who are already requestetd will be handled
    ''' </summary>
    ''' <remarks></remarks>
    Private FillDatabaseObjects As New List(Of FillDatabaseObjectsStruct)


#End Region

End Class
