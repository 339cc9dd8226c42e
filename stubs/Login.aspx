<%@ Page Language="VB" %>
<%-- Stand-in for the sign-in of the larger hospital program, which is not here. It checks no password: it stores the
     user code and the hospital code in the session and goes on to the Reagent Consumption page. --%>
<script runat="server">
    Protected Sub btnSignIn_Click(sender As Object, e As EventArgs)
        If txtUser.Text.Trim() <> "" AndAlso txtHospital.Text.Trim() <> "" Then
            Session("UserCode") = txtUser.Text.Trim()
            Session("HoCode") = txtHospital.Text.Trim()
            Response.Redirect("~/Indent/ReagentConsumption.aspx")
        End If
    End Sub
</script>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form id="SignIn" runat="server">
        <p>User code <asp:TextBox ID="txtUser" runat="server" /></p>
        <p>Hospital code <asp:TextBox ID="txtHospital" runat="server" /></p>
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
    </form>
</body>
</html>
