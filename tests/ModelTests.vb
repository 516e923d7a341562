''' <summary>
''' Exercises the in-memory entity store on the ensured test site. Inserting products must set
''' visibility from stock and derive a friendly name unless one is given. An update must refresh
''' visibility, a base-type query keeps derived entities, and an unknown type name must throw.
''' </summary>
Public Class ModelTests
    Public Sub New()
        TestSite.Ensure()
    End Sub

    <Fact>
    Public Sub SavingRunsTheDetailPageListener()
        Dim bench As New Product With {.Name = "Groene Bank", .InStock = False}
        Dim lamp As New Product With {.Name = "Lamp", .InStock = True, .FriendlyUrlName = "eigen-naam"}
        EntityStore.Insert(bench)
        EntityStore.Insert(lamp)
        Assert.False(bench.IsVisible)
        Assert.Equal("groene-bank", bench.FriendlyUrlName)
        Assert.True(lamp.IsVisible)
        Assert.Equal("eigen-naam", lamp.FriendlyUrlName)
        bench.InStock = True
        ' Update raises the listeners again, so visibility follows the changed stock.
        EntityStore.Update(bench)
        Assert.True(bench.IsVisible)
    End Sub

    <Fact>
    Public Sub AQueryOfABaseTypeHoldsItsDerivedEntities()
        Dim query = EntityStore.Query(GetType(Product))
        Assert.Equal(GetType(Product), query.ElementType)
        Assert.Contains(query.Cast(Of Product)(), Function(i) TypeOf i Is Article)
    End Sub

    <Fact>
    Public Sub APointerToAnUnknownTypeThrows()
        Assert.ThrowsAny(Of Exception)(Function() ModelStore.CreatePointer("Example.Unknown", AuthorizationLevel.System))
    End Sub
End Class
