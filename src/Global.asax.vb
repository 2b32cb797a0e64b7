''' <summary>
''' Registers one route at startup, so any path maps to controller, action and optional id,
''' defaulting to Home's homepage action.
''' </summary>
Public Class MvcApplication
    Inherits System.Web.HttpApplication

    Protected Sub Application_Start()
        RouteTable.Routes.MapRoute(
            name:="Default",
            url:="{controller}/{action}/{id}",
            defaults:=New With {.controller = "Home", .action = "homepage", .id = UrlParameter.Optional}
        )
    End Sub
End Class
