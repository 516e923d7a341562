Namespace ASF.Diagnostics
''' <summary>
''' Writes to System.Diagnostics.Trace, each message led by the name of its source.
''' </summary>
Public Module Tracing
    Public Sub TraceError(source As Type, format As String, ParamArray args As Object())
        Trace.TraceError(Message(source, format, args))
    End Sub

    Public Sub TraceWarning(source As Type, format As String, ParamArray args As Object())
        Trace.TraceWarning(Message(source, format, args))
    End Sub

    Public Sub TraceInformation(source As Type, format As String, ParamArray args As Object())
        Trace.TraceInformation(Message(source, format, args))
    End Sub

    Private Function Message(source As Type, format As String, args As Object()) As String
        ' Callers that format the message themselves hand no arguments; it may hold braces.
        Return source.Name & ": " & If(args.Length = 0, format, String.Format(format, args))
    End Function
End Module
End Namespace
