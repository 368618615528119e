<%@ Page Language="C#" AutoEventWireup="false" Inherits="DefaultPage" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="~/UserControl_Menu.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Inventory</title></head>
<body>
    <form id="form1" runat="server">
        <uc:Menu ID="menu" runat="server" />
        <ul>
            <li><asp:HyperLink ID="lnkReceive" runat="server" Text="Receive from transfer with cost" /></li>
        </ul>
    </form>
</body>
</html>
