' Handles selection, context-menu actions, settings loading and background filling of database
' objects for the repository tree control, as one part of the UCRepository class. Selected tree
' nodes drive selectedDatabase and selectedGroup and the properties handler, which raises one
' info-request event per object type. In multiple-selection mode, check changes keep the
' selectedServers list current, and that list feeds OK-button enabling and
' ReportBackSelectedServers. Five BackgroundWorkers share FillDatabaseObjects: DoWork claims and
' fills entries, and RunWorkerCompleted builds tree nodes from the filled entries and removes
' them. Registry settings are read through Reg, so _InitReg runs before any value is read.
Imports GalteZa
Imports GalteZa.Interfaces

Partial Public Class UCRepository
    Inherits UserControl

    ''' <summary>
    ''' The value comes from GetSelectedItemByImageKeyRecursive, given the current selected node and
    ''' the image key "database". selectedGroup below does the same with the key "Group".
    ''' </summary>
    Public ReadOnly Property selectedDatabase As String
        Get
            Return GetSelectedItemByImageKeyRecursive(TreeView1.SelectedNode, "database")
        End Get
    End Property
    Public ReadOnly Property selectedGroup As String
        Get
            Return GetSelectedItemByImageKeyRecursive(TreeView1.SelectedNode, "Group")
        End Get
    End Property


    ''' <summary>
    ''' The getter and setter only read and replace the cMenu_Tree field.
    ''' </summary>
    Public Property TreeContextMenu As ContextMenuStrip
        Get
            Return cMenu_Tree
        End Get
        Set(value As ContextMenuStrip)
            cMenu_Tree = value
        End Set
    End Property

    Private Sub CopyConnectionStringToClipboardToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyConnectionStringToClipboardToolStripMenuItem.Click
        ' Clipboard.SetText rejects an empty string, so a blank connection string returns before
        ' the call.
        Dim ConnectionStr As String = getServerConnectionString()
        If ConnectionStr = "" Then
            Exit Sub
        End If
        Clipboard.SetText(ConnectionStr)
    End Sub

    Private Sub mnuMain_RefreshInstantGroups_Click(sender As Object, e As EventArgs) Handles mnuMain_RefreshInstantGroups.Click
        ' The menu reads the status and version again, so the tables are dropped first.
        DT_ServersByStatus = Nothing
        DT_ServersByVersion = Nothing
        _handleInstantGroups()
    End Sub

    Private Sub ExpandToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExpandToolStripMenuItem.Click
        ExpandDatabaseObjectsAsync()
    End Sub

    ''' <summary>
    ''' Each outer round visits every worker and sleeps 20 ms for each busy one. With five busy
    ''' workers and the default maxLoops of 1000000, the wait can last 1000001 × 5 × 20 ms, roughly
    ''' 28 hours, before it gives up.
    ''' </summary>
    Private Sub WaitForWorkerToFinish(workerPool() As System.ComponentModel.BackgroundWorker, Optional maxLoops As Long = 1000000)
        ' Application.DoEvents keeps the UI pumping while the workers run, so other event handlers
        ' can run in the middle of this wait. It ends as soon as any worker of the pool is idle.
        For v = 0 To maxLoops
            For Each thread In workerPool
                ' A Nothing entry takes the Else branch, so it is waited on like a busy worker and
                ' never ends the wait.
                If thread IsNot Nothing AndAlso thread.IsBusy = False Then
                    Exit Sub
                Else
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Five workers share this handler and walk the same FillDatabaseObjects list. RunStatus 0
    ''' marks an entry not yet filled, 3 one that a worker is filling, 1 a successful
    ''' FillObjectList and 2 a failed one. The list is read and written under its own lock.
    ''' </summary>
    Private Sub bgGetDatabaseObjects_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgGetDatabaseObjects.DoWork,
        bgGetDatabaseObjects2.DoWork,
        bgGetDatabaseObjects3.DoWork,
        bgGetDatabaseObjects4.DoWork,
        bgGetDatabaseObjects5.DoWork
        ' When expansion is off, the worker does nothing. The completion handler still runs and
        ' still moves entries that are already at status 1 into the tree.
        If Not _AllowExpandDatabases Then Exit Sub
        ' The bound is read once, when the loop starts. An index that has since dropped out of the
        ' list throws inside the Try, which logs a warning and moves on to the next i.
        For i = 0 To FillDatabaseObjects.Count - 1
            Try
                Dim run As FillDatabaseObjectsStruct
                Dim taken As FillDatabaseObjectsStruct
                SyncLock FillDatabaseObjects
                    run = FillDatabaseObjects(i)
                    taken = run
                    taken.RunStatus = 3
                    ' The entry is taken before the fill, so no other worker fills it too.
                    If run.RunStatus = 0 Then FillDatabaseObjects(i) = taken
                End SyncLock
                If run.RunStatus = 0 Then
                    ' The settings and the slow FillObjectList call run outside the lock, so the
                    ' other workers can still claim entries while this one fills.
                    run.sqlObjects.TreeFillStyle = DatabaseObjectsTreeFillStyle
                    run.sqlObjects.AllDatabases = True
                    run.sqlObjects.TreeImageList = TreeView1.ImageList
                    If run.sqlObjects.FillObjectList Then
                        run.RunStatus = 1
                    Else
                        run.RunStatus = 2
                    End If
                    ' The changed RunStatus only takes effect once the entry is stored back where
                    ' it stands now, since the completion handler may have removed entries before it.
                    SyncLock FillDatabaseObjects
                        FillDatabaseObjects(FillDatabaseObjects.IndexOf(taken)) = run
                    End SyncLock
                End If
            Catch ex As Exception
                ' An entry whose fill throws is never written back, so it stays at status 3 and no
                ' worker picks it up again in this pass.
                ReportError(ex, "bgGetDatabaseObjects_DoWork", DLLogger.LogSeverity_Enum.Warning)

            End Try
        Next
    End Sub

    ''' <summary>
    ''' All five workers are wired here. BackgroundWorker raises RunWorkerCompleted on the thread
    ''' that started it, so PopulateTreeView can touch TreeView1 directly.
    ''' </summary>
    Private Sub bgGetDatabaseObjects_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgGetDatabaseObjects.RunWorkerCompleted,
        bgGetDatabaseObjects2.RunWorkerCompleted,
        bgGetDatabaseObjects3.RunWorkerCompleted,
        bgGetDatabaseObjects4.RunWorkerCompleted,
        bgGetDatabaseObjects5.RunWorkerCompleted

        ' The lock is held while PopulateTreeView runs, so any worker that is still running waits
        ' at its own SyncLock until the tree is built.
        SyncLock FillDatabaseObjects
        For i = 0 To FillDatabaseObjects.Count - 1
            ' Removals shrink the list, but the For bound was fixed at the start, so the indexes
            ' past the new end are skipped here.
            If i < FillDatabaseObjects.Count Then


                Dim run As FillDatabaseObjectsStruct = FillDatabaseObjects(i)
                If run.RunStatus = 1 Then
                    run.sqlObjects.PopulateTreeView(TreeView1, run.DesiredTreeNode, False)
                    ' Only entries with RunStatus 1 leave the list. Entries with status 0, 2 or
                    ' 3 stay, and a later run can see them again.
                    FillDatabaseObjects.Remove(run)
                    ' Stepping back keeps i on the entry that slid into the removed slot. With
                    ' [A(1), B(1), C(0)], i=0 removes A, i=0 then removes B, i=0 keeps C, and i=1
                    ' and i=2 fail the Count check.
                    i -= 1
                End If
            End If
        Next
        End SyncLock

    End Sub

    ''' <summary>
    ''' SetSelectedItemPath runs first so that _SelectedObject reflects the clicked node. An object
    ''' type outside the five branches raises no event, and with no selected node nothing happens.
    ''' </summary>
    Private Sub _handlePropertiesClick()
        If TreeView1.SelectedNode IsNot Nothing Then
            SetSelectedItemPath(TreeView1.SelectedNode)
            If _SelectedObject.SelectedObjectType = RepositoryObjectType.RepositoryObjectTypeServer Then
                RaiseEvent RepositoryRequestServerInfo(selectedServer, RepositoryItems)
            ElseIf _SelectedObject.SelectedObjectType = RepositoryObjectType.RepositoryObjectTypeDatabase Then
                RaiseEvent RepositoryRequestDatabaseInfo(getSelectedServerAsSqlLib(), selectedDatabase, RepositoryItems)
            ElseIf _SelectedObject.SelectedObjectType = RepositoryObjectType.RepositoryObjectTypeGroup Then
                RaiseEvent RepositoryRequestGroupInfo(selectedGroup, RepositoryItems)
            ElseIf _SelectedObject.SelectedObjectType = RepositoryObjectType.RepositoryObjectTypeTable Then
                RaiseEvent RepositoryRequestTableInfo(getSelectedServerAsSqlLib(), selectedDatabase, selectedTable, RepositoryItems)
            ElseIf _SelectedObject.SelectedObjectType = RepositoryObjectType.RepositoryObjectTypeCode Then
                RaiseEvent RepositoryRequestStoredProcFuncInfo(getSelectedServerAsSqlLib(), selectedDatabase, selectedStoredProcedureOrFunction, RepositoryItems)
            End If

        End If
    End Sub

    Private Sub mnuObjectProperties_Click(sender As Object, e As EventArgs) Handles mnuObjectProperties.Click
        _handlePropertiesClick()
    End Sub

    ''' <summary>
    ''' Each cMenu_Connect handler passes its own product value and Nothing to
    ''' ConnectSelectedServer_GalteZaProduct.
    ''' </summary>
    Private Sub cMenu_Connect_SqlTableZip_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_SqlTableZip.Click
        ConnectSelectedServer_GalteZaProduct(GalteZa.Common.DLProductInfo.ProductsEnum.DLSqlTableZip, Nothing)
    End Sub

    Private Sub _okEnableDisable()
        ' Creating an empty list here lets Count be read below without a null check.
        If selectedServers Is Nothing Then selectedServers = New List(Of String)
        ' Multiple mode needs at least one checked server, while single mode needs a non-empty
        ' selectedServer. And and Or do not short-circuit, so both sides are evaluated whatever
        ' the mode.
        If (MultipleSelection And selectedServers.Count > 0) Or (MultipleSelection = False And selectedServer <> "") Then
            btnSelectOK.Enabled = True
        Else
            btnSelectOK.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Copies the group's checked state down to every server and subgroup node beneath it,
    ''' recursing through nested groups. Checked servers are added by their Text, with no
    ''' duplicates, and unchecked ones are removed.
    ''' </summary>
    Private Sub _markAllServersUnderGroup(GroupNode As TreeNode)
        Try
            For Each item In GroupNode.Nodes
                ' Contains also matches the keys Server_Online, Server_Offline and
                ' Server_Executing that the query listener assigns.
                If item.ImageKey.Contains("Server") Then
                    ' A Checked value set from code arrives at AfterCheck as
                    ' TreeViewAction.Unknown. TreeView1_AfterCheck ignores that action, so
                    ' children changed here don't re-enter _HandleTreeClick.
                    item.Checked = GroupNode.Checked
                    If GroupNode.Checked Then
                        If Not selectedServers.Exists(Function(p) p = item.Text) Then selectedServers.Add(item.Text)
                    Else
                        selectedServers.Remove(item.Text)
                    End If
                ElseIf item.ImageKey.Contains("Group") Then
                    item.Checked = GroupNode.Checked
                    _markAllServersUnderGroup(item)
                End If
            Next
        Catch ex As Exception
            ReportError(ex)
        End Try
    End Sub

    Private Sub _HandleTreeClick(eNode As TreeNode)
        Try


            If MultipleSelection Then
                If selectedServers Is Nothing Then selectedServers = New List(Of String)
                If eNode.ImageKey.Contains("Server") Then
                    If eNode.Checked Then
                        If Not selectedServers.Exists(Function(p) p = eNode.Text) Then selectedServers.Add(eNode.Text)
                    Else
                        selectedServers.Remove(eNode.Text)
                    End If
                ElseIf eNode.ImageKey.Contains("Group") Then
                    _markAllServersUnderGroup(eNode)
                    If AutoExpandAfterGroupCheck Then
                        If eNode.Checked AndAlso eNode.FirstNode IsNot Nothing Then
                            ' Making the first child visible expands the checked group, so its
                            ' servers show at once.
                            eNode.FirstNode.EnsureVisible()

                        End If
                    End If
                End If


            End If

            ' With instant selection, the whole list is reported on every check change instead of
            ' waiting for OK.
            If InstantServerSelection = True Then
                ReportBackSelectedServers()
            End If
            _okEnableDisable()
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub

    Private Sub _setSize()
        Try
            Dim tPt As Point = btnMore.Location
            ' The four buttons line up leftward from the right edge, each one btnMore.Width apart,
            ' and keep btnMore's Y. With Width 400 and a button width of 30, the X values are 360,
            ' 330, 300 and 270.
            tPt.X = Me.Width - btnMore.Width - 10
            btnMore.Location = tPt
            tPt.X -= btnMore.Width
            btnRefresh.Location = tPt
            tPt.X -= btnMore.Width
            btnDelete.Location = tPt
            tPt.X -= btnMore.Width
            btnEditServer.Location = tPt
        Catch ex As Exception
            ReportError(ex)
        End Try


    End Sub


    Private Sub TreeView1_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        _okEnableDisable()
    End Sub

    Private Sub btnSelectOK_ButtonClick(sender As Object, e As MouseEventArgs) Handles btnSelectOK.ButtonClick
        ' Passing False makes multiple mode report the checked list before Closed is raised.
        ConnectToSelectedItems(sender, e, False)
        RaiseEvent Closed()
    End Sub

    Private Sub SwitchToMultipleSelectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SwitchToMultipleSelectionToolStripMenuItem.Click
        ' Only flips the flag. The checked list and the OK button are left as they are.
        MultipleSelection = Not MultipleSelection
    End Sub

    Private Sub UCRepository_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        _setSize()
    End Sub

    Private Sub cMenu_Connect_ClipTable_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_ClipTable.Click
        ConnectSelectedServer_GalteZaProduct(GalteZa.Common.DLProductInfo.ProductsEnum.DLSqlTableClip, Nothing)
    End Sub

    Private Sub cMenu_Connect_DatabaseFileExplorer_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_DatabaseFileExplorer.Click
        ConnectSelectedServer_GalteZaProduct(GalteZa.Common.DLProductInfo.ProductsEnum.DLFileExplorer, Nothing)
    End Sub

    Private Sub cMenu_Connect_LogTableViewer_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_LogTableViewer.Click
        ConnectSelectedServer_GalteZaProduct(GalteZa.Common.DLProductInfo.ProductsEnum.DLLogTableViewer, Nothing)
    End Sub

    Private Sub _SqlMultiListener_ServerQueryExecutionResult(ByVal QueryExecutionResult As GalteZa.SqlLib.QueryExecutionResultEnum, ServerDetails As GalteZa.SQLLibConnectionSettings, QueryText As String, ExtraInfo As String) Handles _SqlMultiListener.ServerQueryExecutionResult

        Try
            ' Results can arrive off the UI thread. BeginInvoke re-posts this same call to the UI
            ' thread and returns without waiting.
            If TreeView1.InvokeRequired Then
                ' Invoke the same method on the UI thread
                TreeView1.BeginInvoke(Sub() _SqlMultiListener_ServerQueryExecutionResult(QueryExecutionResult, ServerDetails, QueryText, ExtraInfo))

            Else
                Dim NewImage As String = ""
                If QueryExecutionResult = SqlLib.QueryExecutionResultEnum.QueryExecuting Then
                    NewImage = "Server_Executing"
                ElseIf QueryExecutionResult = SqlLib.QueryExecutionResultEnum.PingSuccess Then
                    NewImage = "Server_Online"
                ElseIf QueryExecutionResult = SqlLib.QueryExecutionResultEnum.PingFail Then
                    NewImage = "Server_Offline"
                Else
                    NewImage = "Server"
                End If

                Dim foundNodes As List(Of System.Windows.Forms.TreeNode)
                ' Nodes are matched by the server's address. Only nodes whose image key contains
                ' "Server" are changed, so group nodes with the same text keep their image.
                foundNodes = TreeView1.FindAll(ServerDetails.Server_Address, False, True, True, True, Nothing, False, False, False, False, False, False, False, True, 0)
                For Each foundNode In foundNodes
                    If foundNode.ImageKey.Contains("Server") Then
                        foundNode.ImageKey = NewImage
                        foundNode.SelectedImageKey = NewImage
                    End If
                Next

            End If

        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub
    Private Sub ApplyThemeColors()
        ' The two theme colors are swapped between the title gradient and the main-panel gradient.
        DlWindowTitle1.GradientLowColor = _ThemeColor2
        DlWindowTitle1.GradientHighColor = _ThemeColor1
        gMainPanel.GradientLowColor = _ThemeColor1
        gMainPanel.GradientHighColor = _ThemeColor2
        btnZoomIn.BackColor = _ThemeColor1
        btnZoomOut.BackColor = _ThemeColor1
        pLowerStats.BackColor = _ThemeColor1
        btnAddGroup.BackColor = _ThemeColor2
        btnAddServer.BackColor = _ThemeColor2

    End Sub
    Private Sub WriteToLog(sText As String, Optional Severity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.Debug_Only, Optional MessageSource As String = "")
        ' Without a logger, the message is dropped.
        If PW.myLogger IsNot Nothing Then
            PW.WriteDebug(sText, MessageSource, Severity)
        End If
    End Sub
    Private Sub ReportError(ex As Exception, Optional sName As String = "", Optional overrideDefaultSeverity As DLLogger.LogSeverity_Enum = DLLogger.LogSeverity_Enum.Error_Normal,
                            Optional includeMsgBox As Boolean = False, Optional extraInfo As String = Nothing)
        ' Without PW, the error is dropped with no message box, whatever includeMsgBox says.
        If PW IsNot Nothing Then
            PW.ReportError(ex, sName, overrideDefaultSeverity, includeMsgBox, extraInfo, False)
        End If

    End Sub

    Private Sub _InitReg()
        Try
            ' Reg is created once and reused. The logger is attached only when one exists, and
            ' AppName is set again on every call.
            If Reg Is Nothing Then Reg = New DLRegistry
            With Reg
                If PW IsNot Nothing AndAlso PW.myLogger IsNot Nothing Then
                    .LoggerObject = PW.myLogger
                End If


                .AppName = "MainRepository"
            End With
        Catch ex As Exception
            ReportError(ex)
        End Try

    End Sub
    Public Function loadSettingsFromReg() As SQLLibConnectionSettings
        ' _InitReg runs first because every value below is read through Reg.
        _InitReg()

        If _RepositoryItems Is Nothing Then
            ConnectionSettings = InitDefaultRepositorySQLConnection()
        End If
        With _RepositoryItems.Connection.Settings
            Try


                .Server_Address = Reg.GetValue("Server_Address", Nothing, False)
                Dim tempAuth As String = Reg.GetValue("Authentication_Type", SQLLibConnectionSettings.Authentication_Type_Enum.Windows_Credentials, True)
                ' If the stored text doesn't parse, TryParse writes the enum's default value into
                ' Authentication_Type.
                [Enum].TryParse(tempAuth, .Authentication_Type)
                .Username = Reg.GetValue("Username", "sa", True)
                .Password = Reg.GetValue("Password", "", True)
                .Database = Reg.GetValue("Database", "DLRepository", True)


                EnableInstantGroups = Reg.GetValue("InstantGroups", "True", True)
            Catch ex As Exception
                ReportError(ex)
            End Try
        End With
        Return _RepositoryItems.Connection.Settings
    End Function
    Private Function LoadDataTables(Optional forceReload As Boolean = False) As Boolean
        Dim myResult As Boolean = True

        Try
            ' Data is loaded only on the first call or when forced. Otherwise myResult stays True
            ' and DTIsReady stays True.
            If DTIsReady = False Or forceReload = True Then
                myResult = _RepositoryItems.Load
                DT = _RepositoryItems.Item(GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum.Servers)
                DT_Groups = _RepositoryItems.Item(GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum.Groups)
            End If
            DTIsReady = myResult

        Catch ex As Exception
            ' An exception skips the DTIsReady update, so the flag keeps its previous value while
            ' False is returned.
            ReportError(ex, "LoadDataTables")
            myResult = False
        End Try
        Return myResult

    End Function

    Private Sub UCRepository_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
    End Sub

    Private Sub _confirmDeleteServer()
        Dim thisServer As String = selectedServer
        If thisServer = "" Then Exit Sub
        If MsgBox("Delete " & thisServer & "?", MsgBoxStyle.YesNo) <> vbYes Then Exit Sub
        ' The tree node is removed and the count refreshed only when the repository delete reports
        ' success.
        If _RepositoryItems.serverDelete(thisServer) Then
            TreeView1.RemoveAllByName(thisServer)
            updateNumberOfServersLowerStats()
        End If
    End Sub

    Private Sub updateNumberOfServersLowerStats()
        lblStatsNumOfServers.Text = RepositoryItems.ServersInGroup("<All>").Rows.Count
        If RepositoryItems.ServersInGroup("<All>").Rows.Count = 0 Then
            ' This method only ever turns the flash on, when the "<All>" group holds no rows.
            btnAddServer.FlashAlphaAnimation = True
        End If
    End Sub


    Private Sub _confirmDeleteGroup()
        Dim thisGroup As String = selectedGroup
        If thisGroup = "" Then Exit Sub
        If MsgBox("Delete " & thisGroup & "?", MsgBoxStyle.YesNo) <> vbYes Then Exit Sub
        If _RepositoryItems.groupDelete(thisGroup, Nothing) Then
            TreeView1.RemoveAllByName(thisGroup)
        End If
    End Sub

    Private Sub ReportBackSelectedServers()
        Dim newList As New List(Of DLGlobalInterfaces.IRepositoryServer)
        ' Each checked name is mapped through selectedServerDetails, in list order.
        For Each item In selectedServers
            newList.Add(selectedServerDetails(item))
        Next
        RaiseEvent RepositoryItemsSelected(GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum.Servers, newList)
    End Sub

    Private Sub ConnectToSelectedItems(sender As Object, e As EventArgs, IsDoubleClick As Boolean)
        If MultipleSelection = False Then
            ' Single mode raises the event for selectedServer on both OK and double-click.
            RaiseEvent RepositoryItemSelected(GalteZaRepository.Repository.DLRepositoryCollection.RepositoryType_Enum.Servers, selectedServerDetails(selectedServer), Nothing)

        Else
            ' In multiple mode, a double-click reports nothing, so only OK sends the list.
            If Not IsDoubleClick Then ReportBackSelectedServers()

        End If

    End Sub
    Private Sub TreeView1_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles TreeView1.AfterCheck
        ' Only user actions are handled, which keeps the programmatic checks from
        ' _markAllServersUnderGroup out of _HandleTreeClick.
        If e.Action = TreeViewAction.ByKeyboard Or e.Action = TreeViewAction.ByMouse Then
            _HandleTreeClick(e.Node)
        End If
    End Sub

    Private Sub TreeView1_DoubleClick(sender As Object, e As EventArgs) Handles TreeView1.DoubleClick
        If String.IsNullOrWhiteSpace(selectedServer) Then
            Exit Sub
        Else
            ConnectToSelectedItems(sender, e, True)

        End If
    End Sub


    Private Sub Thread_DTLoader_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Thread_DTLoader.DoWork
        ' The load result is discarded here and survives only through DTIsReady.
        If AsyncLoad = True Then
            LoadDataTables()
        End If
    End Sub

    Private Sub FindAndMark(ByVal NodeName As String, ByVal NodeImageKey As String)
        If Me.InvokeRequired Then
            ' Invoke blocks the calling thread until the UI thread has run the method.
            Me.Invoke(New _FindAndMarkDelegate(AddressOf FindAndMark), New [Object]() {NodeName, NodeImageKey})
        Else
            Try
                ' Nodes.Find matches on each node's Name, not its Text, and with True it searches
                ' every level of the tree.
                For Each itm As TreeNode In TreeView1.Nodes.Find(NodeName, True)
                    itm.ImageKey = NodeImageKey
                    itm.SelectedImageKey = NodeImageKey
                Next
            Catch ex As Exception
                ReportError(ex, "FindAndMark")
            End Try
        End If
    End Sub
End Class
