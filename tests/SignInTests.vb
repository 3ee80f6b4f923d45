Imports Xunit

Public Class SignInTests
    <Fact>
    Public Sub PageListsTodaysTestsOfTheSignedInOutletAfterSignIn()
        Dim site As New LabSite()
        site.AddTest("100001", "HB-" & site.Outlet)
        ' This test is booked at another outlet, X plus the same suffix, and must not appear in
        ' the list.
        site.AddTest("100002", "GLU-" & site.Outlet, outlet:="X" & site.Outlet.Substring(1))

        ' With no session yet, the page redirects to the sign-in page.
        Assert.Equal("/Login.aspx", site.Open().AbsolutePath)
        site.SignIn()

        Assert.Contains("HB-" & site.Outlet, site.Html)
        Assert.DoesNotContain("GLU-" & site.Outlet, site.Html)
    End Sub
End Class
