Namespace ASF.Model
''' <summary>
''' An entity of the model. The EntityStore gives it the next Index when it is inserted.
''' </summary>
Public Interface IEntity
    Property Index As Long
End Interface
End Namespace
