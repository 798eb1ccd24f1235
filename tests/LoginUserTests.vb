Imports System.IO
Imports BrilaVo

Friend Module Folders
    ' A new working folder holding a copy of the program's empty ZENVIDEX.mdb.
    Friend Sub InFreshDatabase()
        ' A new folder for each call, so tests never share one database file.
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(dir)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZENVIDEX.mdb"), Path.Combine(dir, "ZENVIDEX.mdb"))
        ' The data access opens ZENVIDEX.mdb by relative path, so changing the working folder
        ' chooses the copy.
        Environment.CurrentDirectory = dir
    End Sub
End Module

Public Class LoginUserTests
    ''' <summary>
    ''' Finds a user by name in the list, or gives Nothing when no entry has that name.
    ''' </summary>
    Private Shared Function Find(ByVal list As ArrayList, ByVal name As String) As entity_TB_LoginUser
        For Each e As entity_TB_LoginUser In list
            If e.UserName = name Then Return e
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub SavedUsersAreAddedUpdatedMadeDefaultAndDeleted()
        InFreshDatabase()
        Dim da As New Da_TB_LoginUser
        Dim alice As New entity_TB_LoginUser With {.UserName = "alice", .Pass = "p1", .ABCDEF = "a", .QWERTOP = "q", .Userid = "1", .Default = &HFF}
        Dim bob As New entity_TB_LoginUser With {.UserName = "鲍勃", .Pass = "p", .ABCDEF = "b", .QWERTOP = "q", .Userid = "2"}
        ' Malformed SQL makes ExecuteBool return False instead of throwing.
        Assert.False(da.ExecuteBool("Select From"))
        Assert.True(da.addNew(alice))
        Assert.True(da.addNew(bob))
        alice.Pass = "p2"
        ' Update returns the number of rows changed: 1 for a saved name, 0 for an unknown one.
        Assert.Equal(1, da.Update(alice))
        Assert.Equal(0, da.Update(New entity_TB_LoginUser With {.UserName = "nobody"}))

        bob.Default = &HFF
        ' SetDef makes the given user default and clears the flag of the user who had it, so only
        ' one user reads 255 afterwards.
        Assert.True(da.SetDef(bob))
        Dim list As ArrayList = da.GetList()
        Assert.Equal(2, list.Count)
        Assert.Equal("p2", Find(list, "alice").Pass)
        Assert.Equal(0, Find(list, "alice").Default)
        Assert.Equal(255, Find(list, "鲍勃").Default)
        ' Names in Chinese and the Userid are stored and read back unchanged.
        Assert.Equal("2", Find(list, "鲍勃").Userid)

        Assert.True(da.Del(alice))
        Assert.Null(Find(da.GetList(), "alice"))

        ' Replacing the database with an empty file makes GetList return Nothing, and StrError
        ' names the table it could not read.
        File.WriteAllBytes("ZENVIDEX.mdb", New Byte() {})
        Assert.Null(da.GetList())
        Assert.Contains("TB_LoginUser", da.StrError)
    End Sub
End Class
