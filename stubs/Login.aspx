<%@ Page Language="VB" %>
<%-- Stand-in for the hospital system's sign-in, which is not rebuilt here. It takes the codes given into the
     session (no lab outlet where its code is left blank) and goes back to the page that sent the user here.
     start.sh copies it into the site. --%>
<script runat="server">
    Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Request.HttpMethod = "POST" Then
            Session("UserCode") = Request.Form("UserCode")
            Session("UserName") = Request.Form("UserName")
            Session("HoCode") = Request.Form("HoCode")
            If Request.Form("LbCode") <> "" Then Session("LbCode") = Request.Form("LbCode")
            Response.Redirect(If(Request.QueryString("ReturnUrl"), "~/LabResult/SampleCancellation.aspx"))
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form method="post">
        <p>User code <input name="UserCode" /></p>
        <p>User name <input name="UserName" /></p>
        <p>Hospital code <input name="HoCode" /></p>
        <p>Lab outlet code <input name="LbCode" /></p>
        <p><input type="submit" value="Sign in" /></p>
    </form>
</body>
</html>
