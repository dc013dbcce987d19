Imports UCRepository

''' <summary>Info requests, database objects, launching other programs and the connection string.</summary>
Public Class ActionTests

    ''' <summary>
    ''' Each Properties click raises the info request that matches the selected node's kind, so the
    ''' expected list follows click order: the server twice (Properties, then the server-info item),
    ''' the group, the database, the table and the function. The last three clicks give the three
    ''' "config" entries. The database entry shows that the handler gets the selected server's
    ''' connection, whose address for Reachable is 127.0.0.1.
    ''' </summary>
    <Fact>
    Public Sub PropertiesAndInfoRaiseTheMatchingRequest()
        ' AllowExpandDatabases must be on, or ExpandDatabaseObjects adds no database nodes to
        ' select, as the next test shows.
        Dim control = NewRepository(Sub(c) c.AllowExpandDatabases = True)
        ' FillTree(True) follows so that the new group gets a node in the tree.
        control.RepositoryItems.groupSave("Team", Guid.Empty, Nothing, 0)
        control.FillTree(True)
        Dim requests As New List(Of String)
        AddHandler control.RepositoryRequestServerInfo, Sub(name, repo) requests.Add("server " & name)
        AddHandler control.RepositoryRequestGroupInfo, Sub(name, repo) requests.Add("group " & name)
        AddHandler control.RepositoryRequestDatabaseInfo, Sub(sql, db, repo) requests.Add("database " & db & "@" & sql.Settings.Server_Address)
        AddHandler control.RepositoryRequestTableInfo, Sub(sql, db, table, repo) requests.Add("table " & db & "." & table)
        AddHandler control.RepositoryRequestStoredProcFuncInfo, Sub(sql, db, code, repo) requests.Add("code " & db & "." & code)
        AddHandler control.RepositoryRequestConfig, Sub() requests.Add("config")
        Dim properties = Field(Of ToolStripMenuItem)(control, "mnuObjectProperties")

        SelectServer(control, Reachable)
        properties.PerformClick()
        Field(Of ToolStripMenuItem)(control, "ServerInfoToolStripMenuItem").PerformClick()
        Tree(control).SelectedNode = FindNode(control, "Team")
        properties.PerformClick()
        SelectServer(control, Reachable)
        control.ExpandDatabaseObjects()
        Dim database = FindNode(control, "DLRepository", Reachable)
        Tree(control).SelectedNode = database
        properties.PerformClick()
        Tree(control).SelectedNode = database.Nodes("public.repositoryservers")
        properties.PerformClick()
        ' A SQL function gives the database a code object. The tree is then refilled and the
        ' server expanded again so that a schema-qualified node for it exists.
        control.RepositoryItems.Connection.ExecuteNonQuery("CREATE OR REPLACE FUNCTION public.answer() RETURNS integer AS 'SELECT 42' LANGUAGE sql")
        control.FillTree(False)
        SelectServer(control, Reachable)
        control.ExpandDatabaseObjects()
        Tree(control).SelectedNode = FindNode(control, "DLRepository", Reachable).Nodes("public.answer")
        properties.PerformClick()
        ClickButton(Field(Of DLAlphaButton)(control, "btnMore"))
        Field(Of ToolStripMenuItem)(control, "mnuMain_Configuration").PerformClick()
        Field(Of ToolStripMenuItem)(control, "mnuRepositoryConfiguration").PerformClick()
        Assert.Equal({"server " & Reachable, "server " & Reachable, "group Team", "database DLRepository@127.0.0.1",
                      "table DLRepository.public.repositoryservers", "code DLRepository.public.answer", "config", "config", "config"}, requests)
        Close(control)
    End Sub

    <Fact>
    Public Sub ExpandShowsDatabasesTablesAndCode()
        Dim control = NewRepository()
        control.FillTree(True)
        SelectServer(control, Reachable)
        ' With AllowExpandDatabases off, expanding shows a message box, answered OK here, and adds
        ' no child nodes.
        AnswerNextMessageBox(DialogResult.OK)
        control.ExpandDatabaseObjects()
        Assert.Empty(FindNode(control, Reachable, "<All>").Nodes)

        control.AllowExpandDatabases = True
        ' The Expand menu item fills the server in the background, so the test waits through Pump
        ' for children before checking image keys.
        Field(Of ToolStripMenuItem)(control, "ExpandToolStripMenuItem").PerformClick()
        Dim server = FindNode(control, Reachable, "<All>")
        Assert.True(Pump(Function() server.Nodes.Count > 0))
        Dim database = server.Nodes("DLRepository")
        Assert.Equal("database", database.ImageKey)
        Assert.Equal("table", database.Nodes("public.repositoryservers").ImageKey)
        ' Besides the repository's own database, the server's other databases appear, postgres
        ' among them.
        Assert.NotNull(server.Nodes("postgres"))

        ' A request made while all five workers are busy waits only until one of them is idle,
        ' and that worker fills it. "Silent" answers no login; it drops its connections after 15 s.
        Dim silent As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        silent.Start()
        ' Stopping the listener after 15 s frees the first worker even if the test fails before
        ' its own Stop.
        Threading.Tasks.Task.Delay(15000).ContinueWith(Sub(t) silent.Stop())
        ' The clone differs from the control's own connection settings only in its port, so
        ' "Silent" points at the listener.
        Dim settings = control.ConnectionSettings.Clone()
        settings.Server_Port = CType(silent.LocalEndpoint, Net.IPEndPoint).Port
        control.RepositoryItems.ServerSave("Silent", settings, "", Guid.Empty, True, Date.MinValue, Nothing)
        SelectServer(control, "Silent")
        ' This request takes the first worker, and the half-second sleep lets it start before the
        ' other requests are queued.
        control.ExpandDatabaseObjectsAsync()
        Threading.Thread.Sleep(500)
        SelectServer(control, Offline)
        ' Four requests for Offline take the other four of the five workers.
        For i = 1 To 4
            control.ExpandDatabaseObjectsAsync()
        Next
        SelectServer(control, ReachableByName)
        ' Timing the call checks that it does not wait out Silent's 15-second hold; a worker freed
        ' by a failed Offline request is enough.
        Dim waited = Stopwatch.StartNew()
        control.ExpandDatabaseObjectsAsync()
        Assert.True(waited.Elapsed.TotalSeconds < 10)
        Assert.True(Pump(Function() FindNode(control, ReachableByName, "<All>").Nodes.Count > 0))
        ' The failed requests leave the offline server without children.
        Assert.Empty(FindNode(control, Offline, "<All>").Nodes)
        silent.Stop()
        ' The five workers are fields named bgGetDatabaseObjects, then bgGetDatabaseObjects2 to
        ' bgGetDatabaseObjects5; idle holds when none of them is busy.
        Dim idle = Function() Enumerable.Range(1, 5).All(Function(n) Not Field(Of ComponentModel.BackgroundWorker)(control, "bgGetDatabaseObjects" & If(n = 1, "", CStr(n))).IsBusy)
        Assert.True(Pump(idle))

        ' Requests made together: each is filled once, also by the third and fourth worker.
        For Each name In {Offline, BadLogin, Reachable, ReachableByName}
            Tree(control).SelectedNode = FindNode(control, name, "<Unassigned>")
            control.ExpandDatabaseObjectsAsync()
        Next
        Assert.True(Pump(idle))
        ' Find with False searches only the direct children, so Single fails if the server's
        ' databases were added twice.
        Assert.Single(FindNode(control, Reachable, "<Unassigned>").Nodes.Find("postgres", False))
        Assert.Single(FindNode(control, ReachableByName, "<Unassigned>").Nodes.Find("postgres", False))
        Close(control)
    End Sub

    ''' <summary>
    ''' Each program the menu starts is replaced by a shell script of the same name, placed first on
    ''' PATH, which appends its name and arguments to started.log. This needs a Unix-like system
    ''' with sh and chmod.
    ''' </summary>
    <Fact>
    Public Sub ConnectWithStartsEachProgramForTheServer()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "ucrepository-programs")
        Dim log = IO.Path.Combine(folder, "started.log")
        IO.Directory.CreateDirectory(folder)
        ' The log is deleted first so that only this run's launches are counted; File.Delete does
        ' nothing when the file is missing.
        IO.File.Delete(log)
        For Each program In {"mstsc", "ssms", "profiler", "DLSqlTableZip", "DLSqlTableClip", "DLFileExplorer", "DLLogTableViewer"}
            Dim script = IO.Path.Combine(folder, program)
            IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$(basename ""$0"") $*"" >> '" & log & "'" & vbLf)
            ' The scripts must be executable for Process.Start to run them through PATH.
            Process.Start("chmod", "+x " & script).WaitForExit()
        Next
        Dim path = Environment.GetEnvironmentVariable("PATH")
        ' Prepending the folder makes these scripts win over any real program of the same name;
        ' the Finally block restores PATH for later tests.
        Environment.SetEnvironmentVariable("PATH", folder & IO.Path.PathSeparator & path)
        Try
            Dim control = NewRepository()
            control.FillTree(True)
            SelectServer(control, Reachable)
            ' As the expected list shows, each of the four database tools gets this id in braces,
            ' as /connect:{id}.
            Dim id = control.getSelectedServerId().ToString()
            Dim items = {"cMenu_Connect_RDP", "cMenu_Connect_SSMS", "cMenu_Connect_Profiler", "cMenu_Connect_SqlTableZip",
                         "cMenu_Connect_ClipTable", "cMenu_Connect_DatabaseFileExplorer", "cMenu_Connect_LogTableViewer"}
            For Each item In items
                Field(Of ToolStripMenuItem)(control, item).PerformClick()
            Next
            ' The launched programs run on their own, so the test waits for one log line per menu
            ' item and sorts the lines, since their order is not fixed.
            Assert.True(Pump(Function() IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Length = items.Length))
            Dim started = IO.File.ReadAllLines(log).OrderBy(Function(l) l).ToList()
            ' The ssms and profiler lines match GetSSMSLaunchString and GetProfilerLaunchString
            ' for Reachable: SQL login sa, database postgres, and port 0, so no ",port" follows
            ' the address. The profiler's switches take their values with no space between.
            Assert.Equal({"DLFileExplorer /connect:{" & id & "}", "DLLogTableViewer /connect:{" & id & "}", "DLSqlTableClip /connect:{" & id & "}",
                          "DLSqlTableZip /connect:{" & id & "}", "mstsc /v:127.0.0.1", "profiler /S127.0.0.1 /Usa", "ssms -S 127.0.0.1 -d postgres -U sa"}, started)
            Close(control)
        Finally
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    <Fact>
    Public Sub CopyConnectionString()
        Dim control = NewRepository()
        control.FillTree(True)
        SelectServer(control, ReachableByName)
        ' ReachableByName is a PostgreSql server, so its connection string comes from Npgsql's
        ' builder, hence the Host= and Database= parts.
        Dim text = control.getServerConnectionString()
        Assert.Contains("Host=localhost", text)
        Assert.Contains("Database=postgres", text)
        Field(Of ToolStripMenuItem)(control, "CopyConnectionStringToClipboardToolStripMenuItem").PerformClick()
        Assert.Equal(text, Clipboard.GetText())

        ' With a group node selected there is no server, so the string is empty, and copying
        ' leaves the clipboard holding the earlier text rather than clearing it.
        Tree(control).SelectedNode = FindNode(control, "<All>")
        Assert.Equal("", control.getServerConnectionString())
        Field(Of ToolStripMenuItem)(control, "CopyConnectionStringToClipboardToolStripMenuItem").PerformClick()
        Assert.Equal(text, Clipboard.GetText())
        Close(control)
    End Sub

End Class
