Imports CALRIBEX.ASF.Security

Namespace ASF.Model
''' <summary>
''' Finds the entity types of the model by name.
''' </summary>
Public Class ModelStore
    ''' <summary>
    ''' Points at the type with the given full name in the loaded assemblies; throws when none has it.
    ''' </summary>
    Public Shared Function CreatePointer(name As String, level As AuthorizationLevel) As ModelPointer
        Dim type = AppDomain.CurrentDomain.GetAssemblies().Select(Function(i) i.GetType(name)).FirstOrDefault(Function(i) i IsNot Nothing)
        If type Is Nothing Then Throw New TypeLoadException(String.Format("No entity type {0} is loaded", name))
        Return New ModelPointer(type)
    End Function
End Class

Public Class ModelPointer
    Public Sub New(entityType As Type)
        Me.EntityType = entityType
    End Sub

    Public ReadOnly Property EntityType As Type
End Class
End Namespace
