Namespace Umbraco
''' <summary>
''' Friend, so these version parts are visible only inside this assembly.
''' </summary>
Friend Module AssemblyVersion
    ''' <summary>
    ''' Parts are strings; joined with dots, these three read 1.2.92.
    ''' </summary>
    Public Const MAJOR_VERSION As String = "1"
    Public Const MINOR_VERSION As String = "2"
    Public Const REVISION_VERSION As String = "92"
    Public Const RELEASE_TYPE As String = "" '""=release version, "beta", "alpha", ....
End Module
End Namespace
