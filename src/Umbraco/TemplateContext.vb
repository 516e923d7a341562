Imports Umbraco.Core.Models
Imports Umbraco.Web

Namespace Umbraco
''' <summary>
''' Reads the fields of the nodes that a template shows.
''' </summary>
Public Class TemplateContext
    Private ReadOnly m_node As IPublishedContent

    Public Sub New(node As IPublishedContent)
        m_node = node
    End Sub

    ''' <summary>
    ''' The context of the current request's website.
    ''' </summary>
    Public Shared ReadOnly Property Current As TemplateContext
        Get
            Return New TemplateContext(WebsiteHelper.GetWebsite())
        End Get
    End Property

    Public Function HasField(node As IPublishedContent, field As String) As Boolean
        Return node.HasProperty(field)
    End Function

    Public Function IsChecked(node As IPublishedContent, field As String) As Boolean
        Return node.GetPropertyValue(Of Boolean)(field)
    End Function
End Class
End Namespace
