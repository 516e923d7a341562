Namespace ASF.Security
''' <summary>
''' Flags: each value is a distinct bit, so levels combine with Or.
''' </summary>
<Flags>
Public Enum AuthorizationLevel
    TypeWrite = 1
    InstanceWrite = 2
    System = 4
End Enum
End Namespace
