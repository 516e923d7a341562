Namespace ASF.Model.Attribute
''' <summary>
''' Marks a property whose value the store keeps.
''' </summary>
Public Class PersistedStateAttribute
    Inherits System.Attribute
End Class
End Namespace
