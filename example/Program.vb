Imports GalteZa
Imports UCRepository

''' <summary>
''' A host for the repository tree: it opens the add/edit dialogs when the control asks, prints the
''' selection and info requests, offers to deploy the repository when it can't be reached, and
''' closes when the control closes.
''' </summary>
Module Program

    ' The dialogs dispose their form when they save or cancel, so it is shown without a modal loop.
    Private Sub ShowInForm(dialog As UserControl, title As String)
        ' The host is sized from the dialog's current size before docking, so the window opens at
        ' the dialog's designed size. Show returns at once, so several dialogs can be open
        ' together.
        Dim host As New Form With {.Text = title, .ClientSize = dialog.Size, .StartPosition = FormStartPosition.CenterScreen}
        ' Docking is set only after dialog.Size has been read for ClientSize; after that, the
        ' dialog follows the window when it is resized.
        dialog.Dock = DockStyle.Fill
        host.Controls.Add(dialog)
        host.Show()
    End Sub

    ''' <summary>
    ''' Windows Forms and MsgBox need a single-threaded apartment on the UI thread.
    ''' </summary>
    <STAThread>
    Sub Main()
        Application.EnableVisualStyles()
        ' The log goes to a fixed file name in the user's temp folder, so every run of the example
        ' writes to the same file.
        Dim logger As New DLLogger With {.logFilename = IO.Path.Combine(IO.Path.GetTempPath(), "ucrepository-example.log")}
        ' The control gets the logger and a DLRegistry; loadSettingsFromReg, used below, reads its
        ' connection settings through that registry object.
        Dim repository As New UCRepository.UCRepository(logger, New DLRegistry) With {
            .Dock = DockStyle.Fill, .TreeShowGroups = True, .ShowAllEntry = True, .ShowUnassignedEntry = True, .showLowerStats = True,
            .TreeShowConnectedGroup = True, .EnableInstantGroups = True, .AllowExpandDatabases = True,
            .GroupNumberDisplay = UCRepository.UCRepository.GroupNumberDisplayEnum.DisplayTextNumber}
        Dim window As New Form With {.Text = "Repository example", .Size = New Size(380, 640)}
        window.Controls.Add(repository)

        ' The control's four arguments and its collection are passed unchanged to the dialog, so
        ' the dialog saves into the same repository collection the tree shows.
        AddHandler repository.RepositoryRequestAddEditServerWindow,
            Sub(enforceInsert, serverName, serverAddress, collection) ShowInForm(New UCRepositoryAddServer With {
                .RepositoryCollection = collection, .EditExistingServerName = serverName, .EditExistingServerAddress = serverAddress, .enforceInsert = enforceInsert}, "Server")
        AddHandler repository.RepositoryRequestAddEditGroupWindow,
            Sub(groupName, collection) ShowInForm(New ucRepositoryAddGroup With {.RepositoryCollection = collection, .ExistingGroupname = groupName}, "Group")
        ' Only the server argument is printed; kind and group are ignored here.
        AddHandler repository.RepositoryItemSelected, Sub(kind, server, group) Console.WriteLine("Selected: {0} ({1})", server.serverLogicalname, server.serverAddress)
        AddHandler repository.RepositoryItemsSelected, Sub(kind, servers) Console.WriteLine("Selected: " & String.Join(", ", servers.Select(Function(s) s.serverLogicalname)))
        AddHandler repository.RepositoryRequestServerInfo, Sub(serverName, collection) Console.WriteLine("Server info: " & serverName)
        AddHandler repository.RepositoryRequestGroupInfo, Sub(groupName, collection) Console.WriteLine("Group info: " & groupName)
        AddHandler repository.RepositoryRequestDatabaseInfo, Sub(sql, database, collection) Console.WriteLine("Database info: " & database)
        AddHandler repository.RepositoryRequestTableInfo, Sub(sql, database, table, collection) Console.WriteLine("Table info: {0}.{1}", database, table)
        AddHandler repository.RepositoryRequestStoredProcFuncInfo, Sub(sql, database, code, collection) Console.WriteLine("Code info: {0}.{1}", database, code)
        ' The control raises this request when it cannot reach its repository, and this host
        ' offers a deployment in reply.
        AddHandler repository.RepositoryRequestConfig,
            Sub()
                ' The registry settings are cloned, so pointing the clone at another database
                ' below leaves the stored settings unchanged.
                Dim server As New SqlLib(logger) With {.Settings = repository.loadSettingsFromReg().Clone()}
                ' The repository database may not exist yet, so the connection goes to the
                ' standard postgres database, from which CREATE DATABASE can run.
                server.Settings.Database = "postgres"
                ' AndAlso short-circuits: nothing is deployed unless the user answers Yes, and the
                ' tree is refilled only when the deployment reports success.
                If MsgBox("Deploy the repository database on " & server.Settings.Server_Address & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes AndAlso
                   repository.DeployRepositoryDatabase(server) Then repository.FillTree(True)
            End Sub
        ' Closing the window ends Application.Run, and with it Main.
        AddHandler repository.Closed, Sub() window.Close()
        ' The tree is filled on Shown, after the window is on screen, rather than while it is
        ' being built.
        AddHandler window.Shown, Sub() repository.FillTree(True, True)
        Application.Run(window)
    End Sub

End Module
