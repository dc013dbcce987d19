' Part of the repository user control that handles the server tree's automatic groups, the
' launching of outside tools for the selected server, and the queuing of database-object loading.
' Two background workers gather server statuses and versions. Each one's completion handler sets
' its own flag, and whichever finishes second triggers ApplyInstantGroupsToTree. That method turns
' the two result tables into status and version groups made of clones of the existing server
' nodes. EmbedNumberInTreenode then draws each group's member count into its icon through
' embedNumberInIcon, and caches the drawn image in the tree's ImageList under a key built from the
' count. The launch helpers all read the current tree selection, and RequestTermination asks the
' long-running loops to stop.
Partial Public Class UCRepository
    Inherits System.Windows.Forms.UserControl


    Private Function embedNumberInIcon(thenumber As Integer, theImage As Bitmap, Optional BackColor As Color = Nothing, Optional ForeColor As Color = Nothing) As Bitmap
        ' Comparing a Color to Nothing tests for the default (empty) Color. An omitted argument,
        ' or an explicitly empty color, therefore falls back to the control's configured embed
        ' colours.
        If BackColor = Nothing Then
            BackColor = Me.EmbedNumberBackColor
        End If
        If ForeColor = Nothing Then
            ForeColor = Me.EmbedNumberForeColor
        End If

        ' The clone is the result whenever no number is drawn: when the display mode is not
        ' DisplayIconNumber, or when the effect call throws and the error is only reported.
        Dim theNewImage As Bitmap = theImage.Clone()

        Try
            ' The effects helper is created on first use and then reused by later calls.
            If FX Is Nothing Then
                Me.FX = New GalteZa.Effects.DLEffects(PW)
            End If
            If Me.GroupNumberDisplay = GroupNumberDisplayEnum.DisplayIconNumber Then
                '24x24 icons only, otherwise some fun experienced ;-)
                theNewImage = Me.FX.embedNumberInIcon(thenumber, theImage, BackColor, ForeColor)
            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

        Return theNewImage
    End Function
    Private Function InitDefaultRepositorySQLConnection() As GalteZa.SQLLibConnectionSettings
        Dim mConn As New GalteZa.SQLLibConnectionSettings
        Try
            With mConn
                ' Each setting comes from the stored configuration, with a default used when the
                ' value is absent.
                .Server_Address = Reg.GetValue("Server_Address", "127.0.0.1", True)
                .Database = Reg.GetValue("Database", "DLRepository", True)
                Dim AuthType As String = Reg.GetValue("Authentication_Type", GalteZa.SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_SQL, True)
                ' TryParse leaves Authentication_Type unchanged when the stored text is not a
                ' member name, so a bad value does not throw here.
                [Enum].TryParse(AuthType, .Authentication_Type)
                .Username = Reg.GetValue("Username", "sa", True)
                .Password = Reg.GetValue("Password", "", True)
            End With
        Catch ex As Exception
            ' If any read throws, the partly filled settings object is still returned below, not
            ' Nothing.
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
        Return mConn


    End Function
    Private Sub UpdateLastServerConnectionStatus(ServerName As String, ConnectionStatus As GalteZa.SqlLib.Connection_Status_Enum)
        If _RepositoryItems IsNot Nothing Then
            ' The enum name is saved with its "Connection_Status_" prefix stripped; a member named
            ' Connection_Status_Online would be stored as "Online".
            _RepositoryItems.ServerLastConnectionSave(ServerName, Now, ConnectionStatus.ToString.Replace("Connection_Status_", ""))
        End If
    End Sub

    ''' <summary>
    ''' Marshals itself onto the UI thread and returns. It runs only when both tables are loaded and
    ''' the tree already has server nodes, because the groups hold clones of those nodes found by
    ''' tag. Each run replaces the "Instant Grouping" root.
    ''' </summary>
    Private Sub ApplyInstantGroupsToTree()
        Try
            ' BeginInvoke queues the call on the UI thread and does not wait for it, so a
            ' background caller returns at once.
            If TreeView1.InvokeRequired Then
                TreeView1.BeginInvoke(Sub()
                                          ApplyInstantGroupsToTree()
                                      End Sub)
                Return
            End If
            ' Both tables are required. If either worker has not produced its table, the groups
            ' are not drawn at all.
            If DT_ServersByVersion IsNot Nothing And DT_ServersByStatus IsNot Nothing Then
                If TreeView1.Nodes.Count > 0 Then
                    ' Removing the previous root by its key before adding a new one means repeated
                    ' runs replace the section instead of stacking copies.
                    TreeView1.Nodes.RemoveByKey("Instant Grouping")
                    Dim mNewNode As TreeNode = TreeView1.Nodes.Add("Instant Grouping", "Instant Grouping")
                    mNewNode.StateImageKey = "Group_Auto"
                    mNewNode.SelectedImageKey = "Group_Auto"
                    mNewNode.ImageKey = "Group_Auto"

                    Dim mVersionGroupNode = mNewNode.Nodes.Add("By Version/Edition")
                    Dim mStatusGroupNode = mNewNode.Nodes.Add("By Status")
                    Dim mServerNode As TreeNode = Nothing

                    mVersionGroupNode.ImageKey = "Group"
                    mVersionGroupNode.SelectedImageKey = "Group"
                    mStatusGroupNode.ImageKey = "Group"
                    mStatusGroupNode.SelectedImageKey = "Group"


                    If DT_ServersByStatus IsNot Nothing Then
                        If DT_ServersByStatus.Rows.Count > 0 Then
                            Dim AllStatusGroupNodes As New List(Of TreeNode)
                            Dim mStatusName As String = ""
                            Dim theOnlineNode As TreeNode = Nothing
                            Dim theOfflineNode As TreeNode = Nothing
                            Dim theUnknownNode As TreeNode = Nothing
                            ' Column 0 holds the server value that matches the tree nodes' tags,
                            ' and column 2 holds the status text.
                            For Each mrow As Object In DT_ServersByStatus.Rows
                                'ServerLastConnectionUpdate with status
                                If _RepositoryItems IsNot Nothing Then
                                    ' The last-connection record is saved for every row, including
                                    ' servers that have no node in the tree.
                                    _RepositoryItems.ServerLastConnectionSave(mrow(0), Now, mrow(2))
                                End If
                                'End ServerLastConnectionUpdate
                                If mrow(2) = "Online" Then
                                    mStatusName = "Online"
                                Else
                                    'create sub-node for statusname (server is unknown at this stage)
                                    If mrow(2).ToString.Contains("Login") Then
                                        mStatusName = "Login Failed"
                                    Else
                                        mStatusName = "Offline"
                                    End If
                                End If
                                'Find existing statusname node
                                If Not AllStatusGroupNodes.Exists(Function(S) S.Name = mStatusName) Then
                                    mNewNode = mStatusGroupNode.Nodes.Add(mStatusName, mStatusName)
                                    If mStatusName = "Online" Then
                                        mNewNode.ImageKey = "Group_Green"
                                        mNewNode.SelectedImageKey = "Group_Green"
                                        theOnlineNode = mNewNode
                                    ElseIf mStatusName = "Offline" Then
                                        mNewNode.ImageKey = "Group_Red"
                                        mNewNode.SelectedImageKey = "Group_Red"
                                        theOfflineNode = mNewNode
                                    Else
                                        mNewNode.ImageKey = "Group_Yellow"
                                        mNewNode.SelectedImageKey = "Group_Yellow"
                                        ' The Login Failed group is the one held in theUnknownNode
                                        ' and shown with the yellow icon.
                                        theUnknownNode = mNewNode
                                    End If

                                    AllStatusGroupNodes.Add(mNewNode)
                                Else
                                    mNewNode = mStatusGroupNode.Nodes(mStatusName)
                                End If

                                'Create a copy of the original server item
                                Dim mClonedList As List(Of TreeNode) = TreeView1.getNodesByTag(mrow(0))
                                For Each tn In mClonedList
                                    ' Only online servers get their original nodes' image changed;
                                    ' nodes of other statuses keep whatever image they had.
                                    If mStatusName = "Online" Then
                                        tn.ImageKey = "Server_Online"
                                    End If
                                Next
                                If mClonedList IsNot Nothing Then
                                    If mClonedList.Count > 0 Then

                                        ' Only the first matching node is cloned into the status
                                        ' group, and a TreeNode clone copies its child nodes too.
                                        mServerNode = mClonedList(0).Clone()
                                        mNewNode.Nodes.Add(mServerNode)
                                    Else
                                        WriteToLog("Empty Group Error", GalteZa.DLLogger.LogSeverity_Enum.Warning, "")
                                    End If
                                End If
                            Next
                            ' Counts are drawn only after the loop, so each number reflects the
                            ' final number of servers in that group.
                            If theOnlineNode IsNot Nothing Then
                                EmbedNumberInTreenode(theOnlineNode, "Group_Green", TreeView1.ImageList)
                            End If
                            If theOfflineNode IsNot Nothing Then
                                EmbedNumberInTreenode(theOfflineNode, "Group_Red", TreeView1.ImageList)
                            End If

                            If theUnknownNode IsNot Nothing Then
                                EmbedNumberInTreenode(theUnknownNode, "Group_Yellow", TreeView1.ImageList)
                            End If

                        End If
                    End If

                    If DT_ServersByVersion IsNot Nothing Then
                        If DT_ServersByVersion.Rows.Count > 0 Then

                            Dim mVersionEditionName As String
                            Dim AllVersionEditionGroupNodes As New List(Of TreeNode)
                            ' Sorting the view and replacing the table with ToTable makes the
                            ' rows, and so the version groups, appear in ascending VersionString
                            ' order. This is text order, so "10.0" comes before "9.0".
                            DT_ServersByVersion.DefaultView.Sort = "VersionString ASC"
                            DT_ServersByVersion = DT_ServersByVersion.DefaultView.ToTable()
                            Dim ArrayEmbedNumberInTreenode As New List(Of TreeNode)

                            For Each mrow As Object In DT_ServersByVersion.Rows
                                ' Column 2 is the version/edition label used as the group name. An
                                ' empty value, which includes a DBNull's ToString, is grouped
                                ' under "Unknown".
                                mVersionEditionName = mrow(2).ToString
                                If mVersionEditionName = "" Then mVersionEditionName = "Unknown"
                                'Find existing version node
                                If Not AllVersionEditionGroupNodes.Exists(Function(S) S.Name = mVersionEditionName) Then
                                    mNewNode = mVersionGroupNode.Nodes.Add(mVersionEditionName, mVersionEditionName)
                                    AllVersionEditionGroupNodes.Add(mNewNode)
                                    mNewNode.ImageKey = "Group"
                                    mNewNode.SelectedImageKey = "Group"
                                    ' New version groups are remembered so their counts can be
                                    ' drawn after every server has been added.
                                    ArrayEmbedNumberInTreenode.Add(mNewNode)
                                Else
                                    mNewNode = mVersionGroupNode.Nodes(mVersionEditionName)
                                End If
                                'Create a copy of the original server item
                                mServerNode = TreeView1.getNodeByTag(mrow(0))
                                ' A server with no node in the main tree is left out of its version
                                ' group, as in the status groups above.
                                If mServerNode IsNot Nothing Then mNewNode.Nodes.Add(mServerNode.Clone())
                            Next
                            ' The numbers are drawn here, after the loop, so each group's icon
                            ' shows its final child count.
                            For Each tn In ArrayEmbedNumberInTreenode
                                Me.EmbedNumberInTreenode(tn, "Group", TreeView1.ImageList)
                            Next

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ReportError(ex, "applyInstantGroupsToTree", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub
    Private Function EmbedNumberInTreenode(tn As TreeNode, imageListKey As String, theImageList As ImageList) As Boolean
        ' The key joins the base image key with the number of direct children. For example,
        ' "Group_Green" with 7 servers gives "Group_Green7", and any later group with the same
        ' base and count reuses that cached image.
        Dim mKey As String = imageListKey & tn.GetNodeCount(False)
        If theImageList.Images.ContainsKey(mKey) = False Then
            ' The base image must already be in the list under imageListKey, because the numbered
            ' copy is drawn from it.
            Dim properImage As Image = theImageList.Images(imageListKey)
            properImage = embedNumberInIcon(tn.GetNodeCount(False), properImage)
            theImageList.Images.Add(mKey, properImage)
        End If

        ' The node is switched to the numbered image whether the image was just drawn or already
        ' cached. The function always returns True.
        tn.ImageKey = mKey
        tn.SelectedImageKey = mKey
        Return True
    End Function
    ''' <summary>
    ''' The exception is caught inside DoWork, so the completion handler still runs and still sets
    ''' its flag after a failure.
    ''' </summary>
    Private Sub BackgroundWorker1_OnlineStatus_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1_OnlineStatus.DoWork
        Try
            getAllServerStatuses()
        Catch ex As Exception
            ReportError(ex, "BackgroundWorker1_OnlineStatus", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub
    Private Sub ThreadUpdateLoadingCircleVisible(loadingCircle As MRG.Controls.UI.LoadingCircle, isVisible As Boolean)
        ' The call re-posts itself through BeginInvoke when off the UI thread, so Visible is only
        ' ever set on the thread that owns the control.
        If Me.InvokeRequired Then
            loadingCircle.BeginInvoke(Sub()
                                          ThreadUpdateLoadingCircleVisible(loadingCircle, isVisible)
                                      End Sub)
        Else
            loadingCircle.Visible = isVisible
        End If

    End Sub
    Private Sub ShowInstantGroupsWhenBackgroundIsDone()
        ' Both completion flags must be set. Whichever worker finishes second is the one that
        ' builds the groups and hides the loading indicator.
        If Me.Background1Complete And Background2Complete = True Then
            ApplyInstantGroupsToTree()
            'Cross Threading
            Try
                ThreadUpdateLoadingCircleVisible(LoadingCircle2, False)
            Catch ex As Exception
                ReportError(ex, "ShowInstantGroupsWhenBackgroundIsDone", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
            End Try
        End If
    End Sub
    Private Sub BackgroundWorker1_OnlineStatus_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1_OnlineStatus.ProgressChanged

    End Sub
    Private Sub BackgroundWorker1_OnlineStatus_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1_OnlineStatus.RunWorkerCompleted
        ' The flag is set before the shared check, so this worker's completion counts toward the
        ' pair.
        Me.Background1Complete = True
        WriteToLog("BackgroundWorker1_RunWorkerCompleted", GalteZa.DLLogger.LogSeverity_Enum.Information, "")
        ShowInstantGroupsWhenBackgroundIsDone()

    End Sub
    Private Sub BackgroundWorker2_VersionStatus_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2_VersionStatus.DoWork
        Try
            getAllServerVersions()
        Catch ex As Exception
            ReportError(ex, "BackgroundWorker2_VersionStatus_DoWork", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

    End Sub
    Private Sub BackgroundWorker2_VersionStatus_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2_VersionStatus.ProgressChanged

    End Sub
    Private Sub BackgroundWorker2_VersionStatus_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2_VersionStatus.RunWorkerCompleted
        Me.Background2Complete = True
        WriteToLog("BackgroundWorker2_RunWorkerCompleted", GalteZa.DLLogger.LogSeverity_Enum.Information, "")
        ShowInstantGroupsWhenBackgroundIsDone()

    End Sub
    Private Sub ServerInfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ServerInfoToolStripMenuItem.Click
        ' The selected server and the repository item store are passed to whoever handles the
        ' request.
        RaiseEvent RepositoryRequestServerInfo(selectedServer, RepositoryItems)
    End Sub
    Private Sub ConnectSelectedServer_RDP()
        Try
            ' Remote Desktop needs a host, so an instance suffix is cut off; for example,
            ' "SQL01\INST" becomes "SQL01".
            Dim mServerName As String = selectedServerDetails(selectedServer).serverAddress
            If mServerName.Contains("\") Then
                mServerName = mServerName.Remove(mServerName.IndexOf("\"))
            End If
            ' A name with a space, double quote or tab inside it would split or break the command
            ' line, so nothing is launched in that case.
            If mServerName.Trim().IndexOfAny(New Char() {" "c, """"c, ControlChars.Tab}) >= 0 Then
                Return
            End If
            Dim mFullString As String = "mstsc /v:" & mServerName
            ' Shell is called with Wait set to False, so the UI does not block while the Remote
            ' Desktop client runs; its window opens minimized with focus.
            Shell(mFullString, AppWinStyle.MinimizedFocus, False)
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

    End Sub
    Private Sub ConnectSelectedServer_SSMS()
        Try
            Dim mSelectedSqlServer As GalteZa.SqlLib = getSelectedServerAsSqlLib()
            If mSelectedSqlServer IsNot Nothing Then
                ' Element 0 of the array is the program to run and element 1 is its arguments.
                ' Nothing starts when the program part is empty.
                Dim mLaunchStrings As String() = mSelectedSqlServer.GetSSMSLaunchString()
                If mLaunchStrings(0) <> "" Then
                    'REF: https://docs.microsoft.com/en-us/sql/ssms/sql-server-management-studio-ssms?view=sql-server-ver15
                    Shell(mLaunchStrings(0) & " " & mLaunchStrings(1), AppWinStyle.NormalFocus, False)
                End If

            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
    End Sub
    Private Sub ConnectSelectedServer_Profiler()
        Try
            Dim mSelectedSqlServer As GalteZa.SqlLib = getSelectedServerAsSqlLib()
            If mSelectedSqlServer IsNot Nothing Then
                ' An empty launch string means no profiler command is available, and the call does
                ' nothing.
                Dim mLaunchString As String = mSelectedSqlServer.GetProfilerLaunchString()
                If mLaunchString <> "" Then
                    Shell(mLaunchString, AppWinStyle.NormalFocus, False)
                End If

            End If
        Catch ex As Exception
            ReportError(ex, "", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Builds one command line. With database "Sales" and table "dbo.Orders" it becomes: exe
    ''' /connect:{id} /query:"SELECT * FROM Sales.dbo.Orders" /backupfile:"Orders.sqz". Nothing
    ''' launches when the product executable is empty.
    ''' </summary>
    Private Sub ConnectSelectedServer_GalteZaProduct(WhichProduct As GalteZa.Common.DLProductInfo.ProductsEnum, Optional AdditionalArguments As String = Nothing)
        ' Product executables are looked up by enum value. An empty result skips the whole
        ' command.
        Dim mInfo As New GalteZa.Common.DLProductInfo(PW)
        Dim mStr As String = mInfo.GetProductExecutable(WhichProduct)
        If mStr <> "" Then
            If getSelectedServerId().ToString IsNot Nothing Then
                mStr += " /connect:{" & getSelectedServerId().ToString & "}"
            End If
            If WhichProduct = GalteZa.Common.DLProductInfo.ProductsEnum.DLDataProfiler Then
                Dim mDBTable As String = ""
                If selectedDatabase <> "" Then
                    ' Double quotes are removed from the database and table names because both end
                    ' up inside a quoted /query argument.
                    mDBTable += selectedDatabase.Replace("""", "") & "."
                End If
                If selectedTable <> "" Then
                    mDBTable += selectedTable.Replace("""", "")
                    mStr += " /query:""" & "SELECT * FROM " & mDBTable & """"
                    ' The backup file name is the table name with every "dbo." removed; for
                    ' example, "dbo.Orders" becomes "Orders.sqz".
                    mStr += " /backupfile:""" & Replace(selectedTable.Replace("""", ""), "dbo.", "") & ".sqz"""
                End If
            End If
            If AdditionalArguments IsNot Nothing Then
                mStr += " " & AdditionalArguments
            End If

            ' The full command line is written to the debug log before it is launched.
            PW.WriteDebug(mStr, "", GalteZa.DLLogger.LogSeverity_Enum.Verbose)
            Shell(mStr, AppWinStyle.NormalFocus, False)
        End If
    End Sub
    Private Sub cMenu_Connect_RDP_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_RDP.Click
        ConnectSelectedServer_RDP()

    End Sub
    Private Sub cMenu_Connect_SSMS_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_SSMS.Click
        ConnectSelectedServer_SSMS()

    End Sub
    Private Sub cMenu_Connect_Profiler_Click(sender As Object, e As EventArgs) Handles cMenu_Connect_Profiler.Click
        ConnectSelectedServer_Profiler()
    End Sub
    ''' <summary>
    ''' Reads the /connect:{guid} form that ConnectSelectedServer_GalteZaProduct passes to sibling
    ''' products, and the braces are optional. Returns Nothing when the argument is missing, is not
    ''' a GUID, the server has no address, or anything throws.
    ''' </summary>
    Public Function ServerLoadFromCommandLineArgs(ByVal CommandLineArgs As String()) As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryServer
        Try
            Dim mhelp As New GalteZa.Common.DLCommonFunctions
            'Automatic Server Connect?
            If mhelp.ParseCommandLineArgs(CommandLineArgs, "/connect") IsNot Nothing Then
                Dim mGuidString As String
                mGuidString = mhelp.ParseCommandLineValues(CommandLineArgs, "/connect", ":", False)
                ' Stripping the braces accepts both "{guid}" and a bare GUID.
                mGuidString = mGuidString.Replace("{", "")
                mGuidString = mGuidString.Replace("}", "")
                'parameter was supplied, let's validate it as guid
                If mhelp.IsGuid(mGuidString, True) Then
                    Dim mServerGuid As Guid = New Guid(mGuidString)
                    ' A loaded server without an address is treated as an unknown GUID, logged,
                    ' and not returned.
                    Dim mServer As GalteZa.Interfaces.DLGlobalInterfaces.IRepositoryServer = Me.RepositoryItems.serverLoad(mServerGuid, Nothing, Nothing)
                    If mServer.serverAddress Is Nothing Then
                        PW.WriteDebug("Invalid auto-connect guid sent: " & mGuidString, 8, GalteZa.DLLogger.LogSeverity_Enum.Debug)
                    Else
                        Return mServer
                    End If
                End If
            End If
        Catch ex As Exception
            ReportError(ex, "ServerLoadFromCommandLineArgs", GalteZa.DLLogger.LogSeverity_Enum.Error, False, Nothing)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' A node must be selected, since its Name is read without a check. The request is queued in
    ''' FillDatabaseObjects before any worker starts, then the first idle worker of the five is
    ''' started, once one is idle.
    ''' </summary>
    Public Sub ExpandDatabaseObjectsAsync()
        Dim mSelectedServer As GalteZa.SqlLib = getSelectedServerAsSqlLib()
        ' The object list is built for the selected server here, on the calling thread, and
        ' travels with the queued request.
        Dim mDBO As GalteZa.DLSqlServerObjectList = New GalteZa.DLSqlServerObjectList(mSelectedServer)
        Dim aStruct = New FillDatabaseObjectsStruct
        aStruct.DesiredTreeNode = TreeView1.SelectedNode
        aStruct.DesiredTreeNodeName = TreeView1.SelectedNode.Name
        aStruct.RunStatus = 0
        aStruct.sqlObjects = mDBO
        ' Additions to the request list are locked, so they do not overlap with other code that
        ' locks the same list.
        SyncLock FillDatabaseObjects
            FillDatabaseObjects.Add(aStruct)
        End SyncLock
        ' The workers are tried in a fixed order, and only the first idle one is started for this
        ' request.
        If bgGetDatabaseObjects.IsBusy = False Then
            bgGetDatabaseObjects.RunWorkerAsync()
        ElseIf bgGetDatabaseObjects2.IsBusy = False Then
            bgGetDatabaseObjects2.RunWorkerAsync()
        ElseIf bgGetDatabaseObjects3.IsBusy = False Then
            bgGetDatabaseObjects3.RunWorkerAsync()
        ElseIf bgGetDatabaseObjects4.IsBusy = False Then
            bgGetDatabaseObjects4.RunWorkerAsync()
        ElseIf bgGetDatabaseObjects5.IsBusy = False Then
            bgGetDatabaseObjects5.RunWorkerAsync()
        Else
            ' When all five workers are busy, the calling thread blocks in WaitForWorkerToFinish
            ' until one is idle, then starts it for the request that stays in the list.
            WriteToLog("All DB-Object Workers are currently busy. Please hold...", GalteZa.DLLogger.LogSeverity_Enum.Warning, "")
            Dim mWorkers(4) As System.ComponentModel.BackgroundWorker
            mWorkers(0) = bgGetDatabaseObjects
            mWorkers(1) = bgGetDatabaseObjects2
            mWorkers(2) = bgGetDatabaseObjects3
            mWorkers(3) = bgGetDatabaseObjects4
            mWorkers(4) = bgGetDatabaseObjects5
            ' The wait blocks the calling thread, which is the UI thread when this runs from a UI
            ' event, until a worker is free or the wait gives up.
            WaitForWorkerToFinish(mWorkers, 1000000)
            ' If no worker is idle even after the wait, nothing is started, and the request stays
            ' in the list without a worker for it.
            mWorkers.FirstOrDefault(Function(w) Not w.IsBusy)?.RunWorkerAsync()
            WriteToLog("OK, Let's go!", GalteZa.DLLogger.LogSeverity_Enum.Information, "")
        End If

    End Sub
    Public Sub RequestTermination()
        ' The cancel flag only asks the loop to stop; it does not wait for the loop to end.
        If mAllServerStatus IsNot Nothing Then
            'variable that controls if loop does further actions
            mAllServerStatus.RequestCancel = True
        End If
        If mAllServerVersions IsNot Nothing Then
            'variable that controls if loop does further actions
            mAllServerVersions.RequestCancel = True
        End If
        'give Inner loop (worker pool) enough time to terminate
        System.Threading.Thread.Sleep(500)
        'now we can finally close stuff
        mAllServerStatus = Nothing
        ' Both references are cleared even if their loops are still finishing, so later calls see
        ' no running status or version job.
        mAllServerVersions = Nothing
        If Thread_DTLoader IsNot Nothing Then
            Try
                ' CancelAsync only requests cancellation. Any exception from it is ignored so that
                ' termination always reaches the final reset.
                Thread_DTLoader.CancelAsync()
            Catch ex As Exception

            End Try
        End If
        Thread_DTLoader = Nothing
    End Sub
    Public Function getServerConnectionString() As String
        ' An empty string is returned when no server is selected or the selection cannot be turned
        ' into a connection object.
        Dim mConnectionString As String = ""
        If selectedServer <> "" Then
            Dim mSqlServer As GalteZa.SqlLib = getSelectedServerAsSqlLib()
            If mSqlServer IsNot Nothing Then
                mConnectionString = mSqlServer.ConnectionString
            End If
        End If
        Return mConnectionString
    End Function


End Class
