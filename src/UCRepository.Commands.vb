' Command handlers for a repository tree control. Buttons, menu items and keyboard shortcuts all
' lead into a few helpers that act on the current selectedServer or selectedGroup, and these
' helpers often raise events so the host can open add, edit or configuration windows. In the
' search box, typing pops up a suggestion box, while Enter or picking a suggestion runs
' TreeView1.FindAll; _NodeNavigator then steps through HighlightedNodes and is reset to 0 after
' each search. Changes in _RepositoryItems reload the tree through FillTree, and deploy or
' progress events are moved onto the UI thread before the progress panel is touched. Further
' helpers build SQLLibMultiplier objects from selected or all servers to gather versions and
' statuses into DataTables.
Imports Ascend.Windows
Imports Ascend.Windows.Forms
Imports GalteZa
Imports GalteZa.Interfaces.DLGlobalInterfaces
Imports GalteZa.Interfaces.SystemCommunication
Imports UCRepository.GalteZaRepository

Partial Public Class UCRepository
    Inherits UserControl


#Region "Extra Obsolete Properties"

#Region "FindAndHighlight"

    ''' <summary>
    ''' Finds and marks an item in the treeview according to the specified if needed.
    ''' </summary>
    ''' <param name="bSearchContains">If <c>true</c>, will search using Contains method, otherwise find using Find method, finding a full node name match only.</param>
    ''' <param name="NodeName">The node name to be found.</param>
    ''' <param name="HLColor">The highlight color to be used when marking the item.</param>
    ''' <param name="selectFirstItem">By default selects the first item if it's found, otherwise supply <c>FALSE</c>to this parameter to avoid that behavior.</param>
    <Obsolete>
    Private Sub FindAndHighlight(bSearchContains As Boolean, NodeName As String, HLColor As Drawing.Color, Optional selectFirstItem As Boolean = True)

        Try

            ' Passed to FX.CalcColorDiff for each of the three colour channels when deriving the
            ' text colour of a match from HLColor and black.
            Const ColorFadeSteps As Integer = 50

            Dim targetNode As TreeNode
            Dim rDiff, gDiff, bDiff As Byte
            Dim selected As Boolean = False

            ' FX is created on first use with PW, and later calls reuse the same instance.
            If FX Is Nothing Then FX = New GalteZa.Effects.DLEffects(PW)

            ' In contains mode only this one level is scanned, and no descendants. With groups
            ' shown it is the children of TreeView1.TopNode; otherwise it is the root nodes.
            Dim tnc As TreeNodeCollection
            If TreeShowGroups = True Then
                tnc = TreeView1.TopNode.Nodes
            Else
                tnc = TreeView1.Nodes
            End If

            ' Exact mode uses Nodes.Find with searchAllChildren True, so it matches the node Name
            ' key across the whole tree. It only sets BackColor and scrolls to the node: it never
            ' clears earlier highlights, changes ForeColor, tags the node or selects anything.
            If bSearchContains = False Then

                For Each targetNode In TreeView1.Nodes.Find(NodeName, True)

                    targetNode.BackColor = HLColor
                    targetNode.EnsureVisible()

                Next

            Else

                For Each targetNode In tnc


                    ' Lower-casing both sides makes the substring test case-insensitive; for
                    ' example "SQL" matches "prodsql01". An empty NodeName matches every node,
                    ' because Contains("") is True.
                    If LCase(targetNode.Text).Contains(LCase(NodeName)) Then

                        targetNode.BackColor = HLColor


                        rDiff = FX.CalcColorDiff(HLColor.R, Color.Black.R, ColorFadeSteps)
                        gDiff = FX.CalcColorDiff(HLColor.G, Color.Black.G, ColorFadeSteps)
                        bDiff = FX.CalcColorDiff(HLColor.B, Color.Black.B, ColorFadeSteps)

                        targetNode.ForeColor = Drawing.Color.FromArgb(255, rDiff, gDiff, bDiff)
                        With targetNode
                            ' The marker is appended as text, so a node that matches on several
                            ' calls gets it more than once. The Replace below removes every copy.
                            .Tag += "/hl/"

                            ' The selected flag ensures only the first match at this level becomes
                            ' the selected node.
                            If selectFirstItem = True And selected = False Then
                                TreeView1.SelectedNode = targetNode
                                selected = True
                            End If

                            targetNode.EnsureVisible()
                        End With
                    Else

                        ' Nodes that do not match go back to the tree's own colours and lose the
                        ' marker, so each contains search clears highlights left by the previous
                        ' one at this level.
                        targetNode.BackColor = TreeView1.BackColor
                        targetNode.ForeColor = TreeView1.ForeColor
                        targetNode.Tag = Replace(targetNode.Tag, "/hl/", "")


                    End If

                Next



            End If

        Catch ex As Exception

            ' Errors are reported and not rethrown, so callers continue as if the search had
            ' finished.
            ReportError(ex)


        End Try


    End Sub

#End Region

#Region "Networking"

    ''' <summary>
    ''' Adds a logical "Information" TreeNode into the TreeView1 with any other data relevant, like the online status of this repository.
    ''' </summary>
    Private Sub MarkConnectedServers()

        ' The node's key is "Connected Servers", and Tree_AddServerToOpened and
        ' Tree_RemoveServerFromOpened look it up by that key. Both need this node to exist, so it
        ' must be added with TreeShowConnectedGroup on before they are called.
        If TreeShowConnectedGroup = True Then
            Dim tn As TreeNode = TreeView1.Nodes.Add("Connected Servers", "Connected Servers")
            tn.ImageKey = "Group_Green"
            tn.SelectedImageKey = "Group_Green"
            tn.ForeColor = Drawing.Color.DarkGreen
            ' With dynamic fonts this node keeps a fixed 12-point font in the tree's family,
            ' whatever size setTreeFontSize later applies to the tree.
            If UseDynamicFonts = True Then tn.NodeFont = New Drawing.Font(TreeView1.Font.FontFamily, 12, FontStyle.Regular)
        End If


    End Sub

    ''' <summary>
    ''' Tries to remove  the specified server from the virtual "Connected Servers" folder in the TreeView1.
    ''' </summary>
    ''' <param name="ServerName">The server name.</param>
    Private Sub Tree_RemoveServerFromOpened(ServerName As String)

        ' The server node is found by key, which Tree_AddServerToOpened sets to the server name.
        ' There is no error handling here, so a missing node raises to the caller.
        TreeView1.Nodes("Connected Servers").Nodes(ServerName).Remove()


    End Sub

    ''' <summary>
    ''' Tries to add the specified server to the virtual "Connected Servers" folder in the TreeView1.
    ''' </summary>
    ''' <param name="ServerName">The server name.</param>
    Private Sub Tree_AddServerToOpened(ServerName As String)

        ' Empty names are ignored. Otherwise the name is used as both key and text, which lets
        ' Tree_RemoveServerFromOpened find it again by name.
        If ServerName = "" Then Exit Sub

        TreeView1.Nodes("Connected Servers").Nodes.Add(ServerName, ServerName)


    End Sub

