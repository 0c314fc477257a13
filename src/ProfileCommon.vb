Namespace Obsalia
    ''' <summary>
    ''' Profile type with no properties of its own beyond those ProfileBase provides.
    ''' </summary>
    Public Class ProfileCommon
        Inherits System.Web.Profile.ProfileBase
    End Class
End Namespace
