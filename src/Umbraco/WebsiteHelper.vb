Imports System.Configuration
Imports System.Web
Imports Umbraco.Core.Models
Imports Umbraco.Web

Namespace Umbraco
''' <summary>
''' Finds the website nodes: the nodes of the document types in the appSettings key
''' CALRIBEX.Umbraco.WebsiteTypes.
''' </summary>
Public Class WebsiteHelper
    Private Shared m_websiteTypes As List(Of String)
    Private Shared ReadOnly m_nonNavigatableDocumentTypes As New List(Of String)

    Public Shared Sub RegisterNonNavigatableDocumentType(documentType As String)
        SyncLock m_nonNavigatableDocumentTypes
            If Not m_nonNavigatableDocumentTypes.Contains(documentType) Then m_nonNavigatableDocumentTypes.Add(documentType)
        End SyncLock
    End Sub

    Public Shared Function IsWebsiteNode(documentType As String) As Boolean
        If m_websiteTypes Is Nothing Then
            Dim types = ConfigurationManager.AppSettings("CALRIBEX.Umbraco.WebsiteTypes")
            If String.IsNullOrEmpty(types) Then
                Throw New Exception("Websitetypes not set, set the appSettings key CALRIBEX.Umbraco.WebsiteTypes and provide a comma seperated list of website document types")
            End If
            m_websiteTypes = types.Split(",").Where(Function(i) Not String.IsNullOrEmpty(i)).Select(Function(i) i.Trim()).ToList()
        End If
        Return m_websiteTypes.Contains(documentType)
    End Function

    ''' <summary>
    ''' The node itself or its nearest ancestor that is a website node; Nothing when there is none.
    ''' </summary>
    Public Shared Function GetRootNode(node As IPublishedContent) As IPublishedContent
        While node IsNot Nothing AndAlso Not IsWebsiteNode(node.DocumentTypeAlias)
            node = node.Parent
        End While
        Return node
    End Function

    Public Shared Function GetRootNode() As IPublishedContent
        Return GetWebsite()
    End Function

    ''' <summary>
    ''' The website node whose address has the current request's authority.
    ''' </summary>
    Public Shared Function GetWebsite() As IPublishedContent
        Dim authority = HttpContext.Current.Request.Url.Authority
        Return New UmbracoHelper(UmbracoContext.Current).TypedContentAtRoot().FirstOrDefault(Function(i) IsWebsiteNode(i.DocumentTypeAlias) AndAlso
            String.Equals(New Uri(i.UrlAbsolute()).Authority, authority, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Shared Function IsSSLRequired(rootNode As IPublishedContent) As Boolean
        Return rootNode.GetPropertyValue(Of Boolean)("sslRequired")
    End Function
End Class
End Namespace
