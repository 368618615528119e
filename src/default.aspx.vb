' The home of the inventory pages: the menu and the link that opens the receive page with the staff member's parameters.
Partial Public Class DefaultPage
    Inherits Page

    Protected WithEvents lnkReceive As HyperLink

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lnkReceive.NavigateUrl = "ReceiveFromTransferWithCostDocument.aspx" & Request.Url.Query & "&DocumentTypeID=25&TranferDocumentTypeID=3"
    End Sub
End Class
