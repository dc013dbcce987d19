Imports GalteZa
Imports Microsoft.Win32
Imports UCRepository

''' <summary>Settings, filling the tree, search, zoom, instant groups, status listener, deploy, close.</summary>
Public Class TreeTests

    <Fact>
    Public Sub SettingsComeFromTheRegistrySeededOnFirstUse()
        ' Removing the key forces loadSettingsFromReg to seed its defaults, as on a first run.
        Registry.CurrentUser.DeleteSubKeyTree("Software\GalteZa\MainRepository", False)
        Dim control As New UCRepository.UCRepository(Logger, New DLRegistry)
        Dim settings = control.loadSettingsFromReg()
        Assert.Equal({"127.0.0.1", "DLRepository", "sa"}, {settings.Server_Address, settings.Database, settings.Username})
        Assert.Equal(SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_SQL, settings.Authentication_Type)
        Assert.Equal(SQLLibConnectionSettings.Server_Type_Enum.PostgreSql, settings.Server_Type)
        ' The seeded values are returned and also written back to the registry, where a fresh
        ' DLRegistry reads them.
        Assert.Equal("127.0.0.1", New DLRegistry With {.AppName = "MainRepository"}.GetValue("Server_Address", Nothing, False))
        ' The control was never put on a form, so it is disposed directly rather than through
        ' Close.
        control.Dispose()
    End Sub

    <Fact>
    Public Sub FillTreeShowsEntriesGroupsCountsAndStats()
        Dim control = NewRepository(Sub(c)
                                        ' DisplayTextNumber puts each group's count into the node
                                        ' text, and TreeShowConnectedGroup adds the "Connected
                                        ' Servers" node.
                                        c.GroupNumberDisplay = UCRepository.UCRepository.GroupNumberDisplayEnum.DisplayTextNumber
                                        c.TreeShowConnectedGroup = True
                                        c.UseDynamicFonts = True
                                    End Sub)
        ' Dynamic fonts with no group at all
        control.FillTree(True)
        ' The first fill has no groups at all, and dynamic fonts must still leave a positive item
        ' height.
        Assert.True(Tree(control).ItemHeight > 0)
        control.RepositoryItems.groupSave("Parent", Guid.Empty, Nothing, 0)
        control.RepositoryItems.groupSave("Child", Guid.Empty, "Parent", 0)
        control.RepositoryItems.serverGroupAssign(Reachable, "Child")
        Dim events As New List(Of String)
        AddHandler control.RepositoryRefreshStarted, Sub() events.Add("started")
        AddHandler control.RepositoryRefreshCompleted, Sub() events.Add("completed")
        control.FillTree(True)
        ' Each FillTree raises started and then completed, once each.
        Assert.Equal({"started", "completed"}, events)
        Assert.Equal("<All> (4)", FindNode(control, "<All>").Text)
        Assert.Equal("<Unassigned> (3)", FindNode(control, "<Unassigned>").Text)
        ' Four servers minus Reachable leaves 3 unassigned; Parent has no direct server but shows
        ' 1 because Reachable sits in its subgroup Child.
        Assert.Equal("Parent (1)", FindNode(control, "Parent").Text)
        Dim child = FindNode(control, "Child", "Parent")
        Assert.Equal(Reachable, child.Nodes(0).Text)
        ' The tooltip gives the address and port on separate lines; the seeded servers keep port
        ' 0.
        Assert.Equal("IP: 127.0.0.1" & vbCrLf & "Port: 0", child.Nodes(0).ToolTipText)
        Assert.NotNull(FindNode(control, "Connected Servers"))
        Assert.Equal("4", Field(Of Label)(control, "lblStatsNumOfServers").Text)
        Close(control)
    End Sub

    <Fact>
    Public Sub IconNumbersAndRefillKeepExpansionAndChecks()
        ' DisplayIconNumber moves the count from the text into the image key: Team with one server
        ' gets "Group1", and that image is added to the tree's list.
        Dim control = NewRepository(Sub(c) c.GroupNumberDisplay = UCRepository.UCRepository.GroupNumberDisplayEnum.DisplayIconNumber)
        control.RepositoryItems.groupSave("Team", Guid.Empty, Nothing, 0)
        control.RepositoryItems.serverGroupAssign(Offline, "Team")
        control.FillTree(True)
        Assert.Equal("Team", FindNode(control, "Team").Text)
        Assert.Equal("Group1", FindNode(control, "Team").ImageKey)
        Assert.True(Tree(control).ImageList.Images.ContainsKey("Group1"))
        control.MultipleSelection = True
        FindNode(control, "<All>").Expand()
        ' Expansion and check state are set before the refill so the next FillTree can be checked
        ' for keeping them.
        FindNode(control, "Team").Checked = True
        control.RepositoryItems.ServerSave("Fifth", control.ConnectionSettings, "", Guid.Empty, True, Date.MinValue, Nothing)
        ' FillTree(False) refills after a fifth server is added; it must reuse the image keys it
        ' has ("Group_All" once), keep <All> expanded and Team checked, and leave <Unassigned>
        ' collapsed.
        control.FillTree(False)
        Assert.Equal(1, Tree(control).ImageList.Images.Keys.Cast(Of String).Count(Function(k) k = "Group_All"))
        Assert.True(Tree(control).Visible)
        Assert.True(FindNode(control, "<All>").IsExpanded)
        Assert.False(FindNode(control, "<Unassigned>").IsExpanded)
        Assert.True(FindNode(control, "Team").Checked)
        Close(control)
    End Sub

    <Fact>
    Public Sub UnreachableRepositoryAsksForConfiguration()
        Dim control = NewRepository()
        Dim registry As New DLRegistry With {.AppName = "MainRepository"}
        ' The fill reads the database name from the registry, so pointing it at a database that
        ' does not exist makes the repository unreachable.
        registry.SetValue("Database", "NoSuchRepository")
        Try
            Dim asked = 0
            AddHandler control.RepositoryRequestConfig, Sub() asked += 1
            ' The failed fill shows a modal message box; the timer answers it so FillTree returns
            ' instead of waiting for a user.
            AnswerNextMessageBox(DialogResult.OK)
            control.FillTree(True, True)
            Assert.Equal(1, asked)
            control.FillTree(True, False)
            ' The second argument decides whether RepositoryRequestConfig is raised: True raises
            ' it once, False leaves the count at 1.
            Assert.Equal(1, asked)
            ' A fill that fails part-way: the database is there, the repository's tables are not.
            registry.SetValue("Database", "postgres")
            control.AsyncLoad = True
            ' The database opens but has no repository tables, so the asynchronous fill fails
            ' part-way; the tree and search panel must be shown again and the loading circle
            ' hidden.
            control.FillTree(True)
            Assert.True(Tree(control).Visible AndAlso Field(Of Panel)(control, "pSearchPanel").Visible)
            Assert.False(Field(Of MRG.Controls.UI.LoadingCircle)(control, "gLoading").Visible)
        Finally
            ' Finally restores the database name so later tests reach the repository even if an
            ' assertion fails.
            registry.SetValue("Database", "DLRepository")
        End Try
        Close(control)
    End Sub

    <Fact>
    Public Sub SearchCountsHighlightsStepsAndSuggests()
        Dim control = NewRepository()
        control.FillTree(True)
        Dim search = Field(Of TextBox)(control, "txtSuperSearch")
        ' Typing fills the suggestion box with the logical names containing the text: "Local IP"
        ' and "Local Name".
        search.Text = "local"
        Dim suggestions = Field(Of DLIntellisenseBox)(control, "DlIntellisenseBox1")
        Assert.True(suggestions.Visible)
        Assert.Equal({Reachable, ReachableByName}, suggestions.Items.Cast(Of String))
        Press(search, Keys.Return)
        Assert.Equal("4", Field(Of Label)(control, "lblNumSearchResults").Text)
        ' With no groups, each of the two matching servers appears under both <All> and
        ' <Unassigned>, so Return finds 4 nodes and selects the first.
        Assert.Equal(4, Tree(control).HighlightedNodes.Count)
        Assert.Same(Tree(control).HighlightedNodes(0), Tree(control).SelectedNode)
        ' Shift with the period key steps to the next hit, Shift with the comma key to the
        ' previous: 0, then 1, the button to 2, back to 1, back to 0.
        Press(Tree(control), Keys.OemPeriod Or Keys.Shift)
        Assert.Same(Tree(control).HighlightedNodes(1), Tree(control).SelectedNode)
        ClickButton(Field(Of DLAlphaButton)(control, "btnSearchNavigateNext"))
        Assert.Same(Tree(control).HighlightedNodes(2), Tree(control).SelectedNode)
        ClickButton(Field(Of DLAlphaButton)(control, "btnSearchNavigatePrev"))
        Press(Tree(control), Keys.Oemcomma Or Keys.Shift)
        Assert.Same(Tree(control).HighlightedNodes(0), Tree(control).SelectedNode)
        For i = 1 To 3
            ' Three more steps go from the first hit to the last.
            Press(Tree(control), Keys.OemPeriod Or Keys.Shift)
        Next

        search.Text = "name"
        suggestions.SelectedIndex = 0
        Press(suggestions, Keys.Enter)
        ' Enter on a suggestion copies it into the box, hides the list and runs the search, so one
        ' step afterwards lands on the second hit.
        Assert.Equal(ReachableByName, search.Text)
        Assert.False(suggestions.Visible)
        ClickButton(Field(Of DLAlphaButton)(control, "btnSearchNavigateNext"))
        Assert.Same(Tree(control).HighlightedNodes(1), Tree(control).SelectedNode)
        search.Text = "local"
        Press(search, Keys.Return)
        Press(Tree(control), Keys.OemPeriod Or Keys.Shift)
        ' A new search starts again at its first hit, so one step gives index 1.
        Assert.Same(Tree(control).HighlightedNodes(1), Tree(control).SelectedNode)
        ' The control's own key press steps once and reports no error.
        Dim castErrors = Function() Text.RegularExpressions.Regex.Matches(IO.File.ReadAllText(Logger.logFilename), "InvalidCastException").Count
        ' The log file is shared by all tests, so InvalidCastException lines are counted before
        ' and after rather than expected to be absent.
        Dim before = castErrors()
        ' The key goes to the control itself, not the tree, and must still step exactly once, from
        ' 1 to 2.
        Press(control, Keys.OemPeriod Or Keys.Shift)
        Assert.Same(Tree(control).HighlightedNodes(2), Tree(control).SelectedNode)
        Assert.Equal(before, castErrors())

        search.Text = "nothing like it"
        Press(search, Keys.Return)
        Assert.Equal("0", Field(Of Label)(control, "lblNumSearchResults").Text)
        ClickButton(Field(Of DLAlphaButton)(control, "btnSearchNavigateNext"))
        ' With no hits the label shows 0, and stepping either way must not throw.
        ClickButton(Field(Of DLAlphaButton)(control, "btnSearchNavigatePrev"))
        Close(control)
    End Sub

    <Fact>
    Public Sub ZoomStaysWithinBoundsAndIsRestored()
        Dim control = NewRepository()
        control.FillTree(True)
        Dim size = Tree(control).Font.Size
        control.ZoomIn()
        Assert.Equal(size + 1, Tree(control).Font.Size)
        Dim registry As New DLRegistry With {.AppName = "MainRepository"}
        ' Each ZoomIn adds one point and stores the size, as a whole number, under TreeFontSize.
        Assert.Equal(CInt(size + 1), registry.GetValue("TreeFontSize", 0, False))
        Close(control)

        control = NewRepository()
        ' A new control reads the stored size back.
        Assert.Equal(size + 1, Tree(control).Font.Size)
        For i = 1 To 20
            ClickButton(Field(Of DLAlphaButton)(control, "btnZoomIn"))
        Next
        ' Twenty steps each way stop at the bounds: 23 at the top and 8 at the bottom.
        Assert.Equal(23, Tree(control).Font.Size)
        For i = 1 To 20
            control.ZoomOut()
        Next
        Assert.Equal(8, Tree(control).Font.Size)
        ' The size is written back as a DWord so later tests do not start from the bound.
        registry.SetValue("TreeFontSize", 12, RegistryValueKind.DWord)
        Close(control)
    End Sub

    <Fact>
    Public Sub InstantGroupsShowStatusAndVersionAndSaveTheStatus()
        Dim control = NewRepository()
        Dim registry As New DLRegistry With {.AppName = "MainRepository"}
        ' NewRepository left instant groups off; turning them on before FillTree makes this fill
        ' build them.
        registry.SetValue("InstantGroups", "True")
        Try
            control.FillTree(True)
            ' The instant groups fill in the background, so the message loop is pumped for up to
            ' 60 seconds until By Status has children.
            Assert.True(Pump(Function() FindText(control, "By Status") IsNot Nothing AndAlso FindText(control, "By Status").Nodes.Count > 0, 60))
            Dim byStatus = FindText(control, "By Status")
            ' Both servers that reach the local server with the seeded login are Online; Offline
            ' and BadLogin fall under their own status nodes.
            Assert.Equal(2, byStatus.Nodes("Online").Nodes.Count)
            Tree(control).SelectedNode = byStatus.Nodes("Online").Nodes(0)
            ' A server chosen under an instant group is reported through selectedServer by its
            ' node text.
            Assert.Equal(Tree(control).SelectedNode.Text, control.selectedServer)
            Assert.Equal(Offline, byStatus.Nodes("Offline").Nodes(0).Text)
            Assert.Equal(BadLogin, byStatus.Nodes("Login Failed").Nodes(0).Text)
            Dim versions = FindText(control, "By Version/Edition").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToList()
            Assert.Contains("Unknown", versions)
            ' Servers that could not be read are grouped as "Unknown"; the reachable ones under
            ' their reported PostgreSQL version.
            Assert.Contains(versions, Function(v) v.StartsWith("PostgreSQL "))
            Dim rows = control.RepositoryItems.ServersInGroup("<All>").Rows.Cast(Of DataRow)
            ' The probe also writes each status back to the repository.
            Assert.Equal("Online", rows.Single(Function(r) r("ServerLogicalName").ToString() = Reachable)("LastConnectionStatus"))

            Dim late = control.ConnectionSettings.Clone()
            late.Server_Address = "127.0.0.3"
            late.Server_Port = 1
            control.RepositoryItems.ServerSave("Late", late, "", Guid.Empty, True, Date.MinValue, Nothing)
            Field(Of ToolStripMenuItem)(control, "mnuMain_RefreshInstantGroups").PerformClick()
            ' The refresh menu probes again; the new unreachable server joins Offline, making 2,
            ' and the tree still holds a single "Instant Grouping" root.
            Assert.True(Pump(Function() FindText(control, "By Status").Nodes("Offline").Nodes.Count = 2, 60))
            Assert.Equal(1, Tree(control).Nodes.Cast(Of TreeNode).Count(Function(n) n.Text = "Instant Grouping"))
            rows = control.RepositoryItems.ServersInGroup("<All>").Rows.Cast(Of DataRow)
            Assert.False(IsDBNull(rows.Single(Function(r) r("ServerLogicalName").ToString() = "Late")("LastConnectionStatus")))
            ' A server deleted after the status and version were read: the tree refills from them.
            control.RepositoryItems.serverDelete("Late")
            ' The version group is rebuilt from the statuses and versions already read, so it
            ' still holds a PostgreSQL entry after the server row is gone.
            Assert.Contains(FindText(control, "By Version/Edition").Nodes.Cast(Of TreeNode), Function(n) n.Text.StartsWith("PostgreSQL "))
        Finally
            ' Finally turns instant groups off again even when an assertion fails.
            registry.SetValue("InstantGroups", "False")
        End Try
        Close(control)
    End Sub

    <Fact>
    Public Sub StatusListenerTurnsServerIcons()
        Dim control = NewRepository()
        control.FillTree(True)
        Dim multiplier = control.getRepositoryAsSQLLibMultiplierObject(True, 5)
        ' Assigning the multiplier as SqlMultiListener makes the control update server icons from
        ' the status that ValidateConnectionStatus reports.
        control.SqlMultiListener = multiplier
        multiplier.ValidateConnectionStatus()
        Assert.True(Pump(Function() FindNode(control, Offline).ImageKey = "Server_Offline" AndAlso FindNode(control, Reachable).ImageKey = "Server_Online"))
        ' A failed login gets the same offline icon as an unreachable address.
        Assert.Equal("Server_Offline", FindNode(control, BadLogin).ImageKey)
        Close(control)
    End Sub

    <Fact>
    Public Sub DeployCreatesTheRepositoryWithProgress()
        Dim control = NewRepository()
        Dim admin As New SqlLib(Logger) With {.Settings = control.ConnectionSettings.Clone()}
        admin.Settings.Database = "postgres"
        ' The admin connection uses the postgres database because PostgreSQL cannot drop the
        ' database a session is connected to; deploy then starts from nothing.
        admin.ExecuteNonQuery("DROP DATABASE IF EXISTS ""DLRepository""")
        Dim progress As New List(Of Integer)
        AddHandler control.RepositoryItems.SQLExecutionProgress, Sub(item, total, percent) progress.Add(percent)
        Assert.True(control.DeployRepositoryDatabase(admin))
        ' Four steps of 25 each mean the deploy reported four items, with the last at 100.
        Assert.Equal({25, 50, 75, 100}, progress)
        Assert.Equal(100, Field(Of ProgressBar)(control, "pbProgress").Value)
        ' After deploying, the progress bar is left at 100 and its panel is hidden.
        Assert.False(Field(Of Panel)(control, "pProgressbarPanel").Visible)
        control.RepositoryItems.ServerSave("Fresh", control.ConnectionSettings, "", Guid.Empty, True, Date.MinValue, Nothing)
        control.FillTree(True)
        ' The new database is empty, so the one server saved afterwards is the first node under
        ' <All>.
        Assert.Equal("Fresh", FindNode(control, "<All>").Nodes(0).Text)
        Close(control)
    End Sub

    <Fact>
    Public Sub TitleCloseButtonRaisesClosed()
        Dim control = NewRepository()
        Dim closed = 0
        AddHandler control.Closed, Sub() closed += 1
        Dim title = Field(Of DLWindowTitle)(control, "DlWindowTitle1")
        ' A click on the title's close label raises Closed exactly once.
        Invoke(Field(Of Label)(title, "lblClose"), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
        Assert.Equal(1, closed)
        Close(control)
    End Sub

End Class
