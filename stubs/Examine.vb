' Stand-in for Examine 0.1, which no registry serves for net48: the ExternalSearcher over an
' in-memory index of the published nodes, with the members CALRIBEX calls.
Imports Examine.Providers
Imports Examine.SearchCriteria

Namespace Examine
    Public Class ExamineManager
        Public Shared ReadOnly Property Instance As New ExamineManager
        Public ReadOnly Property SearchProviderCollection As New Dictionary(Of String, BaseSearchProvider) From {{"ExternalSearcher", New BaseSearchProvider}}
    End Class

    Public Class SearchResult
        Public Property Id As Integer
        Public ReadOnly Property Fields As New Dictionary(Of String, String)
    End Class
End Namespace

Namespace Examine.Providers
    Public Class BaseSearchProvider
        ''' <summary>The indexed documents, one to a node.</summary>
        Public ReadOnly Property Index As New List(Of SearchResult)

        Public Function CreateSearchCriteria() As Criteria
            Return New Criteria
        End Function

        Public Function Search(criteria As Criteria) As IEnumerable(Of SearchResult)
            Return Index.Where(Function(d) criteria.Fields.Any(Function(f) d.Fields.ContainsKey(f) AndAlso criteria.Values.Contains(d.Fields(f)))).ToList()
        End Function
    End Class
End Namespace

Namespace Examine.SearchCriteria
    ''' <summary>The criteria and its compiled form in one.</summary>
    Public Class Criteria
        Public Property Fields As String() = {}
        Public Property Values As String() = {}

        ''' <summary>Matches a document whose field, any of fields, equals any of the values.</summary>
        Public Function GroupedOr(fields As IEnumerable(Of String), ParamArray values As String()) As Criteria
            Me.Fields = fields.ToArray()
            Me.Values = values
            Return Me
        End Function

        Public Function Compile() As Criteria
            Return Me
        End Function
    End Class
End Namespace
