' Checks that the root page is served wrapped in the shared layout, with its welcome text and menu
' link.
Imports Xunit

<Collection("site")>
Public Class PagesTests
    Private ReadOnly site As Site

    ''' <summary>
    ''' xUnit passes in the fixture shared by the "site" collection, so these tests reuse one site.
    ''' </summary>
    Public Sub New(site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub HomePageIsRenderedThroughTheLayout()
        Dim page = Site.GetPage(site.NewClient(), "/")
        Assert.Contains("Welcome to SOLRIREX Party Food", page)
        Assert.Contains("href=""/Home/foodtraymenu""", page)
    End Sub
End Class
