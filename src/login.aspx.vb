' A stand-in for the sign-in service, which is not rebuilt: it signs in the chosen staff member with forms authentication.
Partial Public Class Login
    Inherits Page

    Protected WithEvents ddlStaff, ddlLang As DropDownList
    Protected WithEvents btnSignIn As Button
    Private objDB As New CDBUtil

    ''' <summary>
    ''' The staff list is filled on first load only; on post-back, view state keeps its items and
    ''' the selection.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Using objCnn As MySqlConnection = objDB.EstablishConnection
                For Each row As DataRow In objDB.List("SELECT StaffID, CONCAT(StaffFirstName, ' ', StaffLastName) AS StaffName FROM staffs ORDER BY StaffID", objCnn).Rows
                    ddlStaff.Items.Add(New ListItem(row("StaffName"), row("StaffID")))
                Next
            End Using
        End If
    End Sub

    Protected Sub btnSignIn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSignIn.Click
        Using objCnn As MySqlConnection = objDB.EstablishConnection
            ' The selected StaffID must exist, or Rows(0) fails; this row supplies the role and
            ' inventory that every later page gets in its query string.
            Dim staff As DataRow = objDB.List("SELECT StaffID, StaffRoleID, InventoryID FROM staffs WHERE StaffID=@p0", objCnn, ddlStaff.SelectedValue).Rows(0)
            ' A session cookie only; the receive page turns away a query whose StaffID differs
            ' from the signed-in one.
            FormsAuthentication.SetAuthCookie(staff("StaffID").ToString(), False)
            Response.Redirect("default.aspx?LangID=" & ddlLang.SelectedValue & "&StaffID=" & staff("StaffID") & "&StaffRoleID=" & staff("StaffRoleID") & "&InvenID=" & staff("InventoryID"))
        End Using
    End Sub
End Class
