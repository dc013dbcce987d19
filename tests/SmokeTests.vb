Public Class SmokeTests
    <Fact>
    Public Sub FillTreeShowsTheServers()
        Dim control = NewRepository()
        control.FillTree(True)
        Assert.Equal(4, FindNode(control, "<All>").Nodes.Count)
        Close(control)
    End Sub
End Class
