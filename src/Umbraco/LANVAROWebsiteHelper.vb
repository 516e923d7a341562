Imports System.Text.RegularExpressions
Imports System.Configuration
Imports System.Web
Imports Umbraco.Web
Imports Umbraco.Core
Imports System.Text
Imports CALRIBEX.ASF.Model
Imports CALRIBEX.ASF.Model.CMS
Imports System.Globalization
Imports System.Web.Compilation
Imports System.Reflection
Imports System.Linq.Dynamic
Imports CALRIBEX.Umbraco.Attribute
Imports Umbraco.Core.Models
Imports CALRIBEX.ASF.Diagnostics
Imports Examine
Imports Examine.Providers
Imports CALRIBEX.ASF.Security

Namespace Umbraco
Public Class LANVAROWebsiteHelper

#Region "Static props"
  Private Shared m_detailPageTypes As List(Of String)
  Private Shared m_detailPageTypesLock As Object = New Object
  Private Shared m_detailPagePaths As Dictionary(Of String, Dictionary(Of Type, DetailPageInfo))
  Private Shared m_detailPagePathsLock As Object = New Object
  Private Shared m_detailTemplates As Dictionary(Of Type, String)
  Private Shared m_detailTemplatesLock As Object = New Object

  Private Shared m_detailPageFilters As New Dictionary(Of Type, List(Of IDetailPageFilter))

#End Region

#Region "Constructors"
  Shared Sub New()
    Dim types = System.Configuration.ConfigurationManager.AppSettings("CALRIBEX.Umbraco.LANVARO.DetailpageTypes")
    If Not String.IsNullOrEmpty(types) Then
      Dim typesList = types.Split(",").Where(Function(i) Not String.IsNullOrEmpty(i)).Select(Function(i) i.Trim()).ToList()

      For Each type In typesList
        ' These types are only registered when the setting exists. GetDetailPageDocumentTypes
        ' throws on a missing setting instead.
        WebsiteHelper.RegisterNonNavigatableDocumentType(type)
      Next
    End If
  End Sub

#End Region

