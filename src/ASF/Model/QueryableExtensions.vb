Namespace ASF.Model
''' <summary>
''' Cast(Of Object) lets any untyped query's elements fill the list.
''' </summary>
Public Module QueryableExtensions
    <Extension>
    Public Function ToArrayList(query As IQueryable) As ArrayList
        Return New ArrayList(query.Cast(Of Object)().ToArray())
    End Function
End Module
End Namespace
