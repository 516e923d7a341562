Imports System.Xml.Serialization

Namespace Umbraco.Handler
''' <summary>
''' The urlset that SiteMapHandler serializes: one url to an item.
''' </summary>
<XmlRoot("urlset")>
Public Class SiteMap
    <XmlElement("url")>
    Public Items As New List(Of SiteMapItem)
End Class

Public Class SiteMapItem
    Public Sub New()
    End Sub

    Public Sub New(url As String, lastModified As DateTime)
        Me.Url = url
        Me.LastModified = lastModified
    End Sub

    <XmlElement("loc")>
    Public Url As String
    <XmlElement("lastmod", DataType:="date")>
    Public LastModified As DateTime
End Class
End Namespace
