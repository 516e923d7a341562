''' <summary>
''' Checks the detail-page lookups on the test site that the constructor ensures. It covers
''' friendly-name generation, the detail document types read from configuration, and mapping a
''' detail address to its detail page node and entity type. It also covers finding an item by its
''' address, with a reason when none is shown, listing an entity type's items for a host, and
''' building item addresses from a host, a request URI or the current request.
''' </summary>
Public Class DetailPageTests
    ''' <summary>
    ''' The trailing number is the entity's Index and the segment before it is its friendly name, as
    ''' the address built at the end of DetailItemAddresses shows.
    ''' </summary>
    Private ReadOnly m_chair As New Uri("http://site.test/producten/rode-stoel/1/")

    Public Sub New()
        TestSite.Ensure()
    End Sub

    <Fact>
    Public Sub FriendlyUrlNames()
        Assert.Equal("ed-micheal", LANVAROWebsiteHelper.GenerateFriendlyUrlName("Ed, Micheal"))
        ' An ampersand becomes the word "en", and other punctuation such as the comma is dropped.
        Assert.Equal("catharina-en-johan", LANVAROWebsiteHelper.GenerateFriendlyUrlName("Catharina & Johan"))
        ' The accent is stripped and each space becomes a hyphen, so the double space gives two
        ' hyphens.
        Assert.Equal("cafe-a--b", LANVAROWebsiteHelper.GenerateFriendlyUrlName("Café a  b"))
        Assert.Null(LANVAROWebsiteHelper.GenerateFriendlyUrlName(Nothing))
    End Sub

    <Fact>
    Public Sub DetailPageDocumentTypesComeFromTheSetting()
        Assert.Equal({"detailpagina", "overzicht"}, LANVAROWebsiteHelper.GetDetailPageDocumentTypes())
    End Sub

    <Fact>
    Public Sub ApplyMapsTheDetailPagesOfPublishedWebsitesOnly()
        ' Expects the id of the detail page node that the address falls under; 0 means no mapped
        ' website serves that host and path.
        Assert.Equal(4, LANVAROWebsiteHelper.GetPublishedContentIDForDetailPageUrl(m_chair))
        Assert.Equal(21, LANVAROWebsiteHelper.GetPublishedContentIDForDetailPageUrl(New Uri("https://ssl.test/producten/rode-stoel/1/")))
        Assert.Equal(0, LANVAROWebsiteHelper.GetPublishedContentIDForDetailPageUrl(New Uri("http://verborgen.test/verborgen/producten/rode-stoel/1/")))
        Assert.Equal(0, LANVAROWebsiteHelper.GetPublishedContentIDForDetailPageUrl(New Uri("http://los.test/producten/rode-stoel/1/")))
    End Sub

    <Fact>
    Public Sub DetailAddressesResolveBelowTheDetailPageOnly()
        ' The upper-case host and path still resolve, so matching ignores case.
        Dim item As New Uri("http://SITE.test/Nieuws/nieuw/4/")
        Assert.Equal(10, LANVAROWebsiteHelper.GetPublishedContentIDForDetailPageUrl(item))
        Assert.Equal(GetType(Article), LANVAROWebsiteHelper.GetPublishedContentTypeForDetailPageUrl(item))
        Dim page As New Uri("http://site.test/nieuws/")
        ' The detail page's own address is no detail address: an item segment and index must
        ' follow it.
        Assert.Equal(0, LANVAROWebsiteHelper.GetPublishedContentIDForDetailPageUrl(page))
        Assert.Null(LANVAROWebsiteHelper.GetPublishedContentTypeForDetailPageUrl(page))
    End Sub

    <Fact>
    Public Sub DetailItemsAreFoundByTheirAddress()
        Assert.Equal("Rode stoel", LANVAROWebsiteHelper.GetDetailPageContentByUrl(m_chair).ToString())
        Assert.True(LANVAROWebsiteHelper.HasDetailPageContentByUrl(m_chair))
        Assert.Equal("Valid Detailpage", LANVAROWebsiteHelper.GetDetailPageUnavailableReason(m_chair))
    End Sub

    <Fact>
    Public Sub UnavailableDetailItemsGiveTheirReason()
        Dim hidden As New Uri("http://site.test/producten/oude-kast/3/")
        Assert.Null(LANVAROWebsiteHelper.GetDetailPageContentByUrl(hidden))
        Assert.False(LANVAROWebsiteHelper.HasDetailPageContentByUrl(hidden))
        ' An item that is not shown fails at the query step, not at the address.
        Assert.Equal("Query contains no results", LANVAROWebsiteHelper.GetDetailPageUnavailableReason(hidden))
        ' Without the trailing number the index cannot be read.
        Assert.Equal("Index cannot be determined", LANVAROWebsiteHelper.GetDetailPageUnavailableReason(New Uri("http://site.test/producten/rode-stoel/")))
        ' A number below an ordinary page gives no entity type, because that page is no detail
        ' page.
        Assert.Equal("Content type cannot be determined", LANVAROWebsiteHelper.GetDetailPageUnavailableReason(New Uri("http://site.test/over-ons/1/")))
    End Sub

    <Fact>
    Public Sub DetailItemsAreTheHostedOnesThatPassTheFilters()
        Dim items = LANVAROWebsiteHelper.GetDetailPageItems(Of Article)(GetType(Article), "site.test")
        Assert.Equal({"Nieuw", "Mening"}, items.Select(Function(i) i.Name))
        Assert.Equal(10, TitleFilter.Node.Id)
        ' The overloads without a host read the current request, so one is started first.
        TestSite.StartRequest("http://site.test/")
        Assert.Equal(2, LANVAROWebsiteHelper.GetDetailPageItems(GetType(Article)).Count())
        Assert.True(LANVAROWebsiteHelper.TypeIsHosted(GetType(Article)))
        Assert.True(LANVAROWebsiteHelper.TypeIsHosted(GetType(Article), "ssl.test"))
        Assert.False(LANVAROWebsiteHelper.TypeIsHosted(GetType(Article), "leeg.test"))
        ' Expects Nothing, not an empty list, for a host with no detail page for the type.
        Assert.Null(LANVAROWebsiteHelper.GetDetailPageItems(GetType(Article), "leeg.test"))
        ' The message names the detail page path.
        Dim failure = Assert.ThrowsAny(Of Exception)(Function() LANVAROWebsiteHelper.GetDetailPageItems(GetType(Product), "ssl.test"))
        Assert.Contains("/producten/", failure.Message)
    End Sub

    <Fact>
    Public Sub DetailItemAddresses()
        Dim chair = LANVAROWebsiteHelper.GetDetailPageContentByUrl(m_chair)
        Assert.Equal(m_chair.ToString(), DetailPageContentExtensions.GetUrl(chair, "site.test"))
        ' The URI only picks the host; the scheme comes from that website, so http in gives https
        ' out.
        Assert.Equal("https://ssl.test/producten/rode-stoel/1/", DetailPageContentExtensions.GetUrl(chair, New Uri("http://ssl.test/a")))
        TestSite.StartRequest("http://site.test/")
        Assert.Equal(m_chair.ToString(), DetailPageContentExtensions.GetUrl(chair))
        Dim article = EntityStore.Query(GetType(Article)).Cast(Of Article)().First()
        Assert.Equal("http://site.test/nieuws/nieuw/4/", LANVAROWebsiteHelper.GetUrlForDetailPageContent(article, "site.test"))
        ' The same article gets another path on another host, so paths come from each host's
        ' detail page for the type.
        Assert.Equal("https://ssl.test/producten/nieuw/4/", LANVAROWebsiteHelper.GetUrlForDetailPageContent(article, "ssl.test"))
        ' Builds an address from host, type, index and name alone, without an entity; the name is
        ' slugged like a friendly name.
        Assert.Equal("http://site.test/producten/tom-en-jerrys-show/9/", LANVAROWebsiteHelper.GetUrlForDetailPageContent("site.test", GetType(Product), 9, "Tom & Jerry's  Show"))
        Assert.Null(LANVAROWebsiteHelper.GetUrlForDetailPageContent(chair, "leeg.test"))
    End Sub
End Class
