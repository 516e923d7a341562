' The site's part (a product entity, its detail template and the handler that stands for that
' template) and the hosts' part (what Umbraco publishes and the model stores).
Imports CALRIBEX.Umbraco.Attribute
Imports Umbraco.Core
Imports Umbraco.Web

<Assembly: DetailPageTemplate(GetType(Example.Product), "~/Views/Product.cshtml")>

Public Module Site
    ''' <summary>
    ''' Publishes the website site.test with its detail page for products and pages that the sitemap
    ''' leaves out, and the website leeg.test with no indexing; inserts the products and applies
    ''' UmbracoNodeParser, as a publish does.
    ''' </summary>
    Public Sub Publish()
        Dim website = PublishedContent.Publish(1, Nothing, "website", "site", 1)
        website.Domain = "http://site.test"
        PublishedContent.Publish(2, website, "page", "over-ons", 1)
        PublishedContent.Publish(5, PublishedContent.Publish(3, website, "page", "intern", 1, "geenIndexatie", True), "page", "geheim", 1)
        PublishedContent.Publish(4, website, "detailpagina", "producten", 2, "lanvaroType", GetType(Product).FullName)
        PublishedContent.Publish(7, PublishedContent.Publish(6, website, "map", "map", 0), "page", "in-map", 1)
        website = PublishedContent.Publish(8, Nothing, "website", "leeg", 1, "geenIndexatie", True)
        website.Domain = "http://leeg.test"
        PublishedContent.Publish(9, website, "page", "pagina", 1)
        EntityStore.Insert(New Product With {.Name = "Rode stoel", .InStock = True})
        EntityStore.Insert(New Product With {.Name = "Tafel & bank", .InStock = True, .LastSavedDate = #12/1/2026#})
        EntityStore.Insert(New Product With {.Name = "Oude kast"})
        UmbracoContext.EnsureContext(Nothing, ApplicationContext.Current)
        Call New UmbracoNodeParser().Apply()
    End Sub
End Module

Public Class Product
    Implements IPublishedContentItem

    Public Property Name As String
    Public Property InStock As Boolean
    Public Property CreatedDate As DateTime = DateTime.Now
    Public Property LastSavedDate As DateTime?
    Public Property Index As Long Implements IEntity.Index
    Public Property IsVisible As Boolean Implements IPublishedContentItem.IsVisible
    Public Property FriendlyUrlName As String Implements IPublishedContentItem.FriendlyUrlName

    Public Function GetMetaInfo() As WebsiteMetaData Implements IPublishedContentItem.GetMetaInfo
        Return New WebsiteMetaData
    End Function

    ''' <summary>
    ''' Only products in stock are shown.
    ''' </summary>
    Public Function IsReadyForDisplay() As Boolean Implements IPublishedContentItem.IsReadyForDisplay
        Return InStock
    End Function

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' Stands for the detail page's template: writes the item at the request's address, its address
''' and its template; else a 404 with the reason.
''' </summary>
Public Class DetailPageHandler
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim url = context.Request.Url
        Dim item = LANVAROWebsiteHelper.GetDetailPageContentByUrl(url)
        If item Is Nothing Then
            context.Response.StatusCode = 404
            context.Response.Write("404 " & LANVAROWebsiteHelper.GetDetailPageUnavailableReason(url))
        Else
            context.Response.Write(String.Join(" | ", item, DetailPageContentExtensions.GetUrl(item), LANVAROWebsiteHelper.GetDetailTemplate(item.GetType())))
        End If
    End Sub
End Class
