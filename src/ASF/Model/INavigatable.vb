Namespace ASF.Model
''' <summary>
''' An entity that a website shows at an address of its own.
''' </summary>
Public Interface INavigatable
End Interface
End Namespace
