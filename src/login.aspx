<%@ Page Language="C#" AutoEventWireup="false" Inherits="Login" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Sign in</title></head>
<body>
    <form id="form1" runat="server">
        <p>Stand-in sign-in: the real sign-in service is not part of this site.</p>
        <asp:DropDownList ID="ddlStaff" runat="server" />
        <asp:DropDownList ID="ddlLang" runat="server">
            <asp:ListItem Value="1" Text="ไทย" />
            <asp:ListItem Value="2" Text="English" />
        </asp:DropDownList>
        <asp:Button ID="btnSignIn" runat="server" Text="Sign in" />
    </form>
</body>
</html>
