Imports System.Net.Http
Imports Xunit

''' <summary>
''' The "site" collection gives these tests the same Site fixture, and so the same server and data
''' files, as the other test classes; xUnit runs tests in one collection one at a time.
''' </summary>
<Collection("site")>
Public Class AdminTests
    Private ReadOnly site As Site

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    ' Places an order of two trays, checks it out and returns its order number.
    Private Function PlaceOrder() As String
        Dim client = site.NewClient()
        Site.Submit(client, "/Home/ordertolist/1", "foodqty", "1")
        Site.Submit(client, "/Home/ordertolist/3", "foodqty", "1")
        Site.Checkout(client)
        ' The new customer is read as the last "customer" element, so checkout is expected to
        ' append its record at the end of the file.
        Return site.Records("customerinfo.xml", "customer").Last().Element("ordernumber").Value
    End Function

    ' A browser logged in as the admin.
    Private Function Admin() As HttpClient
        ' Single requires the user file to hold exactly one user; its first and second child
        ' elements are taken, by position, as username and password.
        Dim user = site.Records("userpass.xml", "user").Single().Elements().ToList()
        Dim client = site.NewClient()
        Dim page = Site.Submit(client, "/Home/secpassage", "username", user(0).Value, "password", user(1).Value)
        Assert.Contains("Log in successful.", page)
        ' A successful login must land on a page that links to both admin lists.
        Assert.Contains("href=""/Home/foodorderdetails""", page)
        Assert.Contains("href=""/Home/cateringbookinglist""", page)
        Return client
    End Function

    <Fact>
    Public Sub OnlyTheRightPasswordOpensTheAdminPages()
        Dim number = PlaceOrder()
        Dim client = site.NewClient()
        ' A wrong password must keep this client on the login page, with a failure message.
        Dim page = Site.Submit(client, "/Home/secpassage", "username", "admin", "password", "wrong")
        Assert.Contains("Log in failed.", page)
        Assert.Contains("<h1>Log In</h1>", page)
        ' Without a login, both the open-order list and a status post for the order answer with
        ' the login page instead.
        Assert.Contains("<h1>Log In</h1>", Site.GetPage(client, "/Home/foodorderdetails"))
        Assert.Contains("<h1>Log In</h1>", Site.Submit(client, "/Home/processorder/" & number, "orderstatus", "DELIVERED"))
        ' The refused post must leave the order's status as written at checkout.
        Assert.Equal("OPEN ORDER", site.Records("customerinfo.xml", "customer").Last().Element("orderstatus").Value)
        ' The same order does show to a logged-in admin, so the earlier refusals came from the
        ' password and not from a missing order.
        Assert.Contains(number, Site.GetPage(Admin(), "/Home/foodorderdetails"))
    End Sub

    <Fact>
    Public Sub OpenOrdersListAnOrderAndItsLines()
        Dim number = PlaceOrder()
        Dim client = Admin()
        ' The open-order list links each order to its lines through its order number.
        Assert.Contains("href=""/Home/foodorderlist/" & number & """", Site.GetPage(client, "/Home/foodorderdetails"))
        Dim lines = Site.GetPage(client, "/Home/foodorderlist/" & number)
        Assert.Contains("Baked Macaroni Tray", lines)
        Assert.Contains("Fried Chicken Tray", lines)
    End Sub

    <Fact>
    Public Sub ProcessingAnOrderSetsItsStatusInBothFilesAndTakesItOffTheOpenList()
        Dim number = PlaceOrder()
        Dim client = Admin()
        Assert.Contains("Ana Cruz", Site.GetPage(client, "/Home/processorder/" & number))
        Dim page = Site.Submit(client, "/Home/processorder/" & number, "orderstatus", "DELIVERED")
        Assert.Contains("Order information processed successfully", page)
        ' The page returned after processing must no longer list the order, since it is no longer
        ' open.
        Assert.DoesNotContain(number, page)
        Assert.Equal("DELIVERED", site.Records("customerinfo.xml", "customer").Single(Function(c) c.Element("ordernumber").Value = number).Element("orderstatus").Value)
        ' Both trays of the placed order are separate lines in foodorder.xml, and each must carry
        ' the new status.
        Dim lines = site.Records("foodorder.xml", "Order").Where(Function(o) o.Element("ordernumber").Value = number).ToList()
        Assert.Equal(2, lines.Count)
        Assert.All(lines, Sub(o) Assert.Equal("DELIVERED", o.Element("orderstatus").Value))
    End Sub

    <Fact>
    Public Sub BookingListLeadsToTheBookingInFull()
        Site.Book(site.NewClient(), "50", "SIGNATURE")
        ' The @ID axis property reads the ID attribute of the newest booking.
        Dim id = site.Records("cateringpackage.xml", "package").Last().@ID
        Dim client = Admin()
        Assert.Contains("href=""/Home/cateringbookingdetails/" & id & """", Site.GetPage(client, "/Home/cateringbookinglist"))
        Dim details = Site.GetPage(client, "/Home/cateringbookingdetails/" & id)
        Assert.Contains("<td>SIGNATURE</td>", details)
        ' The details page must show the chosen package and an amount cell of 25000 for this
        ' 50-guest booking.
        Assert.Contains("<td>25000</td>", details)
    End Sub
End Class
