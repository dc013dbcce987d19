Imports GalteZa
Imports UCRepository
Imports UCRepository.GalteZaRepository.Repository

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: a repository in PostgreSQL (deployed by the control itself) holding the same four
''' servers for every test, a form hosting the control as a host program does, a message pump and
''' an answer for the next message box.
''' </summary>
Public Module Harness

    Public ReadOnly Logger As New DLLogger With {.logFilename = IO.Path.Combine(IO.Path.GetTempPath(), "ucrepository-tests.log")}
    Public Const Reachable As String = "Local IP", ReachableByName As String = "Local Name", Offline As String = "Offline", BadLogin As String = "Bad Login"

    Private Function PgServer(address As String, Optional port As Integer = 0, Optional user As String = "sa", Optional password As String = "") As SQLLibConnectionSettings
        Return New SQLLibConnectionSettings With {.Server_Address = address, .Server_Port = port, .Server_Type = SQLLibConnectionSettings.Server_Type_Enum.PostgreSql,
                                                  .Authentication_Type = SQLLibConnectionSettings.Authentication_Type_Enum.Authentication_SQL,
                                                  .Username = user, .Password = password, .Database = "postgres", .ConnectionTimeout = 5}
    End Function

    ''' <summary>Deploys the repository through the control and fills it with the four servers.</summary>
    Public Function NewRepository(Optional configure As Action(Of UCRepository.UCRepository) = Nothing) As UCRepository.UCRepository
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim registry As New DLRegistry With {.AppName = "MainRepository"}
        registry.SetValue("Server_Address", "127.0.0.1")
        registry.SetValue("Authentication_Type", "Authentication_SQL")
        registry.SetValue("Username", "sa")
        registry.SetValue("Database", "DLRepository")
        registry.SetValue("InstantGroups", "False")
        Dim control As New UCRepository.UCRepository(Logger, New DLRegistry) With {.TreeShowGroups = True, .ShowAllEntry = True, .ShowUnassignedEntry = True, .showLowerStats = True}
        If configure IsNot Nothing Then configure(control)
        Dim host As New Form With {.Size = New Size(400, 600)}
        control.Dock = DockStyle.Fill
        host.Controls.Add(control)
        host.Show()
        control.loadSettingsFromReg()
        Dim admin As New SqlLib(Logger) With {.Settings = PgServer("127.0.0.1")}
        Assert.True(control.DeployRepositoryDatabase(admin))
        Dim repo = control.RepositoryItems
        For Each table In {"RepositoryServerGroups", "RepositoryGroups", "RepositoryServers"}
            repo.Connection.ExecuteNonQuery("DELETE FROM " & table)
        Next
        repo.ServerSave(Reachable, PgServer("127.0.0.1"), "", Guid.Empty, True, Date.MinValue, Nothing)
        repo.ServerSave(ReachableByName, PgServer("localhost"), "", Guid.Empty, True, Date.MinValue, Nothing)
        repo.ServerSave(Offline, PgServer("127.0.0.2", 1), "", Guid.Empty, True, Date.MinValue, Nothing)
        repo.ServerSave(BadLogin, PgServer("::1", 0, "dl_nologin", "wrong"), "", Guid.Empty, True, Date.MinValue, Nothing)
        Return control
    End Function

    ''' <summary>Closes the host form; instant groups are on again, as the registry's default has them.</summary>
    Public Sub Close(control As UCRepository.UCRepository)
        Call New DLRegistry With {.AppName = "MainRepository"}.SetValue("InstantGroups", "True")
        control.FindForm().Dispose()
        Pump()
    End Sub

    ''' <summary>Runs the message loop until the condition holds (or a time-out).</summary>
    Public Function Pump(Optional condition As Func(Of Boolean) = Nothing, Optional seconds As Integer = 20) As Boolean
        Dim deadline = Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            If condition IsNot Nothing AndAlso condition() Then Return True
            Threading.Thread.Sleep(10)
        Loop While Now < deadline AndAlso condition IsNot Nothing
        Return condition Is Nothing
    End Function

    ''' <summary>Clicks the button of the next message box that gives this answer.</summary>
    Public Sub AnswerNextMessageBox(answer As DialogResult)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       Dim button = box.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer.ToString())
                                       If box.Modal AndAlso button IsNot Nothing Then
                                           timer.Stop()
                                           button.PerformClick()
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>A private field, or a WithEvents field (which VB compiles as a property).</summary>
    Public Function Field(Of T)(owner As Object, name As String) As T
        Const flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public
        Dim asProperty = owner.GetType().GetProperty(name, flags)
        If asProperty IsNot Nothing Then Return CType(asProperty.GetValue(owner), T)
        Return CType(owner.GetType().GetField(name, flags).GetValue(owner), T)
    End Function

    Public Sub Invoke(owner As Object, method As String, ParamArray args() As Object)
        owner.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(owner, args)
    End Sub

    ''' <summary>A left click on a DLAlphaButton, as the mouse gives it.</summary>
    Public Sub ClickButton(button As DLAlphaButton)
        Invoke(button, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
    End Sub

    Public Function Tree(control As UCRepository.UCRepository) As GalteZaUC.UserControls.DLTreeViewExtender
        Return Field(Of GalteZaUC.UserControls.DLTreeViewExtender)(control, "TreeView1")
    End Function

    Public Function FindNode(control As UCRepository.UCRepository, text As String, Optional under As String = Nothing) As TreeNode
        Dim nodes = Tree(control).Nodes.Find(text, True).AsEnumerable()
        If under IsNot Nothing Then nodes = nodes.Where(Function(n) n.Parent IsNot Nothing AndAlso n.Parent.Name = under)
        Return nodes.FirstOrDefault()
    End Function

    ''' <summary>A server under &lt;All&gt; clicked with the mouse.</summary>
    Public Sub SelectServer(control As UCRepository.UCRepository, name As String)
        Dim node = FindNode(control, name, "<All>")
        Tree(control).SelectedNode = node
        Invoke(Tree(control), "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
    End Sub

End Module

Public Module Keyboard

    ''' <summary>A key pressed and released on a control, as the keyboard gives it.</summary>
    Public Sub Press(target As Control, key As Keys)
        Invoke(target, "OnKeyDown", New KeyEventArgs(key))
        Invoke(target, "OnKeyUp", New KeyEventArgs(key))
    End Sub

    ''' <summary>A check box in the tree ticked with the mouse.</summary>
    Public Sub Check(control As UCRepository.UCRepository, node As TreeNode, value As Boolean)
        node.Checked = value
        Invoke(Tree(control), "OnAfterCheck", New TreeViewEventArgs(node, TreeViewAction.ByMouse))
    End Sub

End Module

Public Module Nodes

    ''' <summary>The first node anywhere in the tree showing this text.</summary>
    Public Function FindText(control As UCRepository.UCRepository, text As String) As TreeNode
        Dim pending As New Queue(Of TreeNode)(Tree(control).Nodes.Cast(Of TreeNode))
        While pending.Count > 0
            Dim node = pending.Dequeue()
            If node.Text = text Then Return node
            For Each child As TreeNode In node.Nodes
                pending.Enqueue(child)
            Next
        End While
        Return Nothing
    End Function

End Module
