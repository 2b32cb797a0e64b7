''' <summary>
''' Carries one tray order line as plain strings; Subtotal is stored here rather than derived from
''' Quantity and Price.
''' </summary>
Public Class trayoder

    Public Property ID As String
    Public Property foodtag As String
    Public Property Food As String
    Public Property Quantity As String
    Public Property Price As String
    Public Property Subtotal As String
    Public Property orderstatus As String
    Public Property ordernumber As String
    Public Property orderdate As String

End Class
