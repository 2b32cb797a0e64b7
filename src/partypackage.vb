' Carries one party package record as four string properties with no behaviour of its own.
Imports System.Web.Mvc
Imports System.ComponentModel.DataAnnotations

Public Class partypackage
    Public Property ID As String
    Public Property packname As String
    Public Property packdescription As String
    Public Property packprice As String
End Class
