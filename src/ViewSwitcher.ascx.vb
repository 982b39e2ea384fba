Public Class ViewSwitcher
    Inherits System.Web.UI.UserControl
End Class
