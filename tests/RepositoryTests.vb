Imports GalteZa

''' <summary>The repository's rules that the tree rests on, against the deployed PostgreSQL database.</summary>
Public Class RepositoryTests

    <Fact>
    Public Sub ServersSaveLoadUpdateAndDelete()
        ' NewRepository deletes every row from the three repository tables before saving the four
        ' servers, so each test starts from the same four rows whatever earlier tests left behind.
        Dim control = NewRepository()
        Dim repo = control.RepositoryItems
        ' serverLoad takes a guid, an address and a logical name; these three lookups each fill
        ' just one of them, so each key is checked against the same seeded servers.
        Dim byName = repo.serverLoad(Nothing, Nothing, Reachable)
        Assert.Equal("127.0.0.1", byName.serverAddress)
        Assert.Equal(Reachable, repo.serverLoad(byName.serverGuid, Nothing, Nothing).serverLogicalname)
        Assert.Equal(ReachableByName, repo.serverLoad(Nothing, "localhost", Nothing).serverLogicalname)
        ' An unknown guid still returns an object, only with a null address, so callers must test
        ' a field of the result rather than the result itself.
        Assert.Null(repo.serverLoad(Guid.NewGuid(), Nothing, Nothing).serverAddress)

        Dim settings = repo.IRepositoryServerToSqlLibSettings(byName)
        settings.Server_Port = 5432
        ' Passing the server's own guid makes ServerSave update that row in place: name, comment
        ' and port change, and the count under <All> stays at four.
        Assert.True(repo.ServerSave("Renamed", settings, "note", byName.serverGuid, False, Date.MinValue, Nothing))
        Dim updated = repo.serverLoad(byName.serverGuid, Nothing, Nothing)
        Assert.Equal({"Renamed", "note", "5432"}, {updated.serverLogicalname, updated.serverComments, updated.ServerPort.ToString()})
        Assert.Equal(4, repo.ServersInGroup("<All>").Rows.Count)

        ' serverDelete goes by logical name and reports whether a row went: True the first time,
        ' False once "Renamed" no longer exists.
        Assert.True(repo.serverDelete("Renamed"))
        Assert.False(repo.serverDelete("Renamed"))
        Assert.Equal(3, repo.ServersInGroup("<All>").Rows.Count)
        Close(control)
    End Sub

    <Fact>
    Public Sub GroupsNestAssignAndCountWithSubgroups()
        Dim control = NewRepository()
        Dim repo = control.RepositoryItems
        ' Nothing and an empty string are both taken as having no parent group.
        Assert.True(repo.groupSave("Child", Guid.Empty, Nothing, 0))
        Assert.True(repo.groupSave("Parent", Guid.Empty, "", 0))
        Dim child = repo.groupLoad(Guid.Empty, "Child")
        ' Saving with the existing guid and a parent name re-parents the group that was created
        ' first, rather than adding a new one.
        Assert.True(repo.groupSave("Child", child.groupGuid, "Parent", 0))
        Assert.Equal("Parent", repo.groupLoad(child.groupGuid, Nothing).parentGroupName)
        Dim names = repo.groupsLoadAll().Rows.Cast(Of DataRow).Select(Function(r) r(1).ToString()).ToList()
        ' "Child" was saved first yet comes second, so groupsLoadAll puts a parent before its
        ' subgroups; column 1 holds the group name.
        Assert.Equal({"Parent", "Child"}, names)

        Assert.True(repo.serverGroupAssign(Reachable, "Child"))
        ' A repeated assignment still returns True, and the server is not listed twice: "Child"
        ' holds Reachable and "Parent" still holds a single direct server.
        Assert.True(repo.serverGroupAssign(Reachable, "Child"))
        Assert.True(repo.serverGroupAssign(Offline, "Parent"))
        Assert.False(repo.serverGroupAssign(Offline, "No such group"))
        Assert.Equal(Reachable, repo.ServersInGroup("Child").Rows(0)("ServerLogicalName"))
        Assert.Equal(1, repo.ServersInGroup("Parent").Rows.Count)
        ' The total counts subgroups: Offline directly in Parent plus Reachable through Child
        ' gives 2, while four servers minus these two leaves 2 unassigned.
        Assert.Equal(2, repo.GetTotalServerCountForGroup("Parent"))
        Assert.Equal(2, repo.ServersInGroup("<Unassigned>").Rows.Count)

        Assert.True(repo.serverGroupUnassign(Reachable, "Child"))
        ' Unassigning reports whether a link existed, so the second call returns False; Reachable
        ' goes back to <Unassigned>, making 3.
        Assert.False(repo.serverGroupUnassign(Reachable, "Child"))
        Assert.Equal(3, repo.ServersInGroup("<Unassigned>").Rows.Count)

        Assert.True(repo.groupDelete("Parent", Nothing))
        ' Deleting the parent keeps the child group but clears its parent, and Offline's link goes
        ' with the group, so all four servers are unassigned again.
        Assert.Null(repo.groupLoad(Guid.Empty, "Child").parentGroupName)
        Assert.Equal(4, repo.ServersInGroup("<Unassigned>").Rows.Count)
        Close(control)
    End Sub

    <Fact>
    Public Sub LastConnectionStatusIsStoredByNameOrAddress()
        Dim control = NewRepository()
        Dim repo = control.RepositoryItems
        ' "localhost" is the address of ReachableByName, so the status is matched by address as
        ' well as by logical name; a key that matches no server returns False.
        Assert.True(repo.ServerLastConnectionSave("localhost", New Date(2026, 1, 2), "Online"))
        Assert.False(repo.ServerLastConnectionSave("nowhere", Now, "Online"))
        Dim row = repo.ServersInGroup("<All>").Rows.Cast(Of DataRow).Single(Function(r) r("ServerLogicalName").ToString() = ReachableByName)
        Assert.Equal("Online", row("LastConnectionStatus"))
        Assert.Equal(New Date(2026, 1, 2), row("LastConnection"))
        Close(control)
    End Sub

End Class
