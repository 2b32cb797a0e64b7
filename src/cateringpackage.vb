''' <summary>
''' Holds one catering booking as plain string properties, from the customer's contact and event
''' details to the package, guest count, notes, status and amount; no value here is typed or
''' checked.
''' </summary>
Public Class cateringpackage
    Public Property ID As String
    Public Property ordernumber As String
    Public Property fullname As String
    Public Property address As String
    Public Property mobile As String
    Public Property emailaddress As String
    Public Property orderdate As String
    Public Property eventdate As String
    Public Property time As String
    Public Property numguest As String
    Public Property package As String
    Public Property notes As String
    Public Property status As String
    Public Property amount As String
End Class
