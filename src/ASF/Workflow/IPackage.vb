Namespace ASF.Workflow
''' <summary>
''' A package of work that is applied after publishing.
''' </summary>
Public Interface IPackage
    Sub Apply()
End Interface
End Namespace
