' A plain stand-in for the Crystal report viewer, which cannot be had: it shows the document's header, lines and totals
' as LoadDocumentDetail gives them.
Partial Public Class Report_CRReportReceiveFromTransferWithCostDocument
    Inherits Page

    Protected WithEvents lbDocumentName As Label
    Protected WithEvents litHeader, litLines, litTotals As Literal

    ''' <summary>
    ''' The query-string values StaffID, InvenID, DocumentID, DocumentShopID, StaffRoleID and LangID
    ''' are converted implicitly to Integer where they are passed.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objDB As New CDBUtil
        Dim formatObject As New FormatClass
        Dim docData As New Document_Data
        Dim msgAlert As String = ""
        Dim inventories As New List(Of ListInventory_Data)
        Dim langID As Integer = Request.QueryString("LangID")
        ' All database work happens inside this block. The rendering below uses only docData,
        ' formatObject and inventories after the connection is closed.
        Using objCnn As MySqlConnection = objDB.EstablishConnection
            Dim objInv As New POSInventoryPOROModule.POSInventoryPOROModule(objDB, objCnn, Request.QueryString("StaffID"), Request.QueryString("InvenID"), langID)
            ' The load also records StaffID as holding the document. On failure, only the message
            ' is shown.
            If Not objInv.LoadDocumentDetail(Request.QueryString("DocumentID"), Request.QueryString("DocumentShopID"), False, 0, 0, docData, msgAlert) Then
                lbDocumentName.Text = HttpUtility.HtmlEncode(msgAlert)
                Exit Sub
            End If
            Call New UtilityFunction().FormatParam(formatObject, langID, objCnn)
            objInv.ListInventoryName(Request.QueryString("StaffRoleID"), docData.DocumentTypeID, inventories, msgAlert)
        End Using
        ' Documents.Status has only the values 0 to 2, so a void document (-1) finds no item and
        ' shows "-".
        Dim status As ListItem_Data = Documents.Status(langID).Find(Function(item) item.Value = docData.DocumentStatus)
        ' With no language row, CurrencyFormat stays empty and Decimal.ToString falls back to the
        ' general format.
        Dim money As Func(Of Decimal, String) = Function(value) value.ToString(formatObject.CurrencyFormat, CultureInfo.InvariantCulture)
        ' Every value is HTML-encoded before it goes into a cell.
        Dim cell As Func(Of Object, String) = Function(value) "<td>" & HttpUtility.HtmlEncode(value) & "</td>"
        ' An inventory ID that is not in the list gives Nothing.
        Dim inventoryName As Func(Of Integer, String) = Function(id) inventories.Where(Function(item) item.InventoryID = id).Select(Function(item) item.InventoryName).FirstOrDefault()

        lbDocumentName.Text = HttpUtility.HtmlEncode(docData.DocumentTypeName)
        litHeader.Text = "<table><tr><td>Document no.</td>" & cell(docData.DocumentNumber) & "<td>Status</td>" & cell(If(status Is Nothing, "-", status.Text)) _
            & "<td>Date</td>" & cell(docData.DocumentDate.ToString("dd/MM/yyyy")) & "</tr><tr><td>Ref. no.</td>" & cell(docData.DocumentRefNumber) _
            & "<td>From inventory</td>" & cell(inventoryName(docData.DocumentFromInventoryID)) & "<td>To inventory</td>" & cell(inventoryName(docData.DocumentToInventoryID)) _
            & "</tr><tr><td>Note</td>" & cell(docData.DocumentNote) & "</tr></table>"
        For ndx As Integer = 0 To docData.DocDetailList.Count - 1
            With docData.DocDetailList(ndx)
                ' Indexing the string "NEV" turns VAT type 0, 1 or 2 into N, E or V. The last cell
                ' is the net price plus VAT.
                litLines.Text &= "<tr>" & cell(ndx + 1) & cell(.MaterialCode) & cell(.MaterialName) & cell(.Amount.ToString(formatObject.MaterialQtyFormat, CultureInfo.InvariantCulture)) _
                    & cell(.UnitName) & cell(money(.PricePerUnit)) & cell(money(.MaterialDiscount)) & cell("NEV"(.MaterialVATType)) & cell(money(.MaterialNetPrice + .MaterialVAT)) & "</tr>"
            End With
        Next
        ' These are the totals summed by LoadDocumentDetail.
        With docData.DocSummary
            litTotals.Text = "<table><tr><td>Sub total</td>" & cell(money(.SubTotal)) & "</tr><tr><td>Discount</td>" & cell(money(.Discount)) _
                & "</tr><tr><td>Net price</td>" & cell(money(.NetPrice)) & "</tr><tr><td>VAT</td>" & cell(money(.TotalVAT)) _
                & "</tr><tr><td>Grand total</td>" & cell(money(.GrandTotal)) & "</tr></table>"
        End With
    End Sub
End Class
