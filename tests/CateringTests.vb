Imports Xunit

<Collection("site")>
Public Class CateringTests
    Private ReadOnly site As Site

    Public Sub New(site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub BookingFormOffersTheGuestCountsOfTheFile()
        Dim page = Site.GetPage(site.NewClient(), "/Home/cateringbooking")
        ' Each guest count in cateringtable.xml must appear as a dropdown option whose value and
        ' text are the same.
        For Each details In site.Records("cateringtable.xml", "details")
            Dim guests = details.Element("guest").Value
            Assert.Contains("<option value=""" & guests & """>" & guests & "</option>", page)
        Next
    End Sub

    <Theory>
    <InlineData("75", "PREMIUM", 2)>
    <InlineData("100", "ELITE", 3)>
    Public Sub BookingWritesTheAmountForItsGuestsAndPackage(guests As String, package As String, column As Integer)
        Dim page = Site.Book(site.NewClient(), guests, package)
        ' Single requires exactly one table row per guest count, and the price is picked by
        ' element position: column 2 for PREMIUM and 3 for ELITE.
        Dim price = site.Records("cateringtable.xml", "details").Single(Function(d) d.Element("guest").Value = guests).Elements()(column).Value
        Dim booking = site.Records("cateringpackage.xml", "package").Last()
        Assert.Equal(guests, booking.Element("numguest").Value)
        ' The package name is stored under the element "packages", not "package".
        Assert.Equal(package, booking.Element("packages").Value)
        Assert.Equal("OPEN ORDER", booking.Element("status").Value)
        Assert.Equal(price, booking.Element("amount").Value)
        ' The ampersand in the notes must survive form encoding and XML storage unchanged.
        Assert.Equal("Wedding & reception", booking.Element("notes").Value)
        ' The expected message is matched exactly as the page spells it.
        Assert.Contains("Booking send succesfully.", page)
        Assert.Contains("<h1>Catering</h1>", page)
    End Sub
End Class
