' Carries one tray food item, with its category, name and price, all as strings.
Imports System.Web.Mvc
Imports System.ComponentModel.DataAnnotations

Public Class partytrays
    Public Property ID As String
    Public Property foodcat As String
    Public Property foodname As String
    Public Property foodprice As String
End Class
