Namespace ASF.Model
''' <summary>
''' The EntityStore creates one of each listener class of this assembly and raises it for every
''' entity that it inserts or updates.
''' </summary>
Public MustInherit Class EntityEventListener
    Friend MustOverride Sub Raise(entity As Object, context As UpdateChangeContext)
End Class

''' <summary>
''' Listens to the entities of type T: OnInsert, or OnUpdate when there is a change context.
''' </summary>
Public MustInherit Class EntityEventListener(Of T)
    Inherits EntityEventListener

    Friend Overrides Sub Raise(entity As Object, context As UpdateChangeContext)
        If Not TypeOf entity Is T Then Return
        If context Is Nothing Then
            OnInsert(entity)
        Else
            OnUpdate(entity, context)
        End If
    End Sub

    Protected Overridable Sub OnInsert(entity As T)
    End Sub

    Protected Overridable Sub OnUpdate(entity As T, context As UpdateChangeContext)
    End Sub
End Class
End Namespace
