Imports GalteZa.Interfaces.DLGlobalInterfaces
Imports UCRepository

''' <summary>Selecting one or several servers, /connect arguments and the calls for hosts.</summary>
Public Class SelectionTests

    <Fact>
    Public Sub DoubleClickEnterMenuAndOkSelectOneServer()
        ' EnterActsAsDoubleClick makes Enter in the tree select the node as a double click does.
        Dim control = NewRepository(Sub(c) c.EnterActsAsDoubleClick = True)
        control.FillTree(True)
        Dim selected As New List(Of String)
        Dim closed = 0
        ' Each single selection is recorded as name@address, so the final check shows that every
        ' route picked the same server.
        AddHandler control.RepositoryItemSelected, Sub(kind, server, group) selected.Add(server.serverLogicalname & "@" & server.serverAddress)
        AddHandler control.Closed, Sub() closed += 1
        ' SelectServer also raises the node click, which the double click, Enter and menu item
        ' below all act on.
        SelectServer(control, Reachable)
        Invoke(Tree(control), "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(1, selected.Count)
        Press(Tree(control), Keys.Enter)
        Assert.Equal(2, selected.Count)
        Field(Of ToolStripMenuItem)(control, "cMenu_Server").PerformClick()
        Assert.Equal(3, selected.Count)
        ' Double click, Enter and the context menu each raise one selection, and none of them
        ' closes the control.
        Assert.Equal(0, closed)
        ClickButton(Field(Of DLAlphaButton)(control, "btnSelectOK"))
        Assert.Equal(Enumerable.Repeat(Reachable & "@127.0.0.1", 4), selected)
        ' OK raises a fourth, identical selection and then Closed, once each.
        Assert.Equal(1, closed)

        Tree(control).SelectedNode = FindNode(control, "<All>")
        Invoke(Tree(control), "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(FindNode(control, "<All>"), MouseButtons.Left, 1, 0, 0))
        Invoke(Tree(control), "OnDoubleClick", EventArgs.Empty)
        ' With the <All> group node selected, double click and OK raise no server selection and no
        ' second Closed: the counts stay at 4 and 1.
        ClickButton(Field(Of DLAlphaButton)(control, "btnSelectOK"))
        Assert.Equal(4, selected.Count)
        Assert.Equal(1, closed)
        Close(control)
    End Sub

    <Fact>
    Public Sub CheckedServersAndGroupsAreSelectedTogether()
        Dim control = NewRepository()
        control.RepositoryItems.groupSave("Team", Guid.Empty, Nothing, 0)
        control.RepositoryItems.serverGroupAssign(Offline, "Team")
        control.RepositoryItems.serverGroupAssign(BadLogin, "Team")
        control.FillTree(True)
        Dim lists As New List(Of String)
        AddHandler control.RepositoryItemsSelected, Sub(kind, servers) lists.Add(String.Join(",", servers.Select(Function(s) s.serverLogicalname)))
        ' The menu item switches to multiple selection; OK stays disabled until a node is checked.
        Field(Of ToolStripMenuItem)(control, "SwitchToMultipleSelectionToolStripMenuItem").PerformClick()
        Assert.True(control.MultipleSelection)
        Dim ok = Field(Of DLAlphaButton)(control, "btnSelectOK")
        Assert.False(ok.Enabled)
        Check(control, FindNode(control, Reachable, "<All>"), True)
        Check(control, FindNode(control, "Team"), True)
        ' Checking a group node checks its server children too, so Offline under Team is ticked
        ' without being clicked.
        Assert.True(FindNode(control, Offline, "Team").Checked)
        Assert.True(ok.Enabled)
        ClickButton(ok)
        ' OK raises one list event holding each checked server once: the directly checked server
        ' first, then Team's two servers in this order.
        Assert.Equal({Reachable & "," & BadLogin & "," & Offline}, lists)

        control.InstantServerSelection = True
        Check(control, FindNode(control, "Team"), False)
        ' With instant selection on, unchecking Team raises a new list at once, with no OK, and
        ' only Reachable is left in it.
        Assert.Equal(Reachable, lists.Last())
        Close(control)
    End Sub

    <Fact>
    Public Sub ConnectArgumentFindsTheServer()
        Dim control = NewRepository()
        Dim id = control.RepositoryItems.serverLoad(Nothing, Nothing, ReachableByName).serverGuid
        ' The argument list is scanned for "/connect:{guid}" and other arguments are skipped; an
        ' unknown guid, text that is not a guid, or no /connect argument at all gives Nothing.
        Assert.Equal(ReachableByName, control.ServerLoadFromCommandLineArgs({"/other", "/connect:{" & id.ToString() & "}"}).serverLogicalname)
        Assert.Null(control.ServerLoadFromCommandLineArgs({"/connect:{" & Guid.NewGuid().ToString() & "}"}))
        Assert.Null(control.ServerLoadFromCommandLineArgs({"/connect:not-a-guid"}))
        Assert.Null(control.ServerLoadFromCommandLineArgs({"/other"}))
        Close(control)
    End Sub

    <Fact>
    Public Sub CallsForHosts()
        Dim control = NewRepository()
        control.FillTree(True)
        control.FocusOnServer(ReachableByName, False)
        Assert.Equal(ReachableByName, Tree(control).SelectedNode.Text)
        ' The host calls all read the node that FocusOnServer selected: its settings, its guid
        ' and, by name, its details.
        Assert.Equal("localhost", control.getSelectedServerAsSqlLib().Settings.Server_Address)
        Assert.Equal(control.RepositoryItems.serverLoad(Nothing, Nothing, ReachableByName).serverGuid, control.getSelectedServerId())
        Assert.Equal("localhost", control.selectedServerDetails(ReachableByName).serverAddress)

        control.MultipleSelection = True
        Check(control, FindNode(control, Reachable, "<All>"), True)
        ' Only checked servers are included; the 3 comes back as each connection's QueryTimeout,
        ' while the database stays the one saved for the server.
        Dim selected = control.getSelectedServersAsSQLLibMultiplierObject(True, 3)
        Assert.Equal({"127.0.0.1"}, selected.SQLLibCollection.Select(Function(s) s.Settings.Server_Address))
        Assert.Equal({"postgres", "3"}, {selected.SQLLibCollection(0).Settings.Database, selected.SQLLibCollection(0).Settings.QueryTimeout.ToString()})
        ' The whole-repository multiplier takes all four servers whatever is checked.
        Assert.Equal(4, control.getRepositoryAsSQLLibMultiplierObject().SQLLibCollection.Count)
        control.RequestTermination()
        ' After RequestTermination the loader thread field is Nothing.
        Assert.Null(Field(Of Object)(control, "Thread_DTLoader"))
        Close(control)
    End Sub

End Class
