<%@ Control Language="C#" AutoEventWireup="false" Inherits="UserControl_Menu" %>
<div class="menu">
    <asp:HyperLink ID="lnkHome" runat="server" Text="Home" /> |
    <asp:HyperLink ID="lnkLogout" runat="server" NavigateUrl="~/logout.aspx" Text="Sign out" />
</div>
