Imports BrilaVo

Public Class LoginTests
    <Fact>
    Public Sub LoginAnswersAndSavedCookiesStayValid()
        ' The explicit code "0" replaces the session's real code, so this attempt fails on the
        ' code; Login(False) returns False and ResHtml carries the reason.
        Dim l As ZenvidexLogin = Attempt("bob", "bob123", "0")
        Assert.False(l.Login(False))
        Assert.Contains("附加码不正确", l.ResHtml)
        l = Attempt("nobody", "x")
        Assert.False(l.Login(False))
        Assert.Contains("没有这个用户", l.ResHtml)
        l = Attempt("bob", "wrong")
        Assert.False(l.Login(False))
        Assert.Contains("密码或帐号不正确", l.ResHtml)

        InFreshDatabase()
        Dim da As New Da_TB_LoginUser
        da.addNew(LoginAs("bob", "bob123"))
        Dim saved As entity_TB_LoginUser = DirectCast(da.GetList()(0), entity_TB_LoginUser)
        Dim check As New CheckLogin(saved)
        ' Check tests the saved cookies against the site, and hasLogined shows the result.
        check.Check()
        Assert.True(check.hasLogined)
        ' Changing the ABCDEF cookie value is enough to make the same check fail.
        saved.ABCDEF = "stale"
        check = New CheckLogin(saved)
        check.Check()
        Assert.False(check.hasLogined)
    End Sub
End Class
