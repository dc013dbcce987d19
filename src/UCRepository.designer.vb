Partial Class UCRepository
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Thread_DTLoader = New System.ComponentModel.BackgroundWorker() With {.WorkerSupportsCancellation = True}
        Me.BackgroundWorker1_OnlineStatus = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker2_VersionStatus = New System.ComponentModel.BackgroundWorker()
        Me.bgGetDatabaseObjects = New System.ComponentModel.BackgroundWorker()
        Me.bgGetDatabaseObjects2 = New System.ComponentModel.BackgroundWorker()
        Me.bgGetDatabaseObjects3 = New System.ComponentModel.BackgroundWorker()
        Me.bgGetDatabaseObjects4 = New System.ComponentModel.BackgroundWorker()
        Me.bgGetDatabaseObjects5 = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip2 = New System.Windows.Forms.ToolTip(Me.components)
        '
        'ImageList1, ImageList1_16x16: blank placeholders under every key the tree uses
        '
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components) With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New System.Drawing.Size(24, 24)}
        Me.ImageList1_16x16 = New System.Windows.Forms.ImageList(Me.components) With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New System.Drawing.Size(16, 16)}
        For Each key As String In New String() {"Server", "Server_Opened", "Server_Online", "Server_Offline", "Server_Executing", "Group", "Group_Green",
                                                "Group_Red", "Group_Yellow", "Group_Auto", "database", "table", "code"}
            Me.ImageList1.Images.Add(key, New System.Drawing.Bitmap(24, 24))
            Me.ImageList1_16x16.Images.Add(key, New System.Drawing.Bitmap(16, 16))
        Next
        '
        'cMenu_Tree
        '
        Me.cMenu_Server = New System.Windows.Forms.ToolStripMenuItem("Connect to server")
        Me.cMenu_Group = New System.Windows.Forms.ToolStripMenuItem("Connect to group")
        Me.cMenu_Connect_RDP = New System.Windows.Forms.ToolStripMenuItem("Remote desktop")
        Me.cMenu_Connect_SSMS = New System.Windows.Forms.ToolStripMenuItem("Management Studio")
        Me.cMenu_Connect_Profiler = New System.Windows.Forms.ToolStripMenuItem("Profiler")
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.cMenu_Connect_ClipTable = New System.Windows.Forms.ToolStripMenuItem("Clip table")
        Me.cMenu_Connect_DatabaseFileExplorer = New System.Windows.Forms.ToolStripMenuItem("Database file explorer")
        Me.cMenu_Connect_LogTableViewer = New System.Windows.Forms.ToolStripMenuItem("Log table viewer")
        Me.cMenu_Connect_SqlTableZip = New System.Windows.Forms.ToolStripMenuItem("Table zip")
        Me.ConnectWithToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Connect with", Nothing, New System.Windows.Forms.ToolStripItem() {
            Me.cMenu_Connect_RDP, Me.cMenu_Connect_SSMS, Me.cMenu_Connect_Profiler, Me.ToolStripMenuItem5, Me.cMenu_Connect_ClipTable,
            Me.cMenu_Connect_DatabaseFileExplorer, Me.cMenu_Connect_LogTableViewer, Me.cMenu_Connect_SqlTableZip})
        Me.ServerInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Server info")
        Me.mnuObjectProperties = New System.Windows.Forms.ToolStripMenuItem("Properties")
        Me.mnuEditObjectDetails = New System.Windows.Forms.ToolStripMenuItem("Edit")
        Me.EmptyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("(empty)")
        Me.mnuAssignServerToGroup = New System.Windows.Forms.ToolStripMenuItem("Assign to group", Nothing, New System.Windows.Forms.ToolStripItem() {Me.EmptyToolStripMenuItem})
        Me.mnuUnassignServerFromGroup = New System.Windows.Forms.ToolStripMenuItem("Unassign from group")
        Me.CopyConnectionStringToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Copy connection string to clipboard")
        Me.MoreActionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("More actions", Nothing, New System.Windows.Forms.ToolStripItem() {Me.CopyConnectionStringToClipboardToolStripMenuItem})
        Me.ExpandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Expand") With {.Visible = False}
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Server")
        Me.GroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Group")
        Me.AddNewServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Add", Nothing, New System.Windows.Forms.ToolStripItem() {Me.ServerToolStripMenuItem, Me.GroupToolStripMenuItem})
        Me.DeleteServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Delete")
        Me.cMenu_Tree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMenu_Tree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cMenu_Server, Me.cMenu_Group, Me.ConnectWithToolStripMenuItem,
            Me.ServerInfoToolStripMenuItem, Me.mnuObjectProperties, Me.mnuEditObjectDetails, Me.mnuAssignServerToGroup, Me.mnuUnassignServerFromGroup,
            Me.MoreActionsToolStripMenuItem, Me.ExpandToolStripMenuItem, Me.ToolStripMenuItem4, Me.AddNewServerToolStripMenuItem, Me.DeleteServerToolStripMenuItem})
        '
        'cMenu_More
        '
        Me.mnuRepositoryConfiguration = New System.Windows.Forms.ToolStripMenuItem("Repository configuration")
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cMenu_More = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cMenu_More.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRepositoryConfiguration, Me.ToolStripMenuItem3})
        '
        'mnu_Repository_Main
        '
        Me.mnuMain_Reload = New System.Windows.Forms.ToolStripMenuItem("Reload")
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMain_Configuration = New System.Windows.Forms.ToolStripMenuItem("Configuration")
        Me.mnuMain_RefreshInstantGroups = New System.Windows.Forms.ToolStripMenuItem("Refresh instant groups")
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuMain_Version_Disabled = New System.Windows.Forms.ToolStripMenuItem("Shared Repository") With {.Enabled = False}
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SwitchToMultipleSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem("Switch to multiple selection")
        Me.mnuDebug = New System.Windows.Forms.ToolStripMenuItem("Debug", Nothing, New System.Windows.Forms.ToolStripItem() {Me.SwitchToMultipleSelectionToolStripMenuItem})
        Me.mnu_Repository_Main = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_Repository_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuMain_Reload, Me.ToolStripMenuItem1, Me.mnuMain_Configuration,
            Me.mnuMain_RefreshInstantGroups, Me.ToolStripMenuItem6, Me.mnuMain_Version_Disabled, Me.ToolStripMenuItem2, Me.mnuDebug})
        '
        'DlWindowTitle1
        '
        Me.DlWindowTitle1 = New DLWindowTitle() With {.Name = "DlWindowTitle1", .Dock = DockStyle.Top, .Height = 27, .Title = "Repository",
            .CloseButtonVisible = True, .OverrideAutoEvent_Close = True, .GradientHighColor = Color.DimGray, .GradientLowColor = Color.Gainsboro}
        '
        'pSearchPanel
        '
        Me.lblSearch = New System.Windows.Forms.Label() With {.Name = "lblSearch", .Text = "Search:", .AutoSize = True, .Location = New Point(4, 7)}
        Me.txtSuperSearch = New System.Windows.Forms.TextBox() With {.Name = "txtSuperSearch", .Location = New Point(56, 4), .Size = New Size(150, 22),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        Me.btnSearchNavigatePrev = New DLAlphaButton() With {.Name = "btnSearchNavigatePrev", .Caption = "<", .Size = New Size(24, 24), .Location = New Point(210, 3), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnSearchNavigateNext = New DLAlphaButton() With {.Name = "btnSearchNavigateNext", .Caption = ">", .Size = New Size(24, 24), .Location = New Point(236, 3), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.lblNumSearchResults = New System.Windows.Forms.Label() With {.Name = "lblNumSearchResults", .Text = "0", .AutoSize = False, .Size = New Size(34, 20), .Location = New Point(262, 7), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.pSearchPanel = New System.Windows.Forms.Panel() With {.Name = "pSearchPanel", .Dock = DockStyle.Top, .Height = 30, .Width = 300}
        Me.pSearchPanel.Controls.AddRange(New Control() {Me.lblSearch, Me.txtSuperSearch, Me.btnSearchNavigatePrev, Me.btnSearchNavigateNext, Me.lblNumSearchResults})
        '
        'gMainPanel: the button row
        '
        Me.btnAddServer = New DLAlphaButton() With {.Name = "btnAddServer", .Caption = "+Srv", .Size = New Size(38, 30), .Location = New Point(2, 3)}
        Me.btnAddGroup = New DLAlphaButton() With {.Name = "btnAddGroup", .Caption = "+Grp", .Size = New Size(38, 30), .Location = New Point(42, 3)}
        Me.btnZoomIn = New DLAlphaButton() With {.Name = "btnZoomIn", .Caption = "A+", .Size = New Size(30, 30), .Location = New Point(82, 3)}
        Me.btnZoomOut = New DLAlphaButton() With {.Name = "btnZoomOut", .Caption = "A-", .Size = New Size(30, 30), .Location = New Point(114, 3)}
        Me.btnSelectOK = New DLAlphaButton() With {.Name = "btnSelectOK", .Caption = "OK", .Size = New Size(30, 30), .Location = New Point(146, 3), .Enabled = False}
        Me.LoadingCircle2 = New MRG.Controls.UI.LoadingCircle() With {.Name = "LoadingCircle2", .Size = New Size(20, 20), .Location = New Point(178, 8), .Visible = False}
        Me.btnEditServer = New DLAlphaButton() With {.Name = "btnEditServer", .Caption = "Edit", .Size = New Size(30, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnDelete = New DLAlphaButton() With {.Name = "btnDelete", .Caption = "Del", .Size = New Size(30, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnRefresh = New DLAlphaButton() With {.Name = "btnRefresh", .Caption = "Ref", .Size = New Size(30, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.btnMore = New DLAlphaButton() With {.Name = "btnMore", .Caption = "...", .Size = New Size(30, 30), .Anchor = AnchorStyles.Top Or AnchorStyles.Right, .ContextMenuStrip = Me.cMenu_More}
        Me.DlAlphaButton1 = New DLAlphaButton() With {.Name = "DlAlphaButton1", .Visible = False}
        Me.gMainPanel = New Ascend.Windows.Forms.GradientPanel() With {.Name = "gMainPanel", .Dock = DockStyle.Top, .Height = 36}
        Me.gMainPanel.Controls.AddRange(New Control() {Me.btnAddServer, Me.btnAddGroup, Me.btnZoomIn, Me.btnZoomOut, Me.btnSelectOK, Me.LoadingCircle2,
            Me.btnEditServer, Me.btnDelete, Me.btnRefresh, Me.btnMore, Me.DlAlphaButton1})
        '
        'pLowerStats
        '
        Me.Label2 = New System.Windows.Forms.Label() With {.Name = "Label2", .Text = "Servers:", .AutoSize = True, .Location = New Point(4, 5)}
        Me.lblStatsNumOfServers = New System.Windows.Forms.Label() With {.Name = "lblStatsNumOfServers", .Text = "0", .AutoSize = True, .Location = New Point(60, 5)}
        Me.Label5 = New System.Windows.Forms.Label() With {.Name = "Label5", .Text = "", .AutoSize = True, .Location = New Point(100, 5)}
        Me.txtMouseXY = New System.Windows.Forms.TextBox() With {.Name = "txtMouseXY", .Size = New Size(60, 20), .Location = New Point(130, 2), .Visible = False}
        Me.DlWindowResizer1 = New DLWindowResizer() With {.Name = "DlWindowResizer1", .Location = New Point(282, 6), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        Me.pLowerStats = New System.Windows.Forms.Panel() With {.Name = "pLowerStats", .Dock = DockStyle.Bottom, .Height = 24, .Width = 300}
        Me.pLowerStats.Controls.AddRange(New Control() {Me.Label2, Me.lblStatsNumOfServers, Me.Label5, Me.txtMouseXY, Me.DlWindowResizer1})
        '
        'pProgressbarPanel
        '
        Me.Label3 = New System.Windows.Forms.Label() With {.Name = "Label3", .Text = "Deploying repository...", .AutoSize = True, .Location = New Point(4, 4)}
        Me.pbProgress = New System.Windows.Forms.ProgressBar() With {.Name = "pbProgress", .Location = New Point(4, 22), .Size = New Size(250, 16), .Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top}
        Me.LoadingCircle1 = New MRG.Controls.UI.LoadingCircle() With {.Name = "LoadingCircle1", .Size = New Size(30, 30), .Location = New Point(262, 8), .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
        Me.pProgressbarPanel = New System.Windows.Forms.Panel() With {.Name = "pProgressbarPanel", .Dock = DockStyle.Bottom, .Height = 44, .Width = 300, .Visible = False}
        Me.pProgressbarPanel.Controls.AddRange(New Control() {Me.Label3, Me.pbProgress, Me.LoadingCircle1})
        '
        'TreeView1, the loading circle over it and the suggestion list
        '
        Me.TreeView1 = New GalteZaUC.UserControls.DLTreeViewExtender() With {.Name = "TreeView1", .Dock = DockStyle.Fill, .ImageList = Me.ImageList1,
            .ContextMenuStrip = Me.cMenu_Tree, .ShowNodeToolTips = True, .HideSelection = False}
        Me.gLoading = New MRG.Controls.UI.LoadingCircle() With {.Name = "gLoading", .Size = New Size(50, 50), .Location = New Point(125, 150), .Visible = False}
        Me.DlIntellisenseBox1 = New DLIntellisenseBox() With {.Name = "DlIntellisenseBox1"}
        '
        'UCRepository
        '
        Me.Name = "UCRepository"
        Me.Size = New System.Drawing.Size(300, 450)
        Me.ContextMenuStrip = Me.mnu_Repository_Main
        Me.Controls.AddRange(New Control() {Me.DlIntellisenseBox1, Me.gLoading, Me.TreeView1, Me.pProgressbarPanel, Me.pLowerStats, Me.gMainPanel, Me.pSearchPanel, Me.DlWindowTitle1})
    End Sub

    Friend WithEvents Thread_DTLoader As System.ComponentModel.BackgroundWorker
    Friend WithEvents mnu_Repository_Main As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuMain_Reload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DlWindowTitle1 As DLWindowTitle
    Friend WithEvents BackgroundWorker1_OnlineStatus As System.ComponentModel.BackgroundWorker
    Friend WithEvents cMenu_Tree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cMenu_Server As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cMenu_Group As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents DlWindowResizer1 As DLWindowResizer
    Friend WithEvents pSearchPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSuperSearch As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents gLoading As MRG.Controls.UI.LoadingCircle
    Friend WithEvents btnDelete As DLAlphaButton
    Friend WithEvents btnEditServer As DLAlphaButton
    Friend WithEvents btnRefresh As DLAlphaButton
    Friend WithEvents btnMore As DLAlphaButton
    Private WithEvents gMainPanel As Ascend.Windows.Forms.GradientPanel
    Friend WithEvents cMenu_More As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRepositoryConfiguration As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditObjectDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddNewServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ServerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNumSearchResults As System.Windows.Forms.Label
    Friend WithEvents btnSearchNavigateNext As DLAlphaButton
    Friend WithEvents btnSearchNavigatePrev As DLAlphaButton
    Friend WithEvents TreeView1 As GalteZaUC.UserControls.DLTreeViewExtender
    Friend WithEvents txtMouseXY As System.Windows.Forms.TextBox
    Friend WithEvents DlIntellisenseBox1 As DLIntellisenseBox
    Friend WithEvents pLowerStats As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStatsNumOfServers As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DlAlphaButton1 As DLAlphaButton
    Friend WithEvents btnAddGroup As DLAlphaButton
    Friend WithEvents mnuAssignServerToGroup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmptyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuUnassignServerFromGroup As System.Windows.Forms.ToolStripMenuItem
End Class
