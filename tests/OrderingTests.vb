Imports Xunit

<Collection("site")>
Public Class OrderingTests
    Private ReadOnly site As Site

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    ''' <summary>
    ''' The newest order line is taken to be the last "Order" element, since each addition is
    ''' expected to be appended.
    ''' </summary>
    Private Function LastLine() As XElement
        Return site.Records("foodorder.xml", "Order").Last()
    End Function

    <Fact>
    Public Sub TrayMenuListsEveryTrayWithItsOrderLink()
        Dim page = Site.GetPage(site.NewClient(), "/Home/foodtraymenu")
        For Each food In site.Records("partytrays.xml", "food")
            Assert.Contains(food.Element("foodname").Value, page)
            Assert.Contains("href=""/Home/ordertolist/" & food.@ID & """", page)
        Next
    End Sub

    <Fact>
    Public Sub AddingATrayWritesAnOpenLineAndShowsTheCart()
        Dim page = Site.Submit(site.NewClient(), "/Home/ordertolist/3", "foodqty", "2")
        Dim line = LastLine()
        ' The first six child elements are compared by position: type code, name, quantity, unit
        ' price, subtotal and status; for example 2 × 1500 gives 3000.
        Assert.Equal({"FT", "Fried Chicken Tray", "2", "1500", "3000", "OPEN ORDER"}, line.Elements().Take(6).Select(Function(e) e.Value))
        Assert.Contains("Item successfully added to cart.", page)
        ' With one line in the cart, the cart total equals that line's subtotal.
        Assert.Contains("Total: 3000", page)
    End Sub

    <Fact>
    Public Sub TheMenusSetTheNameAndPriceNotTheForm()
        Dim client = site.NewClient()
        ' Submit lets the given fields override the form's hidden ones, so this post sends a false
        ' name and price; Skip(1) passes over the type code, and the stored values must still come
        ' from the menu.
        Site.Submit(client, "/Home/ordertolist/3", "foodqty", "2", "foodname", "Chicken", "foodprice", "1")
        Assert.Equal({"Fried Chicken Tray", "2", "1500", "3000"}, LastLine().Elements().Skip(1).Take(4).Select(Function(e) e.Value))
        ' Packages go through the orderlist route, and here too the menu's name and price of 7500
        ' win over the posted ones.
        Site.Submit(client, "/Home/orderlist/2", "foodqty", "1", "packname", "Feast", "packprice", "1")
        Assert.Equal({"Family Feast Pack", "1", "7500", "7500"}, LastLine().Elements().Skip(1).Take(4).Select(Function(e) e.Value))
    End Sub

    <Fact>
    Public Sub PackageMenuListsEveryPackageWithItsOrderLink()
        Dim page = Site.GetPage(site.NewClient(), "/Home/foodpacksmenu")
        For Each pack In site.Records("partypackage.xml", "Package")
            Assert.Contains(pack.Element("Packname").Value, page)
            Assert.Contains("href=""/Home/orderlist/" & pack.@ID & """", page)
        Next
    End Sub

    <Fact>
    Public Sub AddingAPackageWritesAnOpenLine()
        Site.Submit(site.NewClient(), "/Home/orderlist/2", "foodqty", "2")
        ' A package line gets the code "FP"; two packs at 7500 give a subtotal of 15000.
        Assert.Equal({"FP", "Family Feast Pack", "2", "7500", "15000", "OPEN ORDER"}, LastLine().Elements().Take(6).Select(Function(e) e.Value))
    End Sub

    <Fact>
    Public Sub SecondItemJoinsTheFirstItemsOrderAndTheCartTotalsBoth()
        Dim client = site.NewClient()
        Site.Submit(client, "/Home/ordertolist/1", "foodqty", "2")
        Dim first = LastLine().Element("ordernumber").Value
        ' The second addition uses the package route but the same client, and so the same session,
        ' and must reuse the first line's order number.
        Site.Submit(client, "/Home/orderlist/1", "foodqty", "1")
        Assert.Equal(first, LastLine().Element("ordernumber").Value)
        Dim cart = Site.GetPage(client, "/Home/foodtraycartlist")
        Assert.Contains("Baked Macaroni Tray", cart)
        Assert.Contains("Kiddie Party Pack", cart)
        ' The removal test below shows the macaroni tray at 1200, so 6900 is 2 × 1200 plus 4500
        ' for the pack, summed across both kinds of line.
        Assert.Contains("Total: 6900", cart)
    End Sub

    <Fact>
    Public Sub RemovingALineDeletesItAndLowersTheTotal()
        Dim client = site.NewClient()
        Site.Submit(client, "/Home/ordertolist/1", "foodqty", "1")
        Site.Submit(client, "/Home/ordertolist/4", "foodqty", "1")
        Dim line = LastLine()
        ' Posting to removeitem with the newest line's ID removes that line; the 1200 left is tray
        ' 1 alone.
        Dim page = Site.Submit(client, "/Home/removeitem/" & line.@ID)
        Assert.Contains("Item removed successfully.", page)
        Assert.Contains("Total: 1200", page)
        ' No line of this order may still name tray 4.
        Assert.DoesNotContain(site.Records("foodorder.xml", "Order"), Function(o) o.Element("ordernumber").Value = line.Element("ordernumber").Value AndAlso o.Element("Item").Value = "Lechon Kawali Tray")
    End Sub

    <Fact>
    Public Sub ALineAddedAfterARemovalIsTheOneThatIsRemovedNext()
        ' Additions and removals are interleaved so that each newly added line must still be the
        ' one its ID, read from the file, removes; in the end only tray 2 should remain.
        Dim client = site.NewClient()
        Site.Submit(client, "/Home/ordertolist/1", "foodqty", "1")
        Dim first = LastLine().@ID
        Site.Submit(client, "/Home/ordertolist/2", "foodqty", "1")
        Site.Submit(client, "/Home/removeitem/" & first)
        Site.Submit(client, "/Home/ordertolist/4", "foodqty", "1")
        Site.Submit(client, "/Home/removeitem/" & LastLine().@ID)
        Site.Submit(client, "/Home/orderlist/1", "foodqty", "1")
        Dim page = Site.Submit(client, "/Home/removeitem/" & LastLine().@ID)
        Assert.Contains("Pancit Canton Tray", page)
        Assert.DoesNotContain("Lechon Kawali Tray", page)
        Assert.DoesNotContain("Kiddie Party Pack", page)
    End Sub

    <Fact>
    Public Sub CartPagesWithNoOrderLeadToTheTrayMenu()
        ' Each client here is new, so the session holds no order, and every cart page, including
        ' removeitem and cancelorder reached by GET, must show the tray menu instead.
        For Each url In {"/Home/foodtraycartlist", "/Home/removeitem/1", "/Home/checkoutinfo", "/Home/cancelorder"}
            Assert.Contains("<h1>Party Trays</h1>", Site.GetPage(site.NewClient(), url))
        Next
    End Sub

    <Fact>
    Public Sub CheckoutWritesTheCustomerWithTheOrderNumberAndTotal()
        Dim client = site.NewClient()
        ' Two trays of tray 2 make the order total of 1900 checked below.
        Site.Submit(client, "/Home/ordertolist/2", "foodqty", "2")
        Dim number = LastLine().Element("ordernumber").Value
        Dim page = Site.Checkout(client)
        Dim customer = site.Records("customerinfo.xml", "customer").Last()
        Assert.Equal(number, customer.Element("ordernumber").Value)
        Assert.Equal("Ana Cruz", customer.Element("Fullname").Value)
        ' The ampersand in the address must be stored as typed after form encoding and XML
        ' escaping.
        Assert.Equal("Unit 2 & 3, 1 Mabini St", customer.Element("Address").Value)
        Assert.Equal("1900", customer.Element("Total").Value)
        ' The status element must be the tenth child of the customer record, at position index 9.
        Assert.Equal("orderstatus", customer.Elements()(9).Name.LocalName)
        Assert.Contains("Order submitted successfully.", page)
        ' After checkout, the response is the tray menu page.
        Assert.Contains("<h1>Party Trays</h1>", page)
    End Sub

    <Fact>
    Public Sub CancellingRemovesOnlyThatOrdersLines()
        Dim client = site.NewClient()
        Site.Submit(client, "/Home/ordertolist/1", "foodqty", "1")
        Dim cancelled = LastLine().Element("ordernumber").Value
        ' A second new client places its order in a separate session, so the two orders get
        ' different numbers.
        Site.Submit(site.NewClient(), "/Home/ordertolist/2", "foodqty", "1")
        Dim kept = LastLine().Element("ordernumber").Value
        ' Cancelling works by GET and acts only on the order held in this client's session.
        Dim page = Site.GetPage(client, "/Home/cancelorder")
        Assert.Contains("Order cancelled successfully.", page)
        Dim numbers = site.Records("foodorder.xml", "Order").Select(Function(o) o.Element("ordernumber").Value)
        Assert.DoesNotContain(cancelled, numbers)
        Assert.Contains(kept, numbers)
    End Sub
End Class
