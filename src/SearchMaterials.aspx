<%@ Page Language="C#" AutoEventWireup="false" Inherits="SearchMaterials" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Search materials</title></head>
<body>
    <form id="form1" runat="server">
        <table border="1" cellpadding="3" style="border-collapse: collapse;">
            <tr><th>Code</th><th>Material name</th></tr>
            <asp:Literal ID="litRows" runat="server" />
        </table>
    </form>
    <script>
        // Opens the choice in the window that opened this one, and closes this one.
        function pick(url) {
            if (window.opener) { window.opener.location.href = url; window.close(); } else { location.href = url; }
            return false;
        }
    </script>
</body>
</html>
