' Stand-in for Microsoft.AspNet.FriendlyUrls (not served by NuGet): only the members RouteConfig
' calls. An extensionless address such as /Products serves the page Products.aspx; with
' AutoRedirectMode Off a .aspx address is served as it is (it is an existing file, so routing
' leaves it alone).
Imports System.Runtime.CompilerServices
Imports System.Web.Compilation
Imports System.Web.Hosting

Namespace Microsoft.AspNet.FriendlyUrls

    Public Enum RedirectMode
        Off = 0
        Permanent = 1
        Temporary = 2
    End Enum

    Public Class FriendlyUrlSettings
        Public Property AutoRedirectMode As RedirectMode = RedirectMode.Off
    End Class

    Public Module FriendlyUrlsRouteExtensions
        <Extension()>
        Public Sub EnableFriendlyUrls(routes As RouteCollection, settings As FriendlyUrlSettings)
            routes.Add(New Route("{*friendlyurl}", Nothing,
                                 New RouteValueDictionary From {{"friendlyurl", New PageExists()}},
                                 New FriendlyUrlRouteHandler()))
        End Sub
    End Module

    Friend Class PageExists
        Implements IRouteConstraint
        Public Function Match(httpContext As HttpContextBase, route As Route, parameterName As String, values As RouteValueDictionary, routeDirection As RouteDirection) As Boolean Implements IRouteConstraint.Match
            Dim name = TryCast(values(parameterName), String)
            If String.IsNullOrEmpty(name) OrElse name.Contains(".") Then Return False
            Return HostingEnvironment.VirtualPathProvider.FileExists("~/" & name & ".aspx")
        End Function
    End Class

    Friend Class FriendlyUrlRouteHandler
        Implements IRouteHandler
        Public Function GetHttpHandler(requestContext As RequestContext) As IHttpHandler Implements IRouteHandler.GetHttpHandler
            Dim path = "~/" & CStr(requestContext.RouteData.Values("friendlyurl")) & ".aspx"
            Return CType(BuildManager.CreateInstanceFromVirtualPath(path, GetType(System.Web.UI.Page)), IHttpHandler)
        End Function
    End Class

End Namespace
