' The menu of the inventory pages: home, with the signed-in staff member's parameters, and sign out.
Partial Public Class UserControl_Menu
    Inherits UserControl

    Protected WithEvents lnkHome As HyperLink

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lnkHome.NavigateUrl = "~/default.aspx?LangID=" & Request.QueryString("LangID") & "&StaffID=" & Request.QueryString("StaffID") _
            & "&StaffRoleID=" & Request.QueryString("StaffRoleID") & "&InvenID=" & Request.QueryString("InvenID")
    End Sub
End Class
