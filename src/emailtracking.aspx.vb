' Logs an ad impression the first time this page loads without a postback, then redirects the
' browser. The redirect target depends on _isBannerTracked, which only the AdImpression setter
' writes, and on the "checkbox" query value. Init must create the presenter before Load uses it.
Imports System.Web
Imports System.Web.HttpUtility
Imports System.Web.Security
Imports System.Web.UI.WebControls
Imports System.Web.Configuration
Public Class Obsalia_EmailTracking
    Inherits MinoLix.Web.UI.BasePage
    Implements System.Web.SessionState.IRequiresSessionState, IReceiptViewImpression

#Region "Variables"
    Dim impressionPresenter As ImpressionPresenter
#End Region

#Region "Page Properties"
    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

#End Region
#Region "Page Events"
    Protected Sub Obsalia_EmailTracking_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        ' The page passes itself to the presenter as its view.
        impressionPresenter = New ImpressionPresenter(Me)
    End Sub

    ''' <summary>
    ''' The page object is created anew for each request, so this guard only stops a repeat Load on
    ''' the same object.
    ''' </summary>
    Private pageLoadCount As Integer = 0

    Protected Sub Obsalia_EmailTracking_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If (Page.IsPostBack = True) Then
            'Do nothing
        Else
            If (Not pageLoadCount = 0) Then Exit Sub
            ' This call runs before _isBannerTracked is read, so a value set through AdImpression
            ' during the call decides the redirect.
            impressionPresenter.AddAdImpression(1, Profile.UserName, HttpContext.Current.Request.Url.AbsoluteUri, "ObsaliaReview256x163.jpg", 1, 0)
            pageLoadCount = 1
            Dim OnlineMailFaxReceipt As String = Me.Request.QueryString("checkbox")
            ' The flag defaults to False, so if it is never set the request goes to the error
            ' page. Each redirect passes False, so the response is not ended and the page
            ' lifecycle continues.
            If (_isBannerTracked = True) Then
                ' The string is compared as a number: "1" or "1.0" goes to the online page, a
                ' missing parameter or non-numeric text goes to mail/fax.
                If (IsNumeric(OnlineMailFaxReceipt) AndAlso OnlineMailFaxReceipt = 1) Then
                    'Redirect to Online Receipt Page
                    HttpContext.Current.Response.Redirect("~/Obsalia/User/OnlineReceipt.aspx", False)
                Else
                    'Redirect to Mail/Fax Receipt Page
                    HttpContext.Current.Response.Redirect("~/Obsalia/User/MailFaxReceipt.aspx", False)
                End If
            Else
                'Redirect to General Error Page
                HttpContext.Current.Response.Redirect("~/Errors/Default.aspx", False)
            End If
        End If

    End Sub
#End Region

#Region "Member variables"
    Private _isBannerTracked As Boolean
#End Region

#Region "Implementation of IReceiptViewImpression"
    ''' <summary>
    ''' The setter is write-only and is the only code shown that changes _isBannerTracked.
    ''' </summary>
    Public WriteOnly Property AdImpression() As Boolean Implements IReceiptViewImpression.AdImpression
        Set(ByVal value As Boolean)
            _isBannerTracked = value
        End Set
    End Property
#End Region

End Class
