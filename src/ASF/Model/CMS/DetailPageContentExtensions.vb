' Builds a detail-page URL for a published content item by passing the item and a host authority
' to the website helper. Without an explicit host, the authority comes from the current request,
' and outside a request the result is an empty string.
Imports System.Web

Namespace ASF.Model.CMS
Public Module DetailPageContentExtensions

    Public Function GetUrl(ByVal sender As IPublishedContentItem) As String
        If (HttpContext.Current IsNot Nothing) Then
            Return GetUrl(sender, HttpContext.Current.Request.Url)
        Else
            Return String.Empty
        End If
    End Function

    Public Function GetUrl(sender As IPublishedContentItem, domain As String) As String
        Return CALRIBEX.Umbraco.LANVAROWebsiteHelper.GetUrlForDetailPageContent(sender, domain)
    End Function

    Public Function GetUrl(sender As IPublishedContentItem, url As Uri) As String
        ' Authority is the host plus any non-default port, such as "host:8080".
        Return GetUrl(sender, url.Authority)
    End Function

End Module
End Namespace
