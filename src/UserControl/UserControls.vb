Partial Public Class UserControl_Menu
    Inherits System.Web.UI.UserControl
End Class

Partial Public Class UserControl_Footer
    Inherits System.Web.UI.UserControl
End Class
