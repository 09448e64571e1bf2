<%@ Page Language="VB" %>
<%--
  Stand-in for the hospital system's sign-in, which is not part of this code. It takes a user code, checks it
  against the users table and sets the session values the pages read, then returns to the page it came from.
  run.sh copies it into the site (src/) so that it runs in the same ASP.NET application as the pages.
--%>
<script runat="server">
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Dim userCode As String = Request("user")
        If String.IsNullOrEmpty(userCode) Then Return
        Dim users As Data.DataTable = Cylaza.Mediware.CAS.SqlDataLayer.SqlHelper.Query(
            "SELECT us_code, usc_name, mh_code, cn_code FROM users WHERE us_code = @us", "us", userCode.Trim())
        If users.Rows.Count = 0 Then
            lblMessage.Text = "Unknown user"
            Return
        End If
        Session("UserCode") = users.Rows(0)("us_code").ToString()
        Session("UserName") = users.Rows(0)("usc_name").ToString()
        Session("HoCode") = users.Rows(0)("mh_code").ToString()
        Session("IpCounter") = users.Rows(0)("cn_code").ToString()
        Dim returnUrl As String = Request("ReturnUrl")
        Response.Redirect(If(String.IsNullOrEmpty(returnUrl) OrElse Not returnUrl.StartsWith("/"), "~/Disbillpayeealloc.aspx", returnUrl))
    End Sub
</script>
<html>
<head><title>Sign in</title></head>
<body>
    <form method="post" runat="server">
        User code <input type="text" name="user" autofocus="autofocus" />
        <input type="submit" value="Sign in" />
        <asp:Label ID="lblMessage" runat="server" />
    </form>
</body>
</html>
