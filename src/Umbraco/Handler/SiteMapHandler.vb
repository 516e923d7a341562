' Builds an XML sitemap for the current site and writes it to the HTTP response. ProcessRequest
' first reads the home node's "geenIndexatie" flag. If the flag is unset, it walks the published
' content tree from the root, then adds one entry for each detail-page entity of every detail type
' for the request's host. Both AddNodes overloads append to the same SiteMap, which is then
' serialized. m_context must be assigned before the tree walk, because the recursive overload
' reads flags through it.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Linq.Dynamic
Imports System.Xml.Serialization
Imports System.Web
Imports CALRIBEX.Umbraco
Imports Umbraco.Web
Imports Umbraco.Core
Imports Umbraco.Core.Models
Imports Umbraco.Web.Models
Imports System.Xml

Namespace Umbraco.Handler
Public Class SiteMapHandler
    Implements IHttpHandler
    Private m_baseUrl As String
    ''' <summary>
    ''' Created for the root node in ProcessRequest and shared by every recursive call of the
    ''' tree-walking AddNodes.
    ''' </summary>
    Private m_context As TemplateContext
    Private Sub AddNodes(ByVal map As SiteMap, ByVal node As IPublishedContent, ByVal blockedDocumentTypes As List(Of String))
        ' Children are visited only inside this If, so a node that has no template, is flagged, or
        ' has a blocked document type drops out together with its whole subtree.
        If (node.TemplateId <> 0) AndAlso (Not m_context.HasField(node, "geenIndexatie") OrElse Not m_context.IsChecked(node, "geenIndexatie")) AndAlso Not blockedDocumentTypes.Contains(node.DocumentTypeAlias) Then
            map.Items.Add(New SiteMapItem(node.UrlAbsolute(), node.UpdateDate))
            For Each i As IPublishedContent In node.Children
                AddNodes(map, i, blockedDocumentTypes)
            Next
        End If
    End Sub

    Private Sub AddNodes(ByVal map As SiteMap, ByVal authority As String, ByVal entityType As Type)
        ' The dynamic LINQ projection keeps four fields, and the loop below reads them late-bound.
        Dim allEntitiesSelected = LANVAROWebsiteHelper.GetDetailPageItems(entityType, authority).Select("new (Index,FriendlyUrlName,CreatedDate,LastSavedDate)")
        For Each i In allEntitiesSelected
            Dim url As String = LANVAROWebsiteHelper.GetUrlForDetailPageContent(HttpContext.Current.Request.Url.Authority, entityType, i.Index, i.FriendlyUrlName)
            ' An entity that was never re-saved has no LastSavedDate, so its creation date is used
            ' as the modification date instead.
            If i.LastSavedDate Is Nothing Then
                map.Items.Add(New SiteMapItem(url, i.CreatedDate))
            Else
                map.Items.Add(New SiteMapItem(url, i.LastSavedDate))
            End If
        Next
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            ' Returning False gives each request its own instance, so m_context is never shared
            ' between requests.
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        ' Makes an Umbraco context available so the content queries below can run inside this
        ' handler.
        UmbracoContext.EnsureContext((New HttpContextWrapper(HttpContext.Current)), ApplicationContext.Current)
        Dim map As New SiteMap()
        Dim homeNode As IPublishedContent = WebsiteHelper.GetWebsite
        If Not TemplateContext.Current.HasField(homeNode, "geenIndexatie") OrElse Not TemplateContext.Current.IsChecked(homeNode, "geenIndexatie") Then
            Dim root As IPublishedContent = WebsiteHelper.GetRootNode()
            If root IsNot Nothing Then
                ' Detail-page document types are left out of the tree walk because their pages are
                ' added per entity in the loop below.
                Dim rootBlockedDocumentTypes As List(Of String) = LANVAROWebsiteHelper.GetDetailPageDocumentTypes.ToList
                m_context = New TemplateContext(root)
                AddNodes(map, root, rootBlockedDocumentTypes)
            End If

            Dim detailTypes As IEnumerable(Of Type) = LANVAROWebsiteHelper.GetDetailPageTypes(HttpContext.Current.Request.Url.Authority)
            For Each t As Type In detailTypes
                AddNodes(map, HttpContext.Current.Request.Url.Authority, t)
            Next
        End If
        ' The default namespace puts the serialized elements in the sitemaps.org schema namespace.
        Dim s As XmlSerializer = New XmlSerializer(GetType(SiteMap), "http://www.sitemaps.org/schemas/sitemap/0.9")
        s.Serialize(context.Response.OutputStream, map)
        context.Response.ContentType = "application/xml"
    End Sub
End Class
End Namespace
