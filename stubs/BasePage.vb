' Stand-in for the maker's web framework, which is not to be had: a plain page base class.
Namespace MinoLix.Web.UI
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class
End Namespace
