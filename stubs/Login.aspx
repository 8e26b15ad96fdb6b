<%-- Stand-in for the hospital system's sign-in: no passwords; it puts the user the form names into the session and returns to the page that sent here. --%>
<%@ Page Language="VB" %>
<script runat="server">
    Sub Page_Load()
        If Request.HttpMethod = "POST" Then
            For Each sKey As String In {"UserCode", "UserName", "HoCode", "StoreCounter"}
                Session(sKey) = Request.Form(sKey)
            Next
            Response.Redirect(If(Request.QueryString("ReturnUrl"), "~/src/POApprovalCancellation.aspx"))
        End If
    End Sub
</script>
<html><body>
<form method="post">
User code <input name="UserCode" value="U1" /> User name <input name="UserName" value="ANITA" />
Hospital <input name="HoCode" value="H1" /> Store <input name="StoreCounter" value="S1" />
<input type="submit" value="Sign in" />
</form>
</body></html>
