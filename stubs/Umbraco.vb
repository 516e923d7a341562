' Stand-in for the Umbraco 7 host, which no registry serves: its published content cache with the
' hostnames bound to websites, and the members of Umbraco.Core and Umbraco.Web that CALRIBEX calls.
Imports Examine
Imports Umbraco.Core
Imports Umbraco.Core.Models

Namespace Umbraco.Core
    Public Class ApplicationContext
        Public Shared ReadOnly Property Current As New ApplicationContext
    End Class

    Public Module TypeExtensions
        ''' <summary>True when type derives from or implements parent and is not parent itself.</summary>
        <Extension>
        Public Function [Inherits](type As Type, parent As Type) As Boolean
            Return type IsNot parent AndAlso parent.IsAssignableFrom(type)
        End Function
    End Module
End Namespace

Namespace Umbraco.Core.Models
    Public Interface IPublishedContent
        ReadOnly Property Id As Integer
        ReadOnly Property TemplateId As Integer
        ReadOnly Property DocumentTypeAlias As String
        ReadOnly Property UpdateDate As DateTime
        ReadOnly Property Url As String
        ReadOnly Property Parent As IPublishedContent
        ReadOnly Property Children As IEnumerable(Of IPublishedContent)
        ''' <summary>The value of a property; Nothing when the node has none.</summary>
        Default ReadOnly Property Item(propertyAlias As String) As Object
    End Interface
End Namespace

Namespace Umbraco.Web
    Public Class UmbracoContext
        Public Shared Property Current As UmbracoContext

        Public Shared Function EnsureContext(httpContext As HttpContextBase, applicationContext As ApplicationContext) As UmbracoContext
            If Current Is Nothing Then Current = New UmbracoContext
            Return Current
        End Function
    End Class

    Public Class UmbracoHelper
        Public Sub New(context As UmbracoContext)
        End Sub

        Public Function TypedContent(id As Integer) As IPublishedContent
            Dim node As PublishedContent = Nothing
            PublishedContent.Cache.TryGetValue(id, node)
            Return node
        End Function

        Public Function TypedContentAtRoot() As IEnumerable(Of IPublishedContent)
            Return PublishedContent.Cache.Values.Where(Function(i) i.Parent Is Nothing).ToList()
        End Function
    End Class

    ''' <summary>
    ''' A published node. Publish puts it in the content cache and in the ExternalSearcher's index;
    ''' a website node gets its hostname (such as "http://site.test") through Domain.
    ''' </summary>
    Public Class PublishedContent
        Implements IPublishedContent
        Friend Shared ReadOnly Cache As New Dictionary(Of Integer, PublishedContent)
        Private ReadOnly m_properties As New Dictionary(Of String, Object)

        ''' <summary>Publishes a node; properties alternate propertyAlias and value.</summary>
        Public Shared Function Publish(id As Integer, parent As PublishedContent, documentTypeAlias As String, urlName As String, templateId As Integer, ParamArray properties As Object()) As PublishedContent
            Dim node As New PublishedContent With {.Id = id, .Parent = parent, .DocumentTypeAlias = documentTypeAlias, .UrlName = urlName, .TemplateId = templateId, .UpdateDate = DateTime.Now}
            For i = 0 To properties.Length - 2 Step 2
                node.m_properties(properties(i)) = properties(i + 1)
            Next
            Cache(id) = node
            Dim document As New SearchResult With {.Id = id}
            document.Fields("nodeTypeAlias") = documentTypeAlias
            ExamineManager.Instance.SearchProviderCollection("ExternalSearcher").Index.Add(document)
            Return node
        End Function

        Public Property Domain As String
        Public Property UrlName As String
        Public Property Id As Integer Implements IPublishedContent.Id
        Public Property TemplateId As Integer Implements IPublishedContent.TemplateId
        Public Property DocumentTypeAlias As String Implements IPublishedContent.DocumentTypeAlias
        Public Property UpdateDate As DateTime Implements IPublishedContent.UpdateDate
        Public Property Parent As IPublishedContent Implements IPublishedContent.Parent

        ''' <summary>The address below the hostname: "/" for a node that has one or no parent.</summary>
        Public ReadOnly Property Url As String Implements IPublishedContent.Url
            Get
                If Parent Is Nothing OrElse Domain IsNot Nothing Then Return "/"
                Return Parent.Url & UrlName & "/"
            End Get
        End Property

        Public ReadOnly Property Children As IEnumerable(Of IPublishedContent) Implements IPublishedContent.Children
            Get
                Return Cache.Values.Where(Function(i) i.Parent Is Me).ToList()
            End Get
        End Property

        Default Public ReadOnly Property Item(propertyAlias As String) As Object Implements IPublishedContent.Item
            Get
                Dim value As Object = Nothing
                m_properties.TryGetValue(propertyAlias, value)
                Return value
            End Get
        End Property
    End Class

    Public Module PublishedContentExtensions
        <Extension>
        Public Function GetPropertyValue(Of T)(content As IPublishedContent, propertyAlias As String) As T
            Dim value = content(propertyAlias)
            If value Is Nothing Then Return Nothing
            Return Convert.ChangeType(value, GetType(T))
        End Function

        <Extension>
        Public Function HasProperty(content As IPublishedContent, propertyAlias As String) As Boolean
            Return content(propertyAlias) IsNot Nothing
        End Function

        ''' <summary>False when the node's umbracoNaviHide is checked.</summary>
        <Extension>
        Public Function IsVisible(content As IPublishedContent) As Boolean
            Return Not content.GetPropertyValue(Of Boolean)("umbracoNaviHide")
        End Function

        ''' <summary>The node's address on the hostname bound to its nearest website.</summary>
        <Extension>
        Public Function UrlAbsolute(content As IPublishedContent) As String
            Dim site = DirectCast(content, PublishedContent)
            While site IsNot Nothing AndAlso site.Domain Is Nothing
                site = site.Parent
            End While
            Return If(site Is Nothing, "", site.Domain.TrimEnd("/"c)) & content.Url
        End Function
    End Module
End Namespace
