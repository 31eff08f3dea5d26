<%@ Page Language="VB" %>
<%-- Stand-in for the larger program's sign-in page, which this repository doesn't hold: it takes a user code,
     looks the user up in CRMUSERS, sets the session as the CRM pages read it and goes on to the tickets screen. --%>
<script runat="server">
    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using con As New Npgsql.NpgsqlConnection(System.Web.Configuration.WebConfigurationManager.ConnectionStrings("CRM").ConnectionString),
              cmd As New Npgsql.NpgsqlCommand("SELECT HO_CODE, US_NAME FROM CRMUSERS WHERE US_CODE = @code", con)
            cmd.Parameters.AddWithValue("code", txtUserCode.Text.Trim())
            con.Open()
            Using reader As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                If Not reader.Read() Then
                    lblMessage.Text = "Unknown user code."
                    Exit Sub
                End If
                Session("HoCode") = reader.GetString(0)
                Session("UserCode") = txtUserCode.Text.Trim()
                Session("UserName") = reader.GetString(1)
            End Using
        End Using
        Response.Redirect("~/CRM/CRMTickets.aspx")
    End Sub
</script>
<!DOCTYPE html>
<html>
<head runat="server"><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        User code: <asp:TextBox ID="txtUserCode" runat="server" />
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" OnClick="btnSignIn_Click" />
        <asp:Label ID="lblMessage" runat="server" ForeColor="Red" />
    </form>
</body>
</html>
