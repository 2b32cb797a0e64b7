''' <summary>
''' Holds the customer record of one checked-out food order as string properties: contact details,
''' order number, total, delivery date and time, and order status.
''' </summary>
Public Class customerinformation
    Public Property ID As String
    Public Property ordernumber As String
    Public Property Fullname As String
    Public Property Address As String
    Public Property Mobile As String
    Public Property email As String
    Public Property Total As String
    Public Property orderdate As String
    Public Property deliverydate As String
    Public Property deliverytime As String
    Public Property orderstatus As String
End Class
