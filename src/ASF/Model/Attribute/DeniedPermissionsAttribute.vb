Imports CALRIBEX.ASF.Security

Namespace ASF.Model.Attribute
''' <summary>
''' Marks a property that may not be written at the given authorization levels.
''' </summary>
Public Class DeniedPermissionsAttribute
    Inherits System.Attribute

    Public Sub New(levels As AuthorizationLevel)
    End Sub
End Class
End Namespace
