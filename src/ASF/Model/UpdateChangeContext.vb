Namespace ASF.Model
''' <summary>
''' Handed to the event listeners when an entity is updated.
''' </summary>
Public Class UpdateChangeContext
End Class
End Namespace