#Region "Public API"
  Public Shared Sub RegisterDetailPageFilter(type As Type, filter As IDetailPageFilter)
    If Not m_detailPageFilters.ContainsKey(type) Then
      m_detailPageFilters.Add(type, New List(Of IDetailPageFilter))
    End If
    m_detailPageFilters(type).Add(filter)
  End Sub

  ''' <summary>
  ''' Generates a friendly url part from a string by removing disallowed characters and fixing up ampersand and spaces
  ''' </summary>
  ''' <param name="value">The string to 'friendly fy'</param>
  ''' <returns>Returns a string with alphanumeric characters matching the regex "[a-z][A-Z][0-9]_-" and ampersand replaced by 'en' and spaces replaced by '-'</returns>
  ''' <remarks>Ampersand is replaced by 'en'</remarks>
  ''' <example>This sample shows how the function behaves for a list of orignalvalues
  '''<code>
  '''For Each orgString In List(Of String)("Ed, Micheal", "Catharina & Johan", " ", Nothing)
  ''' Response.Write(WebsiteHelper.GenerateFriendlyUrlName(orgString))
  '''Next
  '''</code>
  '''Result
  '''<list type="number">
  ''' <term>Input:</term><description>Ed, Micheal    Result: ed-micheal</description>
  ''' <term>Input:</term><description>Catharina & Johan    Result: catharina-en-johan</description>
  ''' <term>Input:</term><description>space    Result: -</description>
  ''' <term>Input:</term><description>&lt;null or empty&gt;    Result:</description>
  '''</list>
  ''' </example>
  Public Shared Function GenerateFriendlyUrlName(value As String) As String
    If String.IsNullOrEmpty(value) Then Return value

    ' FormD splits an accented letter into its base letter and a combining mark, and the mark is
    ' dropped. Example: "Café & Bar" gives "cafe-en-bar".
    value = RemoveDiacritics(value)

    Dim sb = New StringBuilder()

    ' Characters outside a-z, A-Z, 0-9, "-" and "_" are dropped. Consecutive spaces are not
    ' collapsed, so "a  b" gives "a--b".
    For Each c In value
      If c = "&" Then
        'Replace the ampersand with 'en'
        sb.Append("en")
      ElseIf c = " " Then
        'Replace space with a minus
        sb.Append("-")
      ElseIf (c >= "0" AndAlso c <= "9") _
      Or (c >= "A" AndAlso c <= "Z") _
      Or (c >= "a" AndAlso c <= "z") _
      Or (c = "-" _
      Or c = "_") Then

        'ASP.NET Routing doesn't like it when you use certain chars in the URL
        sb.Append(c)
      End If
    Next

    Return sb.ToString().ToLower()
  End Function

  ''' <summary>
  ''' Remove diacritics from string.
  ''' </summary>
  ''' <returns>string without diacritics</returns>
  Private Shared Function RemoveDiacritics(s As String) As String
    If String.IsNullOrEmpty(s) Then Return s

    Dim normalizedString = s.Normalize(NormalizationForm.FormD)
    Dim stringBuilder = New StringBuilder()

    For Each c In normalizedString
      Dim unicodeCategory = CharUnicodeInfo.GetUnicodeCategory(c)

      If unicodeCategory <> UnicodeCategory.NonSpacingMark Then
        stringBuilder.Append(c)
      End If
    Next

    Return stringBuilder.ToString()
  End Function

  ''' <summary>
  ''' Return a list of the types for the detailpages to index.
  ''' Use this method in the indexer setup to add a detailpage provider for each type
  '''</summary>
  Friend Shared Function GetDetailPageTypes(domain As String) As IEnumerable(Of Type)
    Dim basePaths = GetDetailPagePaths(domain)
    If basePaths IsNot Nothing Then
      Return basePaths.Keys
    End If
    Return New List(Of Type)
  End Function

  ''' <summary>
  ''' Return the publiced content ViewPath for the specified type
  ''' </summary>
  Public Shared Function GetDetailTemplate(type As Type) As String
    Dim templates = GetDetailTemplates()
    If templates Is Nothing Then Return Nothing
    If templates.ContainsKey(type) Then
      Return templates(type)
    Else
      ' When there is no exact match, the first registered template whose type inherits the
      ' requested type is used.
      Return templates.Where(Function(i) i.Key.Inherits(type)).Select(Function(i) i.Value).FirstOrDefault()
    End If
  End Function

  ''' <summary>
  ''' Check if there is a detailpage for this url and if there is one available on this node
  ''' </summary>
  Public Shared Function HasDetailPageContentByUrl(url As Uri) As Boolean
    Dim index = GetIndexFromUrl(url)
    If index >= 0 Then
      Dim contentType = GetPublishedContentTypeForDetailPageUrl(url)
      If contentType IsNot Nothing Then
        ' The index is an Integer, so the predicate text is always of the form "Index == 42".
        Dim query = GetDetailPageItems(contentType, url.Authority).Where("Index == " & index)
        If query IsNot Nothing Then
          Return query.Count() > 0
        End If
      End If
    End If
    Return False
  End Function

  Public Shared Function GetDetailPageUnavailableReason(url As Uri) As String
    Dim index = GetIndexFromUrl(url)
    If index >= 0 Then
      Dim contentType = GetPublishedContentTypeForDetailPageUrl(url)
      If contentType IsNot Nothing Then
        Dim query = GetDetailPageItems(contentType, url.Authority).Where("Index == " & index)
        If query IsNot Nothing Then
          Return If(query.Count() > 0, "Valid Detailpage", "Query contains no results")
        Else
          Return "No query available"
        End If
      Else
        Return "Content type cannot be determined"
      End If
    Else
      Return "Index cannot be determined"
    End If

  End Function

  ''' <summary>
  ''' Return an item from a detailpage for the actual url
  ''' </summary>
  Public Shared Function GetDetailPageContentByUrl(url As Uri) As IPublishedContentItem
    Dim index = GetIndexFromUrl(url)
    If index >= 0 Then
      Dim contentType = GetPublishedContentTypeForDetailPageUrl(url)
      If contentType IsNot Nothing Then
        Dim query = GetDetailPageItems(contentType, url.Authority).Where("Index == " & index)
        If query IsNot Nothing Then
          ' A query that matches more than one item returns the first.
          If query.Count > 0 Then
            'If the query matches multiple items return the first
            Return query.ToArrayList()(0)
          End If
        End If
      End If
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Get all items from a detailpage
  ''' </summary>
  Public Shared Function GetDetailPageItems(contentType As Type) As IQueryable
    ' This overload and TypeIsHosted(Type) need a current HTTP request to supply the authority.
    Return GetDetailPageItems(contentType, HttpContext.Current.Request.Url.Authority)
  End Function
  Public Shared Function TypeIsHosted(contentType As Type) As Boolean
    Return TypeIsHosted(contentType, HttpContext.Current.Request.Url.Authority)
  End Function
  Public Shared Function TypeIsHosted(contentType As Type, authority As String) As Boolean
    Dim basePaths = GetDetailPagePaths(authority)
    ' GetDetailPagePaths never returns Nothing; an unknown domain yields an empty dictionary.
    If basePaths.ContainsKey(contentType) Then
      Return True
    Else
      'Check if the ContentType inherits from a hosted type
      Return basePaths.Where(Function(i) contentType.Inherits(i.Key) OrElse i.Key.Inherits(contentType)).Count() > 0
    End If
  End Function
  Private Shared Function GetDetailPageInfoForType(contentType As Type, authority As String) As DetailPageInfo
    Dim basePaths = GetDetailPagePaths(authority)
    If basePaths Is Nothing Then Return Nothing

    If basePaths.ContainsKey(contentType) Then
      Return basePaths(contentType)
    Else
      'Check if the ContentType inherits from a hosted type
      Return basePaths.Where(Function(i) contentType.Inherits(i.Key)).Select(Function(i) i.Value).FirstOrDefault()
    End If
  End Function
  ''' <summary>
  ''' Get all items from a detailpage
  ''' </summary>
  Public Shared Function GetDetailPageItems(Of T As IEntity)(contentType As Type, authority As String) As IQueryable(Of T)
    Return GetDetailPageItems(contentType, authority)
  End Function

  Public Shared Function ApplyContentFilter(contentType As Type, authority As String, query As IQueryable) As IQueryable
    If (TypeIsHosted(contentType, authority)) Then
      Dim content As IPublishedContent = Nothing

      Dim detailPageInfo = GetDetailPageInfoForType(contentType, authority)
      If detailPageInfo IsNot Nothing Then
        Dim umbraco = New UmbracoHelper(UmbracoContext.Current)
        content = umbraco.TypedContent(detailPageInfo.ContentID)
      End If

      ' Filters registered for the type itself or any base type apply, in dictionary order and
      ' then registration order.
      For Each item In m_detailPageFilters.Where(Function(i) contentType.Inherits(i.Key) Or contentType = i.Key)
        For Each filter In item.Value
          ' content is Nothing when no detail page info or node was found, and filters are called
          ' with it anyway. A filter returning Nothing leaves the query unchanged.
          Dim filteredQuery = If(filter IsNot Nothing, filter.Apply(content, query), Nothing)
          If filteredQuery IsNot Nothing Then
            query = filteredQuery
          End If
        Next
      Next

      If content IsNot Nothing Then
        ' The node's lanvaroFilter is a Dynamic LINQ predicate applied after all registered filters.
        ' Parse or type errors are rethrown with the node url.
        Dim contentFilter = content.GetPropertyValue(Of String)("lanvaroFilter")
        If Not String.IsNullOrEmpty(contentFilter) Then
          Try
            query = query.Where(contentFilter)
          Catch ex As Exception
            'Show something meaningfull
            Throw New Exception(String.Format("Cannot apply query for node {0}", content.Url), ex)
          End Try
        End If
      End If
    End If
    Return query
  End Function

  ''' <summary>
  ''' Get all items from a detailpage
  ''' </summary>
  Public Shared Function GetDetailPageItems(contentType As Type, authority As String) As IQueryable
    If (TypeIsHosted(contentType, authority)) Then
      ' "IsVisible" is a Dynamic LINQ predicate, so only visible entities are ever returned.
      Dim query = EntityStore.Query(contentType).Where("IsVisible")
      Return ApplyContentFilter(contentType, authority, query)
    Else
      Dim basePaths = GetDetailPagePaths(authority)
      TraceError(GetType(WebsiteHelper), "{0} is not hosted on {1}, Available types are {2}",
        contentType, authority, String.Join(",", basePaths.Select(Function(i) String.Format("{0}>{1}", i.Key, i.Value.Url))))
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' The index is the last non-empty path segment, e.g. "/products/red-chair/42/" gives 42. A root
  ''' path yields no segment and Parse throws, so it also ends as -1.
  ''' </summary>
  Private Shared Function GetIndexFromUrl(url As Uri) As Integer
    Dim pathParts = url.AbsolutePath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
    Dim value As String = pathParts.LastOrDefault()
    Try
      Return Integer.Parse(value)
    Catch ex As Exception
      TraceWarning(GetType(WebsiteHelper), String.Format("Cannot convert url {0} to a detailitem", url))
      ' Callers treat any negative value as "no index", so a segment such as "-5" is rejected the
      ' same way.
      Return -1
    End Try
  End Function

  Public Shared Function GetUrlForDetailPageContent(detailItem As IPublishedContentItem, domain As String) As String
    If detailItem Is Nothing Or String.IsNullOrEmpty(domain) Then Return String.Empty
    Dim type = EntityStore.GetStoreType(detailItem.GetType())
    Dim index = detailItem.Index
    Dim urlName = detailItem.FriendlyUrlName
    Return GetUrlForDetailPageContent(domain, type, index, urlName)
  End Function

  Public Shared Function GetUrlForDetailPageContent(domain As String, type As Type, index As Long, urlName As String) As String
    Dim detailPageInfo = GetDetailPageInfoForType(type, domain)
    If detailPageInfo IsNot Nothing Then
      Dim webSiteUrl = detailPageInfo.Url
      If Not webSiteUrl.EndsWith("/") Then
        webSiteUrl += "/"
      End If
      Return String.Format("{0}{1}/{2}/", webSiteUrl, EscapeUrlPart(urlName), index)
    End If
    Return Nothing
  End Function

  ''' <summary>
  ''' Returns the content id of the detailpage for a specified url
  ''' </summary>
  ''' <param name="uri"></param>
  ''' <returns>The content id of the detailpage or 0 if no basepath matched.</returns>
  Public Shared Function GetPublishedContentIDForDetailPageUrl(uri As Uri) As Integer

    Dim testUrl = uri.ToString()
    ' The detail page's own address is excluded, so only longer addresses below it match, compared
    ' without regard to case. If several base addresses are prefixes, the first in the dictionary
    ' wins.
    Dim basePath = GetDetailPagePaths(uri.Authority).Values.Where(Function(i) Not String.Equals(testUrl, i.Url, StringComparison.InvariantCultureIgnoreCase) AndAlso
              testUrl.StartsWith(i.Url, StringComparison.InvariantCultureIgnoreCase)).
              FirstOrDefault()
    If basePath IsNot Nothing Then
      Return basePath.ContentID
    Else
      TraceWarning(GetType(LANVAROWebsiteHelper), "Basepaths does not contain a detailpage for {0}", uri)

      ' Nothing converts to 0 for an Integer return, which gives the documented 0 when no base
      ' path matched.
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Returns the content type for the detailpage url for the current request
  ''' </summary>
  ''' <returns>The contenttype of the pagetype for the current url. Use the findType function to return the model type for the contenttype</returns>
  Public Shared Function GetPublishedContentTypeForDetailPageUrl(uri As Uri) As Type
    Dim testUrl = uri.ToString()

    ' This uses the same prefix rule as GetPublishedContentIDForDetailPageUrl: an exact match with
    ' a base address never counts, and the first prefix match wins.
    Return GetDetailPagePaths(uri.Authority).Where(Function(i) Not String.Equals(testUrl, i.Value.Url, StringComparison.InvariantCultureIgnoreCase) AndAlso
        testUrl.StartsWith(i.Value.Url, StringComparison.InvariantCultureIgnoreCase)).
        Select(Function(i) i.Key).FirstOrDefault()

  End Function

  Public Shared Function GetDetailPageDocumentTypes() As IEnumerable(Of String)
    If m_detailPageTypes Is Nothing Then
      SyncLock m_detailPageTypesLock
        If m_detailPageTypes Is Nothing Then
          Dim types = System.Configuration.ConfigurationManager.AppSettings("CALRIBEX.Umbraco.LANVARO.DetailpageTypes")
          If String.IsNullOrEmpty(types) Then
            ' This is thrown on every call while the setting is missing, because m_detailPageTypes
            ' stays Nothing.
            Throw New Exception("Detailpagetypes not set, set the appSettings key CALRIBEX.Umbraco.LANVARO.DetailpageTypes and provide a comma seperated list of document types that behave like LANVARO detailpages")
          End If
          m_detailPageTypes = types.Split(",").Where(Function(i) Not String.IsNullOrEmpty(i)).Select(Function(i) i.Trim()).ToList()
        End If
      End SyncLock
    End If
    Return m_detailPageTypes.AsReadOnly()
  End Function

  Private Shared Function GetDetailTemplates() As Dictionary(Of Type, String)
    If m_detailTemplates Is Nothing Then
      SyncLock m_detailTemplatesLock
        If m_detailTemplates Is Nothing Then
          Dim templates = New Dictionary(Of Type, String)
          Dim assemblies = BuildManager.GetReferencedAssemblies().Cast(Of Assembly)()
          For Each assembly In assemblies
            Dim attributes = assembly.GetCustomAttributes(Of DetailPageTemplateAttribute)
            For Each attribute As DetailPageTemplateAttribute In attributes
              ' For a type registered by several assemblies, the first attribute found wins, in
              ' the order BuildManager returns the assemblies.
              If Not templates.ContainsKey(attribute.Type) Then
                templates.Add(attribute.Type, attribute.Location)
              End If
            Next
          Next
          ' Assigned only when complete, so a reader outside the lock never sees a half-built map.
          m_detailTemplates = templates
        End If
      End SyncLock
    End If

    Return m_detailTemplates
  End Function

  Private Shared Function IsTreePublished(rootNode As IPublishedContent, content As IPublishedContent) As Boolean
    If content Is Nothing Then Return False
    While content IsNot Nothing
      ' This walks up from the page itself. The first website node reached must be the given root,
      ' and any invisible node before it fails the check. A chain with no website node counts as
      ' published.
      If WebsiteHelper.IsWebsiteNode(content.DocumentTypeAlias) Then
        Return (rootNode IsNot Nothing AndAlso content IsNot Nothing AndAlso rootNode.Id = content.Id)
      ElseIf Not content.IsVisible() Then
        Return False
      End If
      content = content.Parent
    End While
    Return True
  End Function

  Private Shared Function GetRunningUrl(rootNode As IPublishedContent, detailPageNode As IPublishedContent) As Uri
    Dim absoluteUrl As String = detailPageNode.UrlAbsolute()

    Dim ub As New UriBuilder(absoluteUrl)

    If WebsiteHelper.IsSSLRequired(rootNode) AndAlso ub.Scheme = Uri.UriSchemeHttp Then

      ' Port 80 is the http default. Clearing it stops the https address from carrying ":80"
      ' instead of using 443.
      If ub.Uri.IsDefaultPort Then
        'Workaround for Octo Deploy passing the portnumber in the url construction
        ub.Port = -1
      End If

      ub.Scheme = Uri.UriSchemeHttps

    End If

    Return ub.Uri
  End Function

  ''' <summary>
  ''' Load all detail pages and there type from the umbraco backoffice. This method must be called when publishing detailpages.
  ''' </summary>
  ''' <remarks>Use this method in the SearcherIndexer to reload the detailpages after alle new node are indexed.
  ''' <example>This sample shows the call to LoadDetailPagePaths<code>
  ''' If sender.IndexerName = "ExternalIndexer" Then
  '''   WebsiteHelper.LoadDetailPagePaths()
  ''' ElseIf sender.IndexerName = "InternalIndexer"
  '''</code></example>
  '''</remarks>
  Friend Shared Sub LoadDetailPagePaths()

    ' Without an Umbraco context nothing is loaded and m_detailPagePaths keeps its current value.
    If UmbracoContext.Current IsNot Nothing Then
      Dim umbraco = New UmbracoHelper(UmbracoContext.Current)
      Dim domains As New Dictionary(Of String, Dictionary(Of Type, DetailPageInfo))

      GetDetailPageDocumentTypes()


      Dim searchProvider As BaseSearchProvider = ExamineManager.Instance.SearchProviderCollection.Item("ExternalSearcher")
      Dim detailPageTypes = GetDetailPageDocumentTypes()
      ' This matches index entries whose nodeTypeAlias is any of the configured detail page
      ' document types.
      Dim query = searchProvider.CreateSearchCriteria().GroupedOr(New String() {"nodeTypeAlias"}, detailPageTypes.ToArray())
      Dim searchResults = searchProvider.Search(query.Compile())
      For Each searchResult In searchResults

        Dim pageNode = umbraco.TypedContent(searchResult.Id)
        Dim rootNode = WebsiteHelper.GetRootNode(pageNode)
        If rootNode IsNot Nothing Then

          If pageNode IsNot Nothing AndAlso IsTreePublished(rootNode, pageNode) Then

            'Find a detailpage
            Dim runningUrl As Uri = GetRunningUrl(rootNode, pageNode)
            Dim runningType As String = pageNode.GetPropertyValue(Of String)("lanvaroType")
            ' Pages without an lanvaroType value are skipped and get no mapping.
            If Not String.IsNullOrEmpty(runningType) Then
              'Get the content type and store the base url for searching
              Try
                Dim runningTypePtr = ModelStore.CreatePointer(runningType, AuthorizationLevel.System)
                Dim authority = runningUrl.Authority.ToLower

                Dim typeUrls As Dictionary(Of Type, DetailPageInfo)
                If Not domains.ContainsKey(authority) Then
                  typeUrls = New Dictionary(Of Type, DetailPageInfo)
                  domains.Add(authority, typeUrls)
                Else
                  typeUrls = domains(authority)
                End If

                ' For each domain the first detail page found for a type is kept. Search result
                ' order decides which one that is.
                If Not typeUrls.ContainsKey(runningTypePtr.EntityType) Then
                  typeUrls.Add(runningTypePtr.EntityType, New DetailPageInfo(pageNode.Id, runningUrl.ToString))
                  TraceInformation(GetType(LANVAROWebsiteHelper), "Found detailpage in site {0} with url {1} for type {2}", authority, runningUrl.ToString, runningTypePtr.EntityType.Name)
                End If
              Catch ex As Exception
                TraceError(GetType(LANVAROWebsiteHelper), "Error generating detailpagemapping for url: {0}. Reason: {1}", runningUrl.ToString, ex.Message)
                Throw ex
              End Try
            End If
          End If
        End If
      Next
      ' The map is built in a local dictionary and assigned only at the end, so readers never see
      ' a half-built map. If the load throws, the previous map stays.
      m_detailPagePaths = domains
    End If
  End Sub

  Private Shared Function GetDetailPagePaths(domain As String) As Dictionary(Of Type, DetailPageInfo)
    ' An empty map counts as not loaded, so a load that finds no detail pages is repeated on the
    ' next call.
    If m_detailPagePaths Is Nothing OrElse m_detailPagePaths.Count = 0 Then
      SyncLock m_detailPagePathsLock
        If m_detailPagePaths Is Nothing OrElse m_detailPagePaths.Count = 0 Then
          TraceWarning(GetType(LANVAROWebsiteHelper), "m_detailPagePaths is empty, generating...")
          LoadDetailPagePaths()
        End If
      End SyncLock
    End If
    ' Map keys are stored lower case, and the authority includes a non-default port.
    Dim authority = domain.ToLower
    If m_detailPagePaths IsNot Nothing AndAlso m_detailPagePaths.ContainsKey(authority) Then
      Return m_detailPagePaths(authority)
    Else
      TraceWarning(GetType(LANVAROWebsiteHelper), "No detailpagepaths available for domain {0}", domain.ToLower())
      Return New Dictionary(Of Type, DetailPageInfo)
    End If
  End Function

  Private Shared Function EscapeUrlPart(value As String) As String
    If String.IsNullOrEmpty(value) Then Return value
    ' Unlike GenerateFriendlyUrlName, \w keeps non-ASCII letters, and runs of "-" are collapsed.
    ' Example: "Tom & Jerry's  Show" gives "tom-en-jerrys-show".
    value = value.Trim().ToLower()
    'Replace the ampersand with 'en'
    value = value.Replace("&", "en")
    'Remove spaces
    value = value.Replace(" ", "-")
    'Remove all other 'weird' characters
    Dim disallowedChars As New Regex("[^\w\d-]")
    Dim retVal As String = disallowedChars.Replace(value, "")
    'Remove double minus
    Return Regex.Replace(retVal, "\-+", "-")
  End Function

#End Region
  ''' <summary>
  ''' Holds the content node id and absolute base address of one detail page. Both are fixed at
  ''' construction.
  ''' </summary>
  Public Class DetailPageInfo
    Public Sub New(contentID As Integer, url As String)
      Me.m_contentID = contentID
      Me.m_url = url
    End Sub
    Private m_contentID As Integer
    Public ReadOnly Property ContentID As Integer
      Get
        Return m_contentID
      End Get
    End Property
    Private m_url As String
    Public ReadOnly Property Url As String
      Get
        Return m_url
      End Get
    End Property
  End Class
End Class
End Namespace
