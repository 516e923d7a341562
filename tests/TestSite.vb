<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The hosts' part of the tests, done once: the example's sites, a news page on site.test, websites
''' with SSL (and a faulty filter) and with a hidden page, and a detail page outside any website.
''' </summary>
Public Module TestSite
    Private ReadOnly m_published As New Lazy(Of Boolean)(AddressOf Publish)

    Public Sub Ensure()
        Dim published = m_published.Value
    End Sub

    Private Function Publish() As Boolean
        LANVAROWebsiteHelper.RegisterDetailPageFilter(GetType(Article), New TitleFilter)
        Site.Publish()
        PublishedContent.Publish(10, Node(1), "detailpagina", "nieuws", 2, "lanvaroType", GetType(Article).FullName, "lanvaroFilter", "Name != ""Concept""")
        Dim website = PublishWebsite(20, "ssl", "sslRequired", True)
        PublishedContent.Publish(21, website, "detailpagina", "producten", 2, "lanvaroType", GetType(Product).FullName, "lanvaroFilter", "Unknown == 1")
        website = PublishedContent.Publish(31, PublishWebsite(30, "verborgen"), "page", "verborgen", 1, "umbracoNaviHide", True)
        PublishedContent.Publish(32, website, "detailpagina", "producten", 2, "lanvaroType", GetType(Product).FullName)
        website = PublishedContent.Publish(40, Nothing, "map", "los", 0)
        website.Domain = "http://los.test"
        PublishedContent.Publish(41, website, "detailpagina", "producten", 2, "lanvaroType", GetType(Product).FullName)
        For Each article In {New Article With {.Name = "Nieuw"}, New Article With {.Name = "Concept"}, New Article With {.Name = "Oud"}, New Article With {.Name = "Mening"}}
            article.InStock = True
            EntityStore.Insert(article)
        Next
        Call New UmbracoNodeParser().Apply()
        Return True
    End Function

    Private Function PublishWebsite(id As Integer, name As String, ParamArray properties As Object()) As PublishedContent
        PublishWebsite = PublishedContent.Publish(id, Nothing, "website", name, 1, properties)
        PublishWebsite.Domain = "http://" & name & ".test"
    End Function

    Public Function Node(id As Integer) As PublishedContent
        Return New UmbracoHelper(UmbracoContext.Current).TypedContent(id)
    End Function

    ''' <summary>
    ''' Makes a request for the URL the current one.
    ''' </summary>
    Public Sub StartRequest(url As String)
        HttpContext.Current = New HttpContext(New Request(New Uri(url), New StringWriter))
    End Sub
End Module

''' <summary>
''' The model's news: products of their own type, with a detail page of their own.
''' </summary>
Public Class Article
    Inherits Product
End Class

''' <summary>
''' Leaves out the article "Oud" and keeps the node it was applied for.
''' </summary>
Public Class TitleFilter
    Implements IDetailPageFilter
    Public Shared Node As IPublishedContent

    Public Function Apply(node As IPublishedContent, query As IQueryable) As IQueryable Implements IDetailPageFilter.Apply
        TitleFilter.Node = node
        Return query.Where("Name != ""Oud""")
    End Function
End Class
