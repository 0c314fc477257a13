''' <summary>
''' Write-only flag through which a presenter tells a view an impression was recorded.
''' </summary>
Public Interface IReceiptViewImpression
    WriteOnly Property AdImpression() As Boolean
End Interface
