' Signs the staff member out and leads to the sign-in page.
Partial Public Class Logout
    Inherits Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        FormsAuthentication.SignOut()
        Response.Redirect("login.aspx")
    End Sub
End Class
