' Package step that loads detail page paths through the imported website helper when applied.
Imports CALRIBEX.ASF.Workflow
Imports CALRIBEX.Umbraco.LANVAROWebsiteHelper

Namespace Umbraco
Public Class UmbracoNodeParser
    Implements IPackage

    Public Sub Apply() Implements IPackage.Apply
        Call LoadDetailPagePaths()
    End Sub

End Class
End Namespace
