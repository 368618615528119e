<%@ Page Language="C#" AutoEventWireup="false" Inherits="Report_CRReportReceiveFromTransferWithCostDocument" %>
<%-- A plain stand-in for the Crystal report viewer, which cannot be had: the document's header, lines and totals as a page. --%>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>Receive from transfer with cost</title></head>
<body>
    <form id="form1" runat="server">
        <h2><asp:Label ID="lbDocumentName" runat="server" /></h2>
        <asp:Literal ID="litHeader" runat="server" />
        <table border="1" cellpadding="3" style="border-collapse: collapse; width: 100%;">
            <tr><th>No.</th><th>Code</th><th>Material name</th><th>Amount</th><th>Unit</th><th>Price per unit</th><th>Discount</th><th>VAT</th><th>Total</th></tr>
            <asp:Literal ID="litLines" runat="server" />
        </table>
        <asp:Literal ID="litTotals" runat="server" />
    </form>
</body>
</html>
