' The documents that the receive page is opened with: Action=7 the approved transfers into this inventory that no document
' receives yet, each making a receive document (Action=4); Action=8 the page's own documents of this inventory, each opened at Action=2.
Partial Public Class SearchTranferOrRequestDocument
    Inherits PickListPage

    ''' <summary>
    ''' Any Action other than 7 takes the second branch, which lists the page's own documents, so
    ''' Action=8 is not tested for explicitly.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Status names in the request's language; AddRow looks up each document's status text in
        ' this list.
        Dim statusNames As List(Of ListItem_Data) = Documents.Status(Request.QueryString("LangID"))
        Using objCnn As MySqlConnection = objDB.EstablishConnection
            If Request.QueryString("Action") = 7 Then
                ' A transfer is listed only while no receive document, other than a cancelled one
                ' (status -1), refers to it through DocumentRefID and DocumentRefShopID;
                ' cancelling its receive document therefore puts the transfer back in this list.
                For Each row As DataRow In objDB.List("SELECT t.*, f.InventoryName FROM document t JOIN inventory f ON f.InventoryID=t.FromInventoryID " &
                        "WHERE t.DocumentTypeID=@p0 AND t.ToInventoryID=@p1 AND t.DocumentStatus=2 AND NOT EXISTS " &
                        "(SELECT 1 FROM document r WHERE r.DocumentRefID=t.DocumentID AND r.DocumentRefShopID=t.ShopID AND r.DocumentStatus<>-1) ORDER BY t.DocumentID",
                        objCnn, Request.QueryString("TranferDocumentTypeID"), Request.QueryString("InvenID")).Rows
                    ' The link asks the receive page to create a document from this transfer, with
                    ' RefDocumentShopID carrying the transfer's FromInventoryID.
                    AddRow("Action=4&DocumentID=" & row("DocumentID") & "&DocumentShopID=" & row("ShopID") & "&DocumentStatus=" & row("DocumentStatus") _
                           & "&InvID=" & row("ToInventoryID") & "&RefDocumentShopID=" & row("FromInventoryID"), row, statusNames)
                Next
            Else
                ' Newest first; a document's ShopID is matched against the InvenID of the request.
                For Each row As DataRow In objDB.List("SELECT d.*, f.InventoryName FROM document d JOIN inventory f ON f.InventoryID=d.FromInventoryID " &
                        "WHERE d.DocumentTypeID=@p0 AND d.ShopID=@p1 ORDER BY d.DocumentID DESC", objCnn, Request.QueryString("DocumentTypeID"), Request.QueryString("InvenID")).Rows
                    AddRow("Action=2&DocumentID=" & row("DocumentID") & "&DocumentShopID=" & row("ShopID"), row, statusNames)
                Next
            End If
        End Using
    End Sub

    Private Sub AddRow(ByVal action As String, ByVal row As DataRow, ByVal statusNames As List(Of ListItem_Data))
        ' Find returns Nothing when no name has the row's DocumentStatus, and the cell then shows
        ' a dash rather than failing.
        Dim status As ListItem_Data = statusNames.Find(Function(item) item.Value = row("DocumentStatus"))
        ' The cells are the document number as the link text, the date as day/month/year, the
        ' source inventory's name and the status text.
        AddPick(action, row("DocumentNumber"), CDate(row("DocumentDate")).ToString("dd/MM/yyyy"), row("InventoryName"), If(status Is Nothing, "-", status.Text))
    End Sub
End Class

' A page that lists choices for the page that opened it (RequestFormID): each choice opens that page with its action and the staff's parameters.
Public Class PickListPage
    Inherits Page

    ''' <summary>
    ''' Collects the table's HTML; each AddPick call appends one row.
    ''' </summary>
    Protected WithEvents litRows As Literal
    Protected objDB As New CDBUtil

    ''' <summary>
    ''' The first cell becomes the link and the rest become plain cells, so at least one cell must
    ''' be passed.
    ''' </summary>
    Protected Sub AddPick(ByVal action As String, ByVal ParamArray cells() As String)
        ' The staff's parameters are passed on unchanged, so the opened page keeps the same
        ' language, staff, role, document types and inventory.
        Dim url As String = Request.QueryString("RequestFormID") & ".aspx?" & action & "&LangID=" & Request.QueryString("LangID") _
            & "&StaffID=" & Request.QueryString("StaffID") & "&StaffRoleID=" & Request.QueryString("StaffRoleID") _
            & "&DocumentTypeID=" & Request.QueryString("DocumentTypeID") & "&TranferDocumentTypeID=" & Request.QueryString("TranferDocumentTypeID") _
            & "&InvenID=" & Request.QueryString("InvenID")
        ' The address and every cell are HTML-encoded, so a name such as 'Cups <12 oz>' shows as
        ' text; a click first calls the page script's pick with the address, and its return value
        ' decides whether the link is also followed.
        litRows.Text &= "<tr><td><a href=""" & HttpUtility.HtmlAttributeEncode(url) & """ onclick=""return pick(this.href)"">" & HttpUtility.HtmlEncode(cells(0)) & "</a></td>" _
            & String.Concat(cells.Skip(1).Select(Function(cell) "<td>" & HttpUtility.HtmlEncode(cell) & "</td>")) & "</tr>"
    End Sub
End Class
