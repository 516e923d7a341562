' Contract for narrowing a query according to a given content node.
Imports Umbraco.Core.Models
Namespace Umbraco
Public Interface IDetailPageFilter
    Function Apply(node As IPublishedContent, query As IQueryable) As IQueryable
End Interface
End Namespace
