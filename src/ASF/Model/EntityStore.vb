Namespace ASF.Model
''' <summary>
''' Keeps the entities in memory. Insert and Update run the event listeners for the entity's type
''' before the entity is stored.
''' </summary>
Public Class EntityStore
    Private Shared ReadOnly m_entities As New List(Of IEntity)
    Private Shared ReadOnly m_listeners As List(Of EntityEventListener) = GetType(EntityStore).Assembly.GetTypes().
        Where(Function(i) Not i.IsAbstract AndAlso i.IsSubclassOf(GetType(EntityEventListener))).
        Select(Function(i) DirectCast(Activator.CreateInstance(i), EntityEventListener)).ToList()

    Public Shared Sub Insert(entity As IEntity)
        SyncLock m_entities
            entity.Index = m_entities.Count + 1
            m_listeners.ForEach(Sub(i) i.Raise(entity, Nothing))
            m_entities.Add(entity)
        End SyncLock
    End Sub

    Public Shared Sub Update(entity As IEntity)
        SyncLock m_entities
            m_listeners.ForEach(Sub(i) i.Raise(entity, New UpdateChangeContext))
        End SyncLock
    End Sub

    ''' <summary>
    ''' The stored entities of the type or of a type derived from it, as a query of that type.
    ''' </summary>
    Public Shared Function Query(type As Type) As IQueryable
        SyncLock m_entities
            Dim found = m_entities.Where(Function(i) type.IsInstanceOfType(i)).ToArray()
            Dim items = Array.CreateInstance(type, found.Length)
            Array.Copy(found, items, found.Length)
            Return items.AsQueryable()
        End SyncLock
    End Function

    ''' <summary>
    ''' Entities are stored as the type they are created with.
    ''' </summary>
    Public Shared Function GetStoreType(type As Type) As Type
        Return type
    End Function
End Class
End Namespace
