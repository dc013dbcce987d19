Imports GalteZa
Imports UCRepository

''' <summary>Adding, editing, deleting and assigning, through the dialogs as a host opens them.</summary>
Public Class EditTests

    ''' <summary>
    ''' The host handlers below store each dialog they open here, so a test reaches the most recent
    ''' one; a later request replaces the field.
    ''' </summary>
    Private ServerDialog As UCRepositoryAddServer
    Private GroupDialog As ucRepositoryAddGroup

    ''' <summary>The host's part: each requested dialog opens in its own form.</summary>
    Private Function Hosted(Optional configure As Action(Of UCRepository.UCRepository) = Nothing) As UCRepository.UCRepository
        Dim control = NewRepository(configure)
        AddHandler control.RepositoryRequestAddEditServerWindow,
            Sub(enforceInsert, serverName, serverAddress, collection)
                ServerDialog = New UCRepositoryAddServer With {.RepositoryCollection = collection, .EditExistingServerName = serverName,
                                                              .EditExistingServerAddress = serverAddress, .enforceInsert = enforceInsert}
                Show(ServerDialog)
            End Sub
        AddHandler control.RepositoryRequestAddEditGroupWindow,
            Sub(groupName, collection)
                GroupDialog = New ucRepositoryAddGroup With {.RepositoryCollection = collection, .ExistingGroupname = groupName}
                Show(GroupDialog)
            End Sub
        control.FillTree(True)
        Return control
    End Function

    Private Shared Sub Show(dialog As UserControl)
        ' The form's client area takes the dialog's size, and Show is modeless, so the test
        ' carries on while the dialog is open.
        Dim host As New Form With {.ClientSize = dialog.Size}
        host.Controls.Add(dialog)
        host.Show()
    End Sub

    Private Shared Function AuthFields(dialog As UCRepositoryAddServer) As DLSQLAuthDialog
        ' The server dialog holds its connection fields in this embedded auth control.
        Return Field(Of DLSQLAuthDialog)(dialog, "DlsqlAuthDialog1")
    End Function

    <Fact>
    Public Sub AddServerSavesItAndTheTreeRefills()
        Dim control = Hosted()
        ClickButton(Field(Of DLAlphaButton)(control, "btnAddServer"))
        ' Add requests arrive with enforceInsert set; the edit request in a later test arrives
        ' with it clear.
        Assert.True(ServerDialog.enforceInsert)
        Dim fields = AuthFields(ServerDialog)
        Field(Of ComboBox)(fields, "cboServerName").Text = "127.0.0.1"
        Assert.Equal("127.0.0.1", Field(Of TextBox)(ServerDialog, "txtServerName").Text)
        Field(Of ComboBox)(fields, "cboServerType").SelectedItem = "PostgreSql"
        Field(Of ComboBox)(fields, "cboAuthentication").SelectedItem = "Authentication_SQL"
        Field(Of TextBox)(fields, "txtUsername").Text = "sa"
        Field(Of TextBox)(fields, "txtDatabase").Text = "postgres"
        Dim tested As New List(Of SqlLib.Connection_Status_Enum)
        AddHandler fields.ConnectionTestStatusChanged, Sub(status) tested.Add(status)
        ClickButton(Field(Of DLAlphaButton)(ServerDialog, "btnTestConnection"))
        ' Single also proves that the status event fired exactly once for one test click.
        Assert.Equal(SqlLib.Connection_Status_Enum.Connected, tested.Single())
        Field(Of TextBox)(fields, "txtUsername").Text = "dl_nologin"
        ClickButton(Field(Of DLAlphaButton)(ServerDialog, "btnTestConnection"))
        ' A user the server refuses gives a result starting with LoginFailed, matching that
        ' status.
        Assert.StartsWith("LoginFailed", Field(Of Label)(fields, "lblResult").Text)
        Field(Of TextBox)(fields, "txtUsername").Text = "sa"
        Field(Of TextBox)(ServerDialog, "txtServerName").Text = "Added"
        ClickButton(Field(Of DLAlphaButton)(ServerDialog, "btnSaveAndClose"))
        Assert.True(ServerDialog.IsDisposed)
        Assert.Equal("127.0.0.1", control.RepositoryItems.serverLoad(Nothing, Nothing, "Added").serverAddress)
        Assert.NotNull(FindNode(control, "Added", "<All>"))
        ' The repository starts with four servers, so the count label reads 5 after the add.
        Assert.Equal("5", Field(Of Label)(control, "lblStatsNumOfServers").Text)

        ' Alt+A on the tree requests a new add dialog; the field then holds that new, open dialog
        ' instead of the disposed one.
        Press(Tree(control), Keys.A Or Keys.Alt)
        Assert.False(ServerDialog.IsDisposed)
        Close(control)
    End Sub

    <Fact>
    Public Sub EmptyNameOrServerSavesNothing()
        Dim control = Hosted()
        Field(Of ToolStripMenuItem)(control, "ServerToolStripMenuItem").PerformClick()
        Field(Of TextBox)(ServerDialog, "txtServerName").Text = "No address"
        AnswerNextMessageBox(DialogResult.OK)
        ClickButton(Field(Of DLAlphaButton)(ServerDialog, "btnSaveAndClose"))
        Field(Of ComboBox)(AuthFields(ServerDialog), "cboServerName").Text = "10.1.1.1"
        Field(Of TextBox)(ServerDialog, "txtServerName").Text = ""
        AnswerNextMessageBox(DialogResult.OK)
        ClickButton(Field(Of DLAlphaButton)(ServerDialog, "btnSaveAndClose"))
        Assert.False(ServerDialog.IsDisposed)
        Assert.Equal(4, control.RepositoryItems.ServersInGroup("<All>").Rows.Count)
        Close(control)
    End Sub

    <Fact>
    Public Sub EditOpensTheStoredServerAndSavesChanges()
        Dim control = Hosted()
        SelectServer(control, ReachableByName)
        ' With a server selected, the edit button opens the dialog on the stored values, with
        ' enforceInsert clear.
        ClickButton(Field(Of DLAlphaButton)(control, "btnEditServer"))
        Assert.False(ServerDialog.enforceInsert)
        Dim fields = AuthFields(ServerDialog)
        Assert.Equal(ReachableByName, Field(Of TextBox)(ServerDialog, "txtServerName").Text)
        Assert.Equal({"localhost", "PostgreSql", "sa", "postgres"}, {Field(Of ComboBox)(fields, "cboServerName").Text,
            Field(Of ComboBox)(fields, "cboServerType").Text, Field(Of TextBox)(fields, "txtUsername").Text, Field(Of TextBox)(fields, "txtDatabase").Text})
        Field(Of TextBox)(ServerDialog, "txtServerComments").Text = "edited"
        ' The port is typed as text and saved as a number, which reads back as "5432".
        Field(Of TextBox)(fields, "txtPort").Text = "5432"
        ClickButton(Field(Of DLAlphaButton)(ServerDialog, "btnSaveAndClose"))
        Dim saved = control.RepositoryItems.serverLoad(Nothing, Nothing, ReachableByName)
        Assert.Equal({"edited", "5432"}, {saved.serverComments, saved.ServerPort.ToString()})
        ' There are still four servers, so saving an edit updated the row instead of adding one.
        Assert.Equal(4, control.RepositoryItems.ServersInGroup("<All>").Rows.Count)
        Close(control)
    End Sub

    <Fact>
    Public Sub AddSubgroupAndEditGroup()
        ' The group number display mode is set through configure, before Hosted fills the tree.
        Dim control = Hosted(Sub(c) c.GroupNumberDisplay = UCRepository.UCRepository.GroupNumberDisplayEnum.DisplayTextNumber)
        control.RepositoryItems.groupSave("Parent", Guid.Empty, Nothing, 0)
        ClickButton(Field(Of DLAlphaButton)(control, "btnAddGroup"))
        Dim parents = Field(Of ComboBox)(GroupDialog, "cboGroups")
        ' The parent list starts with an empty entry for no parent, followed by the existing
        ' groups.
        Assert.Equal({"", "Parent"}, parents.Items.Cast(Of Object).Select(Function(i) i.ToString()))
        Field(Of TextBox)(GroupDialog, "txtGroupName").Text = "Child"
        parents.SelectedItem = "Parent"
        ClickButton(Field(Of DLAlphaButton)(GroupDialog, "btnSaveAndClose"))
        Assert.True(GroupDialog.IsDisposed)
        Assert.NotNull(FindNode(control, "Child", "Parent"))

        Tree(control).SelectedNode = FindNode(control, "Child")
        ' The same edit button opens the group dialog when a group node is selected.
        ClickButton(Field(Of DLAlphaButton)(control, "btnEditServer"))
        Assert.Equal("Child", Field(Of TextBox)(GroupDialog, "txtGroupName").Text)
        Assert.Equal("Parent", Field(Of ComboBox)(GroupDialog, "cboGroups").Text)
        Field(Of TextBox)(GroupDialog, "txtGroupName").Text = "Renamed"
        ' Enter in the name field saves as the save button does. The renamed group stays under
        ' Parent, and the store still holds two groups, so the rename updated rather than
        ' inserted.
        Press(Field(Of TextBox)(GroupDialog, "txtGroupName"), Keys.Enter)
        Assert.NotNull(FindNode(control, "Renamed", "Parent"))
        Assert.Equal(2, control.RepositoryItems.groupsLoadAll().Rows.Count)

        Press(Tree(control), Keys.G Or Keys.Alt)
        Assert.False(GroupDialog.IsDisposed)
        ' Clearing the field lets the next assertion prove that the menu item raised a fresh group
        ' request.
        GroupDialog = Nothing
        Field(Of ToolStripMenuItem)(control, "GroupToolStripMenuItem").PerformClick()
        Assert.NotNull(GroupDialog)
        Close(control)
    End Sub

    <Fact>
    Public Sub DeleteAsksThenRemovesServerOrGroup()
        Dim control = Hosted()
        control.RepositoryItems.groupSave("Team", Guid.Empty, Nothing, 0)
        control.FillTree(True)
        SelectServer(control, Offline)
        ' Answering No keeps the server; the menu item then deletes it on Yes, leaving three
        ' servers.
        AnswerNextMessageBox(DialogResult.No)
        ClickButton(Field(Of DLAlphaButton)(control, "btnDelete"))
        Assert.NotNull(FindNode(control, Offline))
        AnswerNextMessageBox(DialogResult.Yes)
        Field(Of ToolStripMenuItem)(control, "DeleteServerToolStripMenuItem").PerformClick()
        Assert.Null(FindNode(control, Offline))
        Assert.Equal("3", Field(Of Label)(control, "lblStatsNumOfServers").Text)
        Assert.Equal(3, control.RepositoryItems.ServersInGroup("<All>").Rows.Count)

        Tree(control).SelectedNode = FindNode(control, "Team")
        ' The tree is focused before Delete is pressed. The Yes answer removes the group from both
        ' the tree and the store.
        Tree(control).Focus()
        AnswerNextMessageBox(DialogResult.Yes)
        Press(Tree(control), Keys.Delete)
        Assert.Null(FindNode(control, "Team"))
        Assert.Equal(0, control.RepositoryItems.groupsLoadAll().Rows.Count)
        Close(control)
    End Sub

    <Fact>
    Public Sub AssignAndUnassignFromTheContextMenu()
        Dim control = Hosted()
        control.RepositoryItems.groupSave("Team", Guid.Empty, Nothing, 0)
        control.FillTree(True)
        SelectServer(control, Reachable)
        ' The submenu lists the groups as items. Team is the only one here, and clicking it
        ' assigns the selected server.
        Dim groups = Field(Of ToolStripMenuItem)(control, "mnuAssignServerToGroup").DropDownItems
        Assert.Equal({"Team"}, groups.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        groups(0).PerformClick()
        Dim assigned = FindNode(control, Reachable, "Team")
        Assert.NotNull(assigned)
        Tree(control).SelectedNode = assigned
        ' Unassigning from the Team node returns the server, so all four servers are again under
        ' <Unassigned>.
        Field(Of ToolStripMenuItem)(control, "mnuUnassignServerFromGroup").PerformClick()
        Assert.Null(FindNode(control, Reachable, "Team"))
        Assert.Equal(4, control.RepositoryItems.ServersInGroup("<Unassigned>").Rows.Count)
        Close(control)
    End Sub

End Class
