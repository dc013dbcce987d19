' Rebuilds the repository tree view from the repository's data tables, with optional "<All>" and
' "<Unassigned>" entries first and then named groups nested under parent groups. The tree is
' cloned before it is cleared, so that expand, check and selection state can be restored by node
' name once the rebuild is done. The loading circle, wait cursor and hidden search panel bracket
' the rebuild, and the catch path undoes all of them. Zoom and focus helpers change font size or
' search state and then call back into the fill or into the tree's own search, while instant
' groups run background workers after the fill.
Imports GalteZa
Imports GalteZa.DLLogger
Imports GalteZa.Interfaces.DLGlobalInterfaces
Imports GalteZaUC.UserControls
Imports MRG.Controls.UI

Partial Public Class UCRepository
    Inherits UserControl

    ''' <summary>
    ''' Fills the tree using DT information in repository
    ''' </summary>
    ''' <param name="forceReload">Will read DT again</param>
    ''' <param name="showConfigIfNotConnected">Show repository configuration page if connection is not active</param>
    Public Sub FillTree(Optional forceReload As Boolean = False,
                        Optional showConfigIfNotConnected As Boolean = False)

        ' Holds the largest dynamic group font used. It stays 0 when dynamic fonts are off or no
        ' named group is added, and that selects the ItemHeight fallback further down.
        Dim MaxFontSize As Single = 0
        Dim i As Integer
        Dim j As Integer
        Dim ServerName As String
        Dim GroupName As String
        Dim Node As TreeNode
        Dim fontSize As Single
        Dim allServerNames As New List(Of String)

        'Make sure we have latest settings
        loadSettingsFromReg()

        ' Raised before the connection check, so listeners see a start even when the fill stops
        ' early.
        RaiseEvent RepositoryRefreshStarted()
        Application.DoEvents()


        ' If the connection is not Connected and showConfigIfNotConnected is False, nothing else
        ' runs and RepositoryRefreshCompleted is not raised for this call.
        If _RepositoryItems.Connection.ValidateConnectionStatus <> SqlLib.Connection_Status_Enum.Connected Then
            If showConfigIfNotConnected Then
                MsgBox("Could not establish connection to repository database" & vbCrLf &
                       " Click OK to configure")
                _showConfig()
                Exit Sub
            End If
        Else
            ' In async mode a forced reload clears DTIsReady first. The loader is started only
            ' when idle, so a request made during a running load does not start a second run.
            If AsyncLoad Then
                If forceReload Then
                    DTIsReady = False
                End If
                If Thread_DTLoader.IsBusy = False Then
                    Thread_DTLoader.RunWorkerAsync()
                End If

            Else
                ' This throw is outside the Try below, so a failed synchronous load reaches the
                ' caller without the cleanup done in the catch.
                If LoadDataTables(forceReload) = False Then Throw New Exception("Could not load Repository Tables")
            End If


            PW.WriteDebug("FillTree Started")

            setTreeFontSize(0, False)

            With gLoading
                .StylePreset = LoadingCircle.StylePresets.Custom
                .InnerCircleRadius = 10
                .OuterCircleRadius = 20
                .Active = True
                .Visible = True
            End With
            Application.DoEvents()

            ' When the tables are not ready, this sets the wait cursor and pumps messages once,
            ' and the fill then goes on with whatever the tables hold at this point.
            If DTIsReady = False Then
                WriteToLog("Waiting for DataTables thread to load")
                Me.Cursor = Cursors.WaitCursor
                Me.Refresh()
                Me.DoEvents()

            End If

            'Adding to buffer to allow for linked nodes to be expanded
            Dim TreeViewBuffer As DLTreeViewExtender = Nothing

            Try

                If TreeView1 IsNot Nothing Then
                    If TreeView1.Nodes.Count > 0 Then
                        ' The clone is taken only when the old tree has nodes. On the first fill
                        ' the buffer stays Nothing, and that later chooses auto-expand instead of
                        ' restoring state.
                        TreeViewBuffer = TreeView1.Clone(New DLTreeViewExtender)
                    End If
                End If
                With TreeView1
                    ' Layout is suspended and the tree hidden while nodes are rebuilt. Both the
                    ' normal path and the catch path resume and show it again.
                    .SuspendLayout()
                    .Nodes.Clear()
                    txtSuperSearch.AutoCompleteCustomSource.Clear()

                    .Visible = False
                    pSearchPanel.Visible = False

                    'Populating servers without a group
                    If ShowAllEntry Then
                        ' The same name is the node key, so the server loop below can find the
                        ' group with .Nodes(GroupName).
                        GroupName = "<All>"
                        DT = _RepositoryItems.ServersInGroup(GroupName)
                        'Adding group
                        If TreeShowGroups Then
                            Node = .Nodes.Add(GroupName, GroupName)


                            If GroupNumberDisplay = GroupNumberDisplayEnum.DisplayTextNumber Then
                                Node.Text = GroupName & " (" & DT.Rows.Count & ")"
                            Else
                                Node.Text = GroupName
                            End If
                            Node.ForeColor = Color.DarkRed

                            If UseDynamicFonts Then
                                Node.NodeFont = New Font(TreeView1.Font.FontFamily, 14, FontStyle.Bold)
                            End If

                            ' The group icon shows the row count drawn into it, and it
                            ' replaces the image under a fixed key on every fill.
                            Dim b As Image = TreeView1.ImageList.Images("Group_Yellow")
                            b = embedNumberInIcon(DT.Rows.Count, CType(b, Bitmap))
                            TreeView1.ImageList.Images.RemoveByKey("Group_All")
                            TreeView1.ImageList.Images.Add("Group_All", b)
                            Node.ImageKey = "Group_All"
                            Node.SelectedImageKey = "Group_All"
                        Else
                            'When not showing groups, the group name is set to nothing
                            GroupName = ""
                        End If

                        i = 0
                        While i < DT.Rows.Count
                            ServerName = DT.Rows(i)("ServerLogicalName").ToString
                            If TreeShowGroups Then
                                ' This finds the group node added above by its key. When groups
                                ' are hidden, GroupName is "" and servers go straight to the root.
                                Node = .Nodes(GroupName).Nodes.Add(ServerName)
                            Else
                                Node = .Nodes.Add(ServerName)
                            End If
                            Node.Name = ServerName
                            ' Autocomplete and allServerNames receive the same names, and
                            ' allServerNames later feeds the intellisense box.
                            txtSuperSearch.AutoCompleteCustomSource.Add(Node.Text)

                            allServerNames.Add(Node.Text)

                            Node.ImageKey = "Server"
                            Node.SelectedImageKey = "Server_Opened"
                            ' ServerName is reused to hold the tooltip text, while the node's Tag
                            ' keeps the bare address.
                            ServerName = "IP: " & DT.Rows(i)("ServerAddress").ToString & vbCrLf & "Port: " & DT.Rows(i)("Port").ToString
                            Node.ToolTipText = ServerName
                            Node.Tag = DT.Rows(i)("ServerAddress").ToString
                            i = i + 1
                            Application.DoEvents()
                        End While
                    End If

                    If ShowUnassignedEntry Then
                        GroupName = "<Unassigned>"
                        ' Same steps as the "<All>" section, with its own image key so that the
                        ' two count icons do not overwrite each other.
                        DT = _RepositoryItems.ServersInGroup(GroupName)
                        'Adding group
                        If TreeShowGroups Then
                            Node = .Nodes.Add(GroupName, GroupName)


                            If GroupNumberDisplay = GroupNumberDisplayEnum.DisplayTextNumber Then
                                Node.Text = GroupName & " (" & DT.Rows.Count & ")"
                            Else
                                Node.Text = GroupName
                            End If
                            Node.ForeColor = Color.DarkRed

                            If UseDynamicFonts Then
                                Node.NodeFont = New Font(TreeView1.Font.FontFamily, 14, FontStyle.Bold)
                            End If

                            Dim b As Image = TreeView1.ImageList.Images("Group_Yellow")
                            b = embedNumberInIcon(DT.Rows.Count, CType(b, Bitmap))
                            TreeView1.ImageList.Images.RemoveByKey("Group_Unassigned")
                            TreeView1.ImageList.Images.Add("Group_Unassigned", b)
                            Node.ImageKey = "Group_Unassigned"
                            Node.SelectedImageKey = "Group_Unassigned"
                        Else
                            'When not showing groups, the group name is set to nothing
                            GroupName = ""
                        End If

                        i = 0
                        While i < DT.Rows.Count
                            ServerName = DT.Rows(i)("ServerLogicalName").ToString
                            If TreeShowGroups Then
                                Node = .Nodes(GroupName).Nodes.Add(ServerName)
                            Else
                                Node = .Nodes.Add(ServerName)
                            End If
                            Node.Name = ServerName
                            txtSuperSearch.AutoCompleteCustomSource.Add(Node.Text)
                            allServerNames.Add(Node.Text)

                            Node.ImageKey = "Server"
                            Node.SelectedImageKey = "Server_Opened"
                            ServerName = "IP: " & DT.Rows(i)("ServerAddress").ToString & vbCrLf & "Port: " & DT.Rows(i)("Port").ToString
                            Node.ToolTipText = ServerName
                            Node.Tag = DT.Rows(i)("ServerAddress").ToString
                            i = i + 1
                            Application.DoEvents()
                        End While
                    End If

                    ' Lower stats are refreshed after the two fixed entries and before the named
                    ' groups are added.
                    If _showLowerStats Then updateNumberOfServersLowerStats()

                    i = 0


                    ' Named groups are added only when groups are shown. Without groups the tree
                    ' holds just the servers of the fixed entries.
                    If TreeShowGroups And DT_Groups IsNot Nothing Then

                        j = 0
                        While j < DT_Groups.Rows.Count
                            Application.DoEvents()
                            GroupName = DT_Groups.Rows(j)("GroupName").ToString
                            DT = _RepositoryItems.ServersInGroup(GroupName)
                            ' A group with no parent GUID becomes a root node. Otherwise its
                            ' parent is found by name anywhere in the tree, so a parent row must
                            ' be processed before its children.
                            If IsDBNull(DT_Groups.Rows(j)("parentGroupGuid")) Then
                                'Add as parent
                                Node = .Nodes.Add(GroupName, GroupName)
                            Else
                                Try
                                    ' If the parent is not in the tree yet, Find returns an empty
                                    ' array and (0) throws. The catch logs this and adds the group
                                    ' at the root instead.
                                    Node = .Nodes.Find(DT_Groups.Rows(j)("parentGroupName").ToString, True)(0)
                                    Node = Node.Nodes.Add(GroupName, GroupName)
                                Catch ex As Exception
                                    ReportError(ex, "FillTree", LogSeverity_Enum.Error_Level2)
                                    Node = .Nodes.Add(GroupName, GroupName)
                                End Try


                            End If

                            If GroupNumberDisplay = GroupNumberDisplayEnum.DisplayTextNumber Then
                                ' Text and icon use GetTotalServerCountForGroup, while the dynamic
                                ' font below uses the row count of ServersInGroup for this group.
                                Node.Text = GroupName & " (" & RepositoryItems.GetTotalServerCountForGroup(GroupName) & ")"
                            Else
                                Node.Text = GroupName
                            End If
                            Node.Tag = GroupName

                            Node.ForeColor = Color.DarkBlue

                            Dim NumberOfServers As Integer = RepositoryItems.GetTotalServerCountForGroup(GroupName)
                            ' Count icons are cached under "Group" plus the number and are never
                            ' replaced. For example, every group with 3 servers shares the image
                            ' "Group3", made once and reused on later fills.
                            If TreeView1.ImageList.Images.ContainsKey("Group" & NumberOfServers) = False Then
                                Dim b As Image = TreeView1.ImageList.Images("Group")
                                b = embedNumberInIcon(NumberOfServers, CType(b, Bitmap))
                                TreeView1.ImageList.Images.Add("Group" & NumberOfServers, b)
                            End If


                            Node.ImageKey = "Group" & NumberOfServers
                            Node.SelectedImageKey = "Group" & NumberOfServers
                            txtSuperSearch.AutoCompleteCustomSource.Add(GroupName)
                            allServerNames.Add(GroupName)

                            If UseDynamicFonts Then
                                ' Font grows 0.6 points per server from 8. For example, 5 servers
                                ' give 11, and 14 servers give 16.4, which is capped to 16.
                                fontSize = 8 + (0.6 * DT.Rows.Count)
                                If fontSize > 16 Then fontSize = 16
                                If fontSize > MaxFontSize Then
                                    MaxFontSize = fontSize
                                End If
                                Node.NodeFont = New Font(TreeView1.Font.FontFamily, fontSize, FontStyle.Regular)
                            End If

                            If PW IsNot Nothing Then
                                WriteToLog("Adding to group " & GroupName)
                            End If
                            i = 0
                            Dim SelectedGroupNode As TreeNode
                            ' .Nodes(key) looks only at root nodes, so a nested group is Nothing
                            ' here and is then searched for at all levels by Find.
                            SelectedGroupNode = .Nodes(GroupName)
                            If SelectedGroupNode Is Nothing Then
                                Try
                                    SelectedGroupNode = .Nodes.Find(GroupName, True)(0)
                                Catch ex As Exception
                                    ReportError(ex, "FillTree")
                                    PW.WriteDebug("Could not located parent-group: " & GroupName, "FillTree", LogSeverity_Enum.Error_Level2)
                                End Try
                            End If
                            While i < DT.Rows.Count
                                ServerName = DT.Rows(i)("ServerLogicalName").ToString

                                Node = SelectedGroupNode.Nodes.Add(ServerName)

                                Node.ImageKey = "Server"
                                ' The name comes from the second column by position, not from
                                ' ServerLogicalName as in the fixed-entry loops.
                                Node.Name = DT.Rows(i).Item(1).ToString

                                Node.Tag = DT.Rows(i)("ServerAddress").ToString

                                ServerName = "IP: " & DT.Rows(i)("ServerAddress").ToString & vbCrLf & "Port: " & DT.Rows(i)("Port").ToString
                                Node.ToolTipText = ServerName

                                i = i + 1
                                Application.DoEvents()
                            End While

                            j = j + 1
                        End While


                        If UseDynamicFonts And MaxFontSize > 0 Then
                            ' Row height follows the largest group font. For example, 16 × 1.6
                            ' = 25.6, which becomes 26 when assigned to the Integer property.
                            ' If no group is added, MaxFontSize stays 0 and the rows follow the
                            ' tree font as below. ItemHeight is only set inside this group block.
                            .ItemHeight = MaxFontSize * 1.6
                        Else
                            ' With a 9-point tree font the rows are 18 pixels high.
                            .ItemHeight = CInt(.Font.Size * 2)
                        End If

                    End If

                    'Set Loader settings after filling tree
                    With gLoading
                        .Visible = False
                        .Active = False
                    End With

                    ' Connected servers are marked only after all server nodes exist.
                    MarkConnectedServers()

                    Me.Cursor = Cursors.Default
                    Application.DoEvents()
                    pSearchPanel.Visible = True


                    With DlIntellisenseBox1
                        .Clear()
                        ' The box is cleared first so names from the previous fill do not remain.
                        .PopulateValuesBySimpleList(allServerNames)
                    End With
                    .Refresh()
                    'Add back the linked nodes
                    If TreeViewBuffer Is Nothing Then
                        'Checking whether to auto-expand the tree
                        If AutoExpandAll And (RepositoryItems.ServersInGroup("<All>").Rows.Count <= AutoExpandAllIgnoreAboveThisNumber) Then
                            ' Auto-expand runs only on a fill with no earlier tree, and only when
                            ' the "<All>" count is within the threshold. For example, with a
                            ' threshold of 50, a repository of 40 servers is expanded and one of
                            ' 60 is not.
                            .ExpandAll()

                        End If
                    End If

                    If TreeViewBuffer IsNot Nothing Then
                        ' The selection is taken over by the rebuilt node of the same name.
                        If TreeViewBuffer.SelectedNode IsNot Nothing Then TreeView1.SelectedNode = .Nodes.Find(TreeViewBuffer.SelectedNode.Name, True).FirstOrDefault()
                        ' Only root nodes are walked, so expand and check state is restored for
                        ' top-level entries only, matched to the clone by node name.
                        For Each nodeBuffer In TreeView1.Nodes
                            If TreeViewBuffer.Nodes(nodeBuffer.name) IsNot Nothing Then
                                If TreeViewBuffer.Nodes(nodeBuffer.name).IsExpanded = True Then
                                    nodeBuffer.Expand()
                                End If
                            End If
                            If TreeViewBuffer.Nodes(nodeBuffer.name) IsNot Nothing AndAlso TreeViewBuffer.CheckBoxes Then
                                nodeBuffer.Checked = TreeViewBuffer.Nodes(nodeBuffer.name).Checked
                            End If

                        Next

                    End If

                    .ResumeLayout()

                    .Visible = True
                End With
                ' Instant groups run after the tree is visible again, and only on the success
                ' path.
                If EnableInstantGroups Then
                    _handleInstantGroups()
                End If
            Catch ex As Exception
                ' Any failure inside the rebuild is reported rather than rethrown, so the code
                ' after the Try still runs.
                ReportError(ex, "Repository.FillTree")
                ' A failed fill shows the tree and the search panel again, and stops the wait marks.
                gLoading.Visible = False
                gLoading.Active = False
                Me.Cursor = Cursors.Default
                pSearchPanel.Visible = True
                TreeView1.ResumeLayout()
                TreeView1.Visible = True
            End Try

            ' This and the completed event run whether or not the rebuild threw inside the Try.
            fillGroupsSubMenu()

            PW.WriteDebug("FillTree Completed")
            RaiseEvent RepositoryRefreshCompleted()

        End If

    End Sub
    ''' <summary>
    ''' Does nothing but log when either status worker is still busy. Otherwise it applies instant
    ''' groups with the current tables and then starts both workers only if either status table is
    ''' missing.
    ''' </summary>
    Private Sub _handleInstantGroups()
        Try

            ' Both workers must be idle, because both are started together below and
            ' RunWorkerAsync on a busy worker would throw.
            If Not BackgroundWorker1_OnlineStatus.IsBusy And Not BackgroundWorker2_VersionStatus.IsBusy Then
                'Fill in groups by status

                ApplyInstantGroupsToTree()
                ' Or checks both tables, so one missing table is enough to start both workers.
                If DT_ServersByStatus Is Nothing Or DT_ServersByVersion Is Nothing Then

                    With LoadingCircle2
                        .InnerCircleRadius = 5
                        .OuterCircleRadius = 7
                        .SpokeThickness = 2
                        .RotationSpeed = 60
                        .BackColor = DefaultBackColor
                        .Active = True
                        .Visible = True
                    End With


                    BackgroundWorker1_OnlineStatus.RunWorkerAsync()
                    BackgroundWorker2_VersionStatus.RunWorkerAsync()
                End If
            Else
                PW.WriteDebug("Instant Groups worker is currently busy on previous request", "handleInstantGroups", LogSeverity_Enum.Error_Level2)
            End If


        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns full class of IRepositoryServer
    ''' </summary>
    Public Function selectedServerDetails(ByVal serverName As String) As IRepositoryServer
        ' The first two arguments are passed as Nothing, so the server is looked up by name alone.
        Return _RepositoryItems.serverLoad(Nothing, Nothing, serverName)
    End Function

    ''' <summary>
    ''' The designer constructor sets no logger or registry.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub


    ''' <summary>
    ''' Either argument may be Nothing. Registry setup runs only when a registry is given, and any
    ''' error is reported so that construction still completes.
    ''' </summary>
    Public Sub New(ByVal ExistingLogger As DLLogger, Registry As DLRegistry)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            If ExistingLogger IsNot Nothing Then LoggerObject = ExistingLogger
            If Registry IsNot Nothing Then
                Reg = Registry
                _InitReg()
            End If
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub
    ''' <summary>
    ''' Prompts the user for deployment/upgrade of repository 
    ''' </summary>
    ''' <param name="ConnLib">Sql connection to use to deploy repository DB</param>
    Public Function DeployRepositoryDatabase(ConnLib As SqlLib) As Boolean
        ' The result is True unless the deployment throws, and the progress panel is hidden on
        ' both paths.
        DeployRepositoryDatabase = True
        Try

            pbProgress.Value = 0
            pProgressbarPanel.Visible = True
            LoadingCircle1.Active = True

            _RepositoryItems.DeployRepositoryDatabase(ConnLib)

            pProgressbarPanel.Visible = False



        Catch ex As Exception
            ReportError(ex)
            pProgressbarPanel.Visible = False
            DeployRepositoryDatabase = False
        End Try
    End Function
    ''' <summary>
    ''' The font grows one point per call, and a step is refused at 24, so the largest size reached
    ''' is 23. Each step rebuilds the tree with default FillTree arguments.
    ''' </summary>
    Public Sub ZoomIn()
        Dim fontSize As Single = TreeView1.Font.Size + 1
        If fontSize < 24 Then
            setTreeFontSize(fontSize, True)
            FillTree()
        End If
    End Sub
    ''' <summary>
    ''' The font shrinks one point per call, and a step is refused at 7, so the smallest size
    ''' reached is 8.
    ''' </summary>
    Public Sub ZoomOut()
        Dim fontSize As Single = TreeView1.Font.Size - 1
        If fontSize > 7 Then
            setTreeFontSize(fontSize, True)
            FillTree()
        End If
    End Sub
    ''' <summary>
    ''' Database objects are added under the selected node, and only when FillObjectList reports
    ''' success.
    ''' </summary>
    Public Sub ExpandDatabaseObjects()
        If _AllowExpandDatabases Then
            Dim ConnLib As SqlLib = getSelectedServerAsSqlLib()
            Dim dlso As New DLSqlServerObjectList(ConnLib)
            dlso.AllDatabases = True
            dlso.TreeImageList = TreeView1.ImageList
            If dlso.FillObjectList Then dlso.PopulateTreeView(TreeView1, TreeView1.SelectedNode)
        Else
            MsgBox("Currently not allowed", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Searches the tree node for a given node on server.
    ''' </summary>
    ''' <param name="ServerName">Server name to focus onto</param>
    Public Sub FocusOnServer(ServerName As String,
                             Optional ExpandFoundNodes As Boolean = True)
        ' The flag is reset before the search, and only a NodeSelectedInSearch raised during this
        ' FindAll call can set it before it is read.
        SearchNodeGotFocus = False
        TreeView1.FindAll(ServerName, False, True, True, True, Nothing, True, ExpandFoundNodes, True, True, True, True, False, True, 0)
        ' If nothing got focus without expanding, the search is retried once with expansion on.
        ' That retry passes True, so the condition fails and the recursion stops.
        If SearchNodeGotFocus = False And ExpandFoundNodes = False Then
            FocusOnServer(ServerName, True)
        End If

    End Sub
    ''' <summary>
    ''' Sets the flag that FocusOnServer checks after its search.
    ''' </summary>
    Private Sub TreeView1_NodeSelectedInSearch(TheNode As TreeNode) Handles TreeView1.NodeSelectedInSearch
        SearchNodeGotFocus = True
    End Sub

End Class
