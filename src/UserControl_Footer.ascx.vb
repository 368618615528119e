' The footer of the inventory pages.
Partial Public Class UserControl_Footer
    Inherits UserControl
End Class
