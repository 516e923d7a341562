''' <summary>
''' Runs the example site through ASP.NET hosting in its own application domain and checks the raw
''' responses. The sitemap must list indexable pages and shown products with their last-modified
''' days, and a no-index website's sitemap must be empty. The detail handler must write the item,
''' its address and the template from the assembly attribute, also when parallel first requests hit
''' a fresh host.
''' </summary>
Public Class SiteTests
    ''' <summary>
    ''' Resolves the example folder from the test output folder; GetFullPath folds the ../ steps.
    ''' </summary>
    Private ReadOnly m_site As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../example/"))

    ''' <summary>
    ''' The responses of the example's site, hosted by ASP.NET.
    ''' </summary>
    Private Function Run(ParamArray urls As String()) As String()
        Return Program.Run(m_site, urls)
    End Function

    Private Function Locations(sitemap As String) As Dictionary(Of String, String)
        Dim ns As XNamespace = "http://www.sitemaps.org/schemas/sitemap/0.9"
        ' ToDictionary keys on loc, so a duplicated address in a sitemap would throw.
        Return XDocument.Parse(sitemap).Root.Elements(ns + "url").ToDictionary(Function(i) i.Element(ns + "loc").Value, Function(i) i.Element(ns + "lastmod").Value)
    End Function

    <Fact>
    Public Sub TheSitemapListsIndexablePagesAndVisibleDetailItems()
        Dim map = Locations(Run("http://site.test/sitemap.xml").Single())
        Assert.Equal({"http://site.test/", "http://site.test/over-ons/", "http://site.test/producten/rode-stoel/1/", "http://site.test/producten/tafel-en-bank/2/"}, map.Keys)
        ' This product has no LastSavedDate, so its day is expected from CreatedDate, which
        ' defaults to the moment of creation.
        Assert.Equal(DateTime.Today.ToString("yyyy-MM-dd"), map("http://site.test/producten/rode-stoel/1/"))
        Assert.Equal("2026-12-01", map("http://site.test/producten/tafel-en-bank/2/"))
    End Sub

    <Fact>
    Public Sub TheSitemapOfANoIndexWebsiteIsEmpty()
        Assert.Empty(Locations(Run("http://leeg.test/sitemap.xml").Single()))
    End Sub

    <Fact>
    Public Sub TheDetailTemplateComesFromTheSitesAssemblyAttribute()
        Const expected = "Rode stoel | http://site.test/producten/rode-stoel/1/ | ~/Views/Product.cshtml"
        Assert.Equal(expected, Run("http://site.test/producten/rode-stoel/1/").Single())

        ' Each round is a new site whose first requests load the templates at the same time.
        For round = 1 To 5
            Dim host = DirectCast(Hosting.ApplicationHost.CreateApplicationHost(GetType(SiteHost), "/", m_site), SiteHost)
            Assert.All(Enumerable.Range(0, 8).AsParallel().WithDegreeOfParallelism(8).Select(Function(i) host.Process(New Uri("http://site.test/producten/rode-stoel/1/"))).ToArray(), Sub(i) Assert.Equal(expected, i))
        Next
    End Sub
End Class
