' The materials, each chosen by its code for the edit row of the page that opened this one (selMaterial=1&MaterialCode=...).
Partial Public Class SearchMaterials
    Inherits PickListPage

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Using objCnn As MySqlConnection = objDB.EstablishConnection
            For Each row As DataRow In objDB.List("SELECT MaterialCode, MaterialName FROM materials ORDER BY MaterialCode", objCnn).Rows
                AddPick("Action=" & Request.QueryString("Action") & "&selMaterial=1&MaterialCode=" & HttpUtility.UrlEncode(row("MaterialCode")) _
                        & "&DocumentID=" & Request.QueryString("DocumentID") & "&DocumentShopID=" & Request.QueryString("DocumentShopID"), row("MaterialCode"), row("MaterialName"))
            Next
        End Using
    End Sub
End Class
