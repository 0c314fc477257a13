' Sends real requests through nginx and Mono's FastCGI server, as started by "./run.sh test".
Public Class EmailTrackingTests
    ''' <summary>
    ''' This is the same file the presenter appends to, reached four directories up from the test
    ''' output folder.
    ''' </summary>
    Private Shared ReadOnly Store As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/impressions.txt")

    Private Shared Function RedirectOf(ByVal query As String) As String
        Dim request As HttpWebRequest = WebRequest.Create("http://127.0.0.1:8080/emailtracking.aspx" & query)
        ' Redirects are not followed, so the response's own Location header is returned.
        request.AllowAutoRedirect = False
        Using response As WebResponse = request.GetResponse()
            Return response.Headers("Location")
        End Using
    End Function

    <Fact>
    Public Sub OnlineCheckboxRecordsTheRequestAndRedirectsToOnlineReceipt()
        ' A fresh GUID makes the query unique, so the store lookup can only match this request.
        Dim query As String = "?checkbox=1&n=" & Guid.NewGuid().ToString("N")
        Assert.Equal("/Obsalia/User/OnlineReceipt.aspx", RedirectOf(query))
        Assert.Contains("/emailtracking.aspx" & query & vbTab, File.ReadAllText(Store))
    End Sub

    <Fact>
    Public Sub MissingOrNonNumericCheckboxRedirectsToMailFaxReceipt()
        ' Both an absent and a non-numeric checkbox value expect the mail/fax receipt.
        Assert.Equal("/Obsalia/User/MailFaxReceipt.aspx", RedirectOf(""))
        Assert.Equal("/Obsalia/User/MailFaxReceipt.aspx", RedirectOf("?checkbox=on"))
    End Sub

    <Fact>
    Public Sub UnwritableStoreRedirectsToErrorPage()
        If File.Exists(Store) Then File.Move(Store, Store & ".kept")
        ' A directory at the store's path makes the append fail; any existing file is set aside
        ' first and restored afterwards.
        Directory.CreateDirectory(Store)
        Try
            Assert.Equal("/Errors/Default.aspx", RedirectOf("?checkbox=1"))
        Finally
            Directory.Delete(Store)
            If File.Exists(Store & ".kept") Then File.Move(Store & ".kept", Store)
        End Try
    End Sub
End Class
