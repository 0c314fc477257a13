''' <summary>
''' Records ad impressions in a text file and reports a successful write back to the view given at
''' construction.
''' </summary>
Public Class ImpressionPresenter
    Private ReadOnly _view As IReceiptViewImpression

    Public Sub New(ByVal view As IReceiptViewImpression)
        _view = view
    End Sub

    ' Appends a tab-separated record to App_Data/impressions.txt; only a stored record sets the view's AdImpression.
    Public Sub AddAdImpression(ByVal adId As Short, ByVal userName As String, ByVal url As String, ByVal imageName As String, ByVal impressions As Integer, ByVal clicks As Integer)
        Dim folder As String = HttpContext.Current.Server.MapPath("~/App_Data")
        Try
            Directory.CreateDirectory(folder)
            ' Each line holds the local time in sortable "s" form, then the six arguments,
            ' tab-separated and ended by a lone line feed.
            File.AppendAllText(Path.Combine(folder, "impressions.txt"), String.Join(vbTab, DateTime.Now.ToString("s"), adId, userName, url, imageName, impressions, clicks) & vbLf)
        Catch ex As IOException
            ' A failed write leaves AdImpression unset, so the view sees no impression.
            Exit Sub
        Catch ex As UnauthorizedAccessException
            Exit Sub
        End Try
        _view.AdImpression = True
    End Sub
End Class