#End Region

#Region "ContextMenu"

    Private Sub cMenu_Tree_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cMenu_Tree.Opening

        Try

            ' Item visibility is recomputed every time the menu opens, so it always reflects the
            ' selection at that moment.
            EnableDisableMenuByContext()

        Catch ex As Exception
            ReportError(ex, "cMenu_Tree_Opening")

        End Try

    End Sub

    Private Sub cMenu_Server_Click(sender As System.Object, e As System.EventArgs) Handles cMenu_Server.Click, cMenu_Group.Click

        ' The server and group items share this path with False as the third argument, while Enter
        ' in TreeView1_KeyUp passes True.
        ConnectToSelectedItems(sender, e, False)

    End Sub

#End Region

#Region "Search box keys"

    Private Sub txtSuperSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSuperSearch.KeyDown
        ' Shift with period or comma is swallowed here so that no > or < is typed into the box,
        ' and focus moves to the tree. The same key also reaches Global_Control_KeyDown, which
        ' steps through the search results.
        If (e.KeyCode = Keys.OemPeriod Or e.KeyCode = Keys.Oemcomma) And e.Shift = True Then
            e.SuppressKeyPress = True
            TreeView1.Focus()
        End If
    End Sub

#End Region

#End Region

#Region "ButtonTree"


    Private Sub mnuMain_Reload_Click(sender As Object, e As EventArgs) Handles mnuMain_Reload.Click

        ' Same reload as btnRefresh. _RepositoryItems_RepositoryChanged uses True as the first
        ' argument when groups change.
        FillTree(False, False)

    End Sub


    Private Sub TreeView1_MouseDown(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseDown

    End Sub

#End Region

#Region "Button Helper Functions"

    Private Sub _AddNewServerWindow(enforceInsert As Boolean)

        Try

            ' Both names are Nothing, so the host receives a request for a new server, together
            ' with the repository collection it should write to.
            RaiseEvent RepositoryRequestAddEditServerWindow(enforceInsert, Nothing, Nothing, _RepositoryItems)

        Catch ex As Exception

            ReportError(ex)

        End Try

    End Sub

    Private Sub _doEditExistingServer(serverName As String)

        Try

            ' The server name is passed as both name arguments of the request.
            RaiseEvent RepositoryRequestAddEditServerWindow(False, serverName, serverName, _RepositoryItems)

        Catch ex As Exception

            ReportError(ex)

        End Try

    End Sub

    Private Sub _DoAddNewGroup(Optional ParentGroup As String = Nothing)

        ' The group argument is Nothing, so the host opens the window for a new group.
        RaiseEvent RepositoryRequestAddEditGroupWindow(Nothing, _RepositoryItems)

    End Sub

    Private Sub _DoEditExistingGroup()

        RaiseEvent RepositoryRequestAddEditGroupWindow(Me.selectedGroup, _RepositoryItems)

    End Sub

    Private Sub _DoEditSelectedObject()

        ' A selected server takes precedence over a selected group. If neither is set, nothing
        ' happens.
        If selectedServer <> "" Then

            _doEditExistingServer(selectedServer)
            Exit Sub

        End If

        If selectedGroup <> "" Then

            _DoEditExistingGroup()
            Exit Sub

        End If

    End Sub


    Private Sub btnAddServer_ButtonClick(sender As Object, e As EventArgs) Handles btnAddServer.ButtonClick

        _AddNewServerWindow(True)

    End Sub


    Private Sub DoEvents()

        Try

            ' Wraps message pumping so that exceptions raised by handlers run during DoEvents are
            ' reported. The progress handler below uses it.
            Application.DoEvents()

        Catch ex As Exception

            ReportError(ex)

        End Try

    End Sub

#End Region

#Region "Form_Events"


    Private Sub UCRepository_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            ' Me.KeyDown is also handled by Global_Control_KeyDown. That method deletes only when
            ' TreeView1 has focus, whereas this line asks to confirm a server delete from anywhere
            ' in the control.
            If e.KeyCode = Keys.Delete Then _confirmDeleteServer()

            ' KeyValue is a key code, so it is compared with the characters' codes. Shift with
            ' period or comma, which type > and <, steps in Global_Control_KeyDown.
            If e.KeyValue = AscW(">") Then

                _SearchResultsTagNext(True)

            End If

            If e.KeyValue = AscW("<") Then

                _SearchResultsTagNext(False)

            End If

        Catch ex As Exception

            ReportError(ex)

        End Try


    End Sub

    Private Sub UCRepository_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            ' _InitReg must run before Reg is read further down. If it fails, the error is
            ' reported and loading continues.
            _InitReg()

        Catch ex As Exception

            ReportError(ex)

        End Try


        mnuMain_Version_Disabled.Text = "Shared Repository v" & My.Settings.LatestRepositoryVersion


        ' The stored size is read with the tree's current font size as the default. SaveToRegistry
        ' False avoids writing back a value that was just read, and the call also picks the image
        ' list to match the size.
        setTreeFontSize(Reg.GetValue("TreeFontSize", TreeView1.Font.Size, False), False)

        ' The control opens with keyboard input going to the search box.
        txtSuperSearch.Focus()
        txtSuperSearch.Select()


    End Sub

#End Region


#Region "ConfigureButtons"

    Private Sub btnRefresh_ButtonClick(sender As System.Object, e As System.EventArgs) Handles btnRefresh.ButtonClick
        FillTree(False, False)
    End Sub

    Private Sub _showConfig()

        RaiseEvent RepositoryRequestConfig()

    End Sub

    Private Sub btnMore_ButtonClick(sender As Object, e As EventArgs) Handles btnMore.ButtonClick

        _showConfig()

    End Sub


#End Region

#Region "ButtonAddServer"


    Private Sub ServerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServerToolStripMenuItem.Click

        _AddNewServerWindow(True)

    End Sub

#End Region

#Region "ButtonDelete"

    Private Sub DeleteServerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteServerToolStripMenuItem.Click,
                                                                                              btnDelete.ButtonClick

        _DoDeleteSelectedObject()

    End Sub

    Private Sub _DoDeleteSelectedObject()

        Try

            ' As in _DoEditSelectedObject, a selected server is deleted before a selected group is
            ' considered.
            If selectedServer IsNot Nothing And selectedServer <> "" Then

                _confirmDeleteServer()

            ElseIf selectedGroup IsNot Nothing And selectedGroup <> "" Then

                _confirmDeleteGroup()

            End If


        Catch ex As Exception

            ReportError(ex)

        End Try


    End Sub

#End Region

#Region "Button Find"


#Region "SearchPanel"


    Private Sub _SearchResultsTagNext(Optional bMoveForward As Boolean = True)

        ' Before any search HighlightedNodes is Nothing, so the navigation keys and buttons do
        ' nothing.
        If TreeView1.HighlightedNodes Is Nothing Then Exit Sub

        With TreeView1.HighlightedNodes

            ' _NodeNavigator is clamped to the range 0 to Count-1, so stepping past either end
            ' stays put. For example, with 3 hits and the index at 2, moving forward leaves it at
            ' 2 and reselects the last hit.
            If bMoveForward = True Then

                If _NodeNavigator < .Count - 1 Then
                    _NodeNavigator += 1
                End If

            Else

                If _NodeNavigator > 0 Then
                    _NodeNavigator -= 1
                End If

            End If

            TreeView1.SelectedNode = .Item(_NodeNavigator)
            TreeView1.SelectedNode.EnsureVisible()

        End With


    End Sub

    Private Sub btnSearchNavigateNext_ButtonClick(sender As Object, e As EventArgs) Handles btnSearchNavigateNext.ButtonClick

        _SearchResultsTagNext(True)

    End Sub

    Private Sub btnSearchNavigatePrev_ButtonClick(sender As Object, e As EventArgs) Handles btnSearchNavigatePrev.ButtonClick

        _SearchResultsTagNext(False)

    End Sub

#End Region


    Private Sub Global_Control_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSuperSearch.KeyDown, Me.KeyDown, TreeView1.KeyDown

        Try

            ' Delete deletes only when the tree has focus, so pressing Delete while editing the
            ' search text does not remove a server or group.
            If e.KeyCode = Keys.Delete And TreeView1.Focused Then _DoDeleteSelectedObject()
            If e.KeyCode = Keys.OemPeriod And e.Shift = True Then _SearchResultsTagNext(True)
            If e.KeyCode = Keys.Oemcomma And e.Shift = True Then _SearchResultsTagNext(False)

            ' Alt+A adds a server, Alt+G adds a group and Alt+S jumps to the search box. These
            ' work from the search box, the tree or the control itself.
            If e.KeyCode = Keys.A And e.Alt = True Then _AddNewServerWindow(True)
            If e.KeyCode = Keys.G And e.Alt = True Then _DoAddNewGroup()

            If e.KeyCode = Keys.S And e.Alt = True Then txtSuperSearch.Focus()

        Catch ex As Exception

            ReportError(ex)

        End Try


    End Sub


#End Region

#Region "Drag&Drop"

    Private Sub TreeView1_QueryContinueDrag(sender As System.Object, e As System.Windows.Forms.QueryContinueDragEventArgs) Handles TreeView1.QueryContinueDrag


    End Sub

#End Region

#Region "TreeClick"

    Private Sub TreeView1_MouseMove(sender As Object, e As MouseEventArgs) Handles TreeView1.MouseMove

        ' Shows the pointer position over the tree as "X.Y"; for example, x 120 and y 45 is shown
        ' as "120.45".
        txtMouseXY.Text = e.X & "." & e.Y

    End Sub

#End Region

#Region "Data"


    Private Sub _RepositoryItems_RepositoryChanged(NewState As GalteZaRepository.Repository.DLRepositoryCollection.RepositoryState_Enum,
                                                       WhichObjects As GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum) Handles _RepositoryItems.RepositoryChanged

        ' Only StateChanged rebuilds the tree. Group changes use True as the first FillTree
        ' argument, and every other kind of object uses False.
        If NewState = Repository.DLRepositoryCollection.RepositoryState_Enum.StateChanged Then

            If WhichObjects = Repository.DLRepositoryCollection.RepositoryType_Enum.Groups Then

                FillTree(True, False)

            Else

                FillTree(False, False)

            End If


        End If

    End Sub


#End Region

#Region "Button Edit"


    Private Sub btnEditServer_ButtonClick(sender As Object, e As EventArgs) Handles btnEditServer.ButtonClick

        _DoEditSelectedObject()

    End Sub

    Private Sub mnuEditObjectDetails_Click(sender As Object, e As EventArgs) Handles mnuEditObjectDetails.Click

        _DoEditSelectedObject()

    End Sub

#End Region

#Region "Button Find"


#Region "SearchPanel"

    Private Sub txtSuperSearch_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtSuperSearch.KeyUp

        If e.KeyCode = Keys.Return And txtSuperSearch.Text <> "" Then

            ' Runs only on Enter with non-empty text. The hit count is shown, the navigator is
            ' reset to the first hit, and focus moves to the tree so that the shortcut keys step
            ' through the results.
            Dim l As List(Of TreeNode) = TreeView1.FindAll(txtSuperSearch.Text, True, False, True, False, Nothing, True, True, True, True, True, True, False, True, 0)
            lblNumSearchResults.Text = l.Count
            _NodeNavigator = 0
            TreeView1.Select()

        End If


    End Sub


    Private Sub txtSuperSearch_TextChanged(sender As Object, e As EventArgs) Handles txtSuperSearch.TextChanged
        _searchBoxPopup()
    End Sub

    Private Sub _searchBoxPopup()

        Dim popupLoc As New Point
        ' The popup sits 14 pixels right of the box's left edge and 14 pixels below the bottom of
        ' the search panel. For example, Left 10 with a panel at Top 0 and Height 30 gives (24,
        ' 44).
        popupLoc.X = txtSuperSearch.Left + 14
        popupLoc.Y = pSearchPanel.Top + pSearchPanel.Height + 14

        DlIntellisenseBox1.Popup(txtSuperSearch.Text, popupLoc)

    End Sub

    Private Sub DlIntellisenseBox1_intellisenseItemSelected(itemKey As String) Handles DlIntellisenseBox1.intellisenseItemSelected

        ' Setting Text raises TextChanged, which calls _searchBoxPopup again with the chosen key.
        ' The caret is then moved to the end of the text.
        txtSuperSearch.Text = itemKey
        txtSuperSearch.SelectionStart = txtSuperSearch.TextLength

        ' Runs the same search as Enter, but does not update lblNumSearchResults or move focus to
        ' the tree.
        TreeView1.FindAll(txtSuperSearch.Text, True, False, True, False, Nothing, True, True, True, True, True, True, False, True, 0)
        _NodeNavigator = 0

    End Sub


#End Region

    Private Sub mnuRepositoryConfiguration_Click(sender As System.Object, e As System.EventArgs) Handles mnuRepositoryConfiguration.Click, mnuMain_Configuration.Click

        _showConfig()

    End Sub


#End Region

#Region "ButtonAddGroup"


    Private Sub GroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GroupToolStripMenuItem.Click

        _DoAddNewGroup(selectedGroup)

    End Sub

    Private Sub btnAddGroup_ButtonClick(sender As Object, e As EventArgs) Handles btnAddGroup.ButtonClick

        _DoAddNewGroup(selectedGroup)


    End Sub


#End Region


#Region "Context Menu Assignments"

    Public Sub AssignServerToGroup_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub fillGroupsSubMenu()

        If (DT_Groups IsNot Nothing) Then

            ' The submenu is cleared first so that repeated calls do not duplicate entries. An
            ' empty table leaves it empty, because the loop from 0 to -1 does not run.
            mnuAssignServerToGroup.DropDownItems.Clear()

            Dim x As Integer = DT_Groups.Rows.Count - 1

            For i As Integer = 0 To x

                ' Each item's text is the GroupName, and mnuAssignServerToGroup_Click reads the
                ' group back from that text.
                AddHandler mnuAssignServerToGroup.DropDownItems.Add(CStr(DT_Groups.Rows(i)("GroupName"))).Click, AddressOf mnuAssignServerToGroup_Click

            Next

        Else

            ReportError(New Exception("Oops! DT_Groups is still empty"))

        End If


    End Sub

#End Region

    Private Sub DlWindowTitle1_Close_MouseClick(sender As Object, e As EventArgs) Handles DlWindowTitle1.Close_MouseClick

        ' Raises Closed so the host can react to the control's own close button.
        RaiseEvent Closed()

    End Sub

    Private Sub mnuAssignServerToGroup_Click(sender As Object, e As EventArgs)

        ' The group to assign is taken from the text of the clicked submenu item.
        Dim sGroupName As String = CType(sender, ToolStripMenuItem).Text

        _RepositoryItems.serverGroupAssign(selectedServer, sGroupName)

    End Sub

    Private Sub mnuUnassignServerFromGroup_Click(sender As Object, e As EventArgs) Handles mnuUnassignServerFromGroup.Click

        ' Servers at the root have no parent and are skipped. Otherwise the parent node's Tag is
        ' passed as the group name.
        If TreeView1.SelectedNode.Parent IsNot Nothing Then

            Dim sGroupName As String = TreeView1.SelectedNode.Parent.Tag
            _RepositoryItems.serverGroupUnassign(selectedServer, sGroupName)

        End If

    End Sub

#Region "Context Menu Enable Disable by Selection"

    Private Sub EnableDisableMenuByContext()

        ' Assign, unassign and server info are shown only while a server is selected.
        If selectedServer <> "" Then
            mnuAssignServerToGroup.Visible = True
            mnuUnassignServerFromGroup.Visible = True
            ServerInfoToolStripMenuItem.Visible = True
        Else
            mnuAssignServerToGroup.Visible = False
            mnuUnassignServerFromGroup.Visible = False
            ServerInfoToolStripMenuItem.Visible = False

        End If

        If TreeView1.SelectedNode IsNot Nothing Then

            ' The node's ImageKey decides which connect item is shown. Any other key leaves both
            ' items as they were the last time the menu opened.
            Select Case TreeView1.SelectedNode.ImageKey
                Case "Server", "Server_Opened"
                    cMenu_Server.Visible = True
                    cMenu_Group.Visible = False

                Case "Group"
                    cMenu_Server.Visible = False
                    cMenu_Group.Visible = True


            End Select

        End If


    End Sub

#End Region


    Private Sub _RepositoryItems_RepositoryDeployCompleted() Handles _RepositoryItems.RepositoryDeployCompleted

        ' Deploy events may arrive on another thread. BeginInvoke queues the same handler on the
        ' UI thread and returns, so the panel is only changed on the UI thread.
        If pbProgress.InvokeRequired Then

            pbProgress.BeginInvoke(New MethodInvoker(Sub() _RepositoryItems_RepositoryDeployCompleted()))

            Exit Sub

        End If

        Try

            pProgressbarPanel.Visible = False

        Catch ex As Exception

            ReportError(ex)

        End Try

    End Sub

    Private Sub _RepositoryItems_RepositoryDeployStarted() Handles _RepositoryItems.RepositoryDeployStarted

        If pbProgress.InvokeRequired Then

            pbProgress.BeginInvoke(New MethodInvoker(Sub() _RepositoryItems_RepositoryDeployStarted()))

            Exit Sub

        End If

        Try

            pProgressbarPanel.Visible = True

        Catch ex As Exception

            ReportError(ex)

        End Try

    End Sub

    Private Sub _RepositoryItems_SQLExecutionProgress(Item As Integer, OutOfItem As Integer, percent As Integer) Handles _RepositoryItems.SQLExecutionProgress

        ' Same thread hand-off as the deploy handlers. Setting Value outside the bar's Minimum to
        ' Maximum range raises ArgumentOutOfRangeException, which is not caught here.
        If pbProgress.InvokeRequired Then

            pbProgress.BeginInvoke(New MethodInvoker(Sub()

                                                         pbProgress.Value = percent
                                                         pbProgress.Refresh()

                                                         DoEvents()

                                                     End Sub))
            Exit Sub


        End If

        pbProgress.Value = percent
        pbProgress.Refresh()

        ' Lets pending messages run so the bar repaints while the work continues on this thread.
        DoEvents()


    End Sub

#Region "Font Size Functions"

    Private Sub setTreeFontSize(Optional ByVal newsize As Integer = Nothing, Optional ByVal SaveToRegistry As Boolean = True)


        Try

            ' newsize is an Integer, so the default Nothing is 0, and 0 means load the stored size
            ' with 12 as the fallback. Fractional sizes passed from the Load handler are rounded
            ' when converted to Integer.
            If newsize = Nothing Then


                newsize = Reg.GetValue("TreeFontSize", 12, True)

            Else

                If newsize = Nothing Then newsize = 12
                ' The size is stored as a DWord only when SaveToRegistry is True.
                If SaveToRegistry = True Then Reg.SetValue("TreeFontSize", newsize, Microsoft.Win32.RegistryValueKind.DWord)

            End If


            Dim oft As Drawing.FontFamily = TreeView1.Font.FontFamily

            ' Sizes below 11 use the 16x16 image list; for example, size 10 picks
            ' ImageList1_16x16, and 11 or more picks ImageList1.
            If newsize < 11 Then

                TreeView1.ImageList = ImageList1_16x16

            Else

                TreeView1.ImageList = ImageList1

            End If

            ' The new font keeps the tree's font family and replaces only the size.
            TreeView1.Font = New Drawing.Font(oft, newsize)

        Catch ex As Exception

            ReportError(ex)

        End Try


    End Sub

#End Region

#Region "Button Zoom"


    Private Sub btnZoomIn_ButtonClick(sender As Object, e As EventArgs) Handles btnZoomIn.ButtonClick

        ZoomIn()

    End Sub

    Private Sub btnZoomOut_ButtonClick(sender As Object, e As EventArgs) Handles btnZoomOut.ButtonClick

        ZoomOut()

    End Sub

#End Region


    Private Sub TreeView1_KeyUp(sender As Object, e As KeyEventArgs) Handles TreeView1.KeyUp

        ' Enter connects only when EnterActsAsDoubleClick is on and a server is selected, and it
        ' passes True as the third argument.
        If e.KeyCode = Keys.Enter And EnterActsAsDoubleClick = True And selectedServer <> "" Then

            ConnectToSelectedItems(sender, e, True)

        End If


    End Sub

#Region "Async Methods Helper Functions"

    Public Function getSelectedServersAsSQLLibMultiplierObject(Optional ignoreDefaultDatabase As Boolean = False, Optional forceTimeoutSec As Integer = -1) As SQLLibMultiplier

        ' The multiplier is created outside the Try, so if loading fails it is still returned,
        ' holding only the servers added before the error.
        Dim sL As New SQLLibMultiplier(PW.myLogger)

        Try

            Dim sql As GalteZa.SqlLib

            With sL


                For Each s As String In selectedServers

                    sql = New GalteZa.SqlLib(PW.myLogger)
                    ' Each name in selectedServers is loaded from the repository and converted
                    ' into connection settings for a new SqlLib.
                    sql.Settings = RepositoryItems.IRepositoryServerToSqlLibSettings(RepositoryItems.serverLoad(Nothing, Nothing, s))

                    ' The default of -1 leaves both timeouts alone. Any value of 0 or more sets
                    ' QueryTimeout, including 0.
                    If forceTimeoutSec >= 0 Then

                        sql.Settings.QueryTimeout = forceTimeoutSec

                    End If

                    If ignoreDefaultDatabase = True Then

                        ' With ignoreDefaultDatabase, each server connects to its type's system
                        ' database: master, mysql or postgres. Other server types keep their
                        ' configured database.
                        If sql.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Sql_mi Then

                            sql.Settings.Database = "master"

                        ElseIf sql.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.MySql Then

                            sql.Settings.Database = "mysql"

                        ElseIf sql.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.PostgreSql Then

                            sql.Settings.Database = "postgres"


                        End If
                        ' ConnectionTimeout is set only when the value is above 0 and only inside
                        ' the ignoreDefaultDatabase branch.
                        If forceTimeoutSec > 0 Then

                            sql.Settings.ConnectionTimeout = forceTimeoutSec

                        End If


                    End If

                    sL.SQLLibCollection.Add(sql)

                Next


            End With


        Catch ex As Exception

            ReportError(ex)

        End Try


        Return sL


    End Function

    Public Function getRepositoryAsSQLLibMultiplierObject(Optional ignoreDefaultDatabase As Boolean = False, Optional forceTimeoutSec As Integer = -1) As SQLLibMultiplier

        Dim sL As New SQLLibMultiplier(PW.myLogger)

        Try

            ' Uses every server row returned for "<All>", converted straight from the DataRow
            ' instead of loading each server by name.
            Dim RepoDt As DataTable = _RepositoryItems.ServersInGroup("<All>")

            With sL

                Dim sql As GalteZa.SqlLib

                For Each serverRow In RepoDt.Rows
                    sql = New GalteZa.SqlLib(PW.myLogger)
                    sql.Settings = RepositoryItems.serverDataRowToSqlLibSettings(serverRow)

                    ' Unlike the selected-servers version, forceTimeoutSec here only sets
                    ' ConnectionTimeout, never QueryTimeout. For example, (True, 5) gives an
                    ' Sql_mi server the database master and a 5-second connection timeout.
                    If ignoreDefaultDatabase = True Then

                        If sql.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.Sql_mi Then

                            sql.Settings.Database = "master"

                        ElseIf sql.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.MySql Then

                            sql.Settings.Database = "mysql"

                        ElseIf sql.Settings.Server_Type = SQLLibConnectionSettings.Server_Type_Enum.PostgreSql Then

                            sql.Settings.Database = "postgres"


                        End If
                        If forceTimeoutSec > 0 Then

                            sql.Settings.ConnectionTimeout = forceTimeoutSec

                        End If


                    End If

                    sL.SQLLibCollection.Add(sql)

                Next


            End With


        Catch ex As Exception

            ReportError(ex)

        End Try


        Return sL


    End Function

    Public Function getSelectedServerAsSqlLib() As SqlLib

        Dim sql As New SqlLib(PW.myLogger)

        Try

            ' If loading fails, the error is reported and a SqlLib with default settings is
            ' returned.
            sql.Settings = RepositoryItems.serverLoadSQLLibConnectionSettings(Nothing, Nothing, selectedServer)

        Catch ex As Exception

            ReportError(ex, "")

        End Try


        Return sql


    End Function


    ''' <summary>
    ''' Returns the guid of the selected server object.
    ''' </summary>
    ''' <returns>System.Guid</returns>
    Public Function getSelectedServerId() As Guid

        Dim rServer As IRepositoryServer

        Try

            rServer = RepositoryItems.serverLoad(Nothing, Nothing, selectedServer)

        Catch ex As Exception

            ' On a failed load the error is logged as a warning and the empty Guid is returned,
            ' because Nothing for a Guid is Guid.Empty.
            ReportError(ex, "getSelectedServerId", DLLogger.LogSeverity_Enum.Warning)
            Return Nothing

        End Try

        Return rServer.serverGuid

    End Function

#Region "Advanced functions"


    Private Sub getAllServerVersions()

        Try

            ' Runs only with EnableInstantGroups. It queries every repository server against its
            ' system database with a 5-second connection timeout and at most 15 threads.
            If EnableInstantGroups = True Then

                mAllServerVersions = getRepositoryAsSQLLibMultiplierObject(True, 5)
                mAllServerVersions.MaximumThreads = 15

                Dim l As DataTable = mAllServerVersions.getSQLServerVersion(True)

                PW.WriteDebug("getAllServerVersions completed with " & l.Rows.Count.ToString & " Row/s", "", DLLogger.LogSeverity_Enum.Status)

                ' The multiplier is kept in mAllServerVersions and the result table in
                ' DT_ServersByVersion.
                DT_ServersByVersion = l

            End If

        Catch ex As Exception

            ReportError(ex, "getAllServerVersions")

        End Try


    End Sub

    Private Sub getAllServerStatuses()

        Try

            ' Same setup as getAllServerVersions, except that it checks connectivity and stores
            ' the result in DT_ServersByStatus.
            If EnableInstantGroups = True Then

                mAllServerStatus = getRepositoryAsSQLLibMultiplierObject(True, 5)
                mAllServerStatus.MaximumThreads = 15

                Dim l As DataTable = mAllServerStatus.ValidateConnectionStatus

                PW.WriteDebug("getAllServerStatuses completed with " & l.Rows.Count.ToString & " Row/s", "", DLLogger.LogSeverity_Enum.Status)

                DT_ServersByStatus = l

            End If

        Catch ex As Exception

            ReportError(ex, "getAllServerStatuses")

        End Try


    End Sub


#End Region

#End Region

End Class
