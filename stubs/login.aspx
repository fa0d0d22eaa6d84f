<%@ Page Language="vb" %>
<%-- Stand-in for the sign-in page outside these files: a Usuario goes into Session("Usuario"),
     then back to Pagina; with none, a form asks for it. No password is checked. --%>
<script runat="server">
    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Request("Usuario") <> "" Then
            Session("Usuario") = Request("Usuario")
            Response.Redirect(Request("Pagina"))
        End If
    End Sub
</script>
<html>
<body>
    <form method="get">
        Usuario <input name="Usuario" />
        <input type="hidden" name="Pagina" value="<%= Server.HtmlEncode(Request("Pagina")) %>" />
        <input type="submit" value="Entrar" />
    </form>
</body>
</html>
