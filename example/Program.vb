' The start: hosts this folder as an ASP.NET site in-process and prints the response to each URL.
Public Module Program
    Public Sub Main(urls As String())
        Dim site = Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)) & "/"
        For Each response In Run(site, urls)
            Console.WriteLine(response)
        Next
    End Sub

    ''' <summary>
    ''' Runs one request for each URL through the site in the folder and answers the responses.
    ''' </summary>
    Public Function Run(site As String, urls As String()) As String()
        Dim host = DirectCast(ApplicationHost.CreateApplicationHost(GetType(SiteHost), "/", site), SiteHost)
        Return urls.Select(Function(i) host.Process(New Uri(i))).ToArray()
    End Function
End Module

''' <summary>
''' Lives in the site's application domain, where it first does the hosts' part (Site.Publish).
''' </summary>
Public Class SiteHost
    Inherits MarshalByRefObject

    Public Sub New()
        Site.Publish()
    End Sub

    Public Function Process(url As Uri) As String
        Dim writer As New StringWriter
        HttpRuntime.ProcessRequest(New Request(url, writer))
        Return writer.ToString()
    End Function
End Class

''' <summary>
''' A request for the URL's host name and path.
''' </summary>
Public Class Request
    Inherits SimpleWorkerRequest
    Private ReadOnly m_url As Uri

    Public Sub New(url As Uri, writer As TextWriter)
        MyBase.New(url.AbsolutePath.TrimStart("/"c), url.Query.TrimStart("?"c), writer)
        m_url = url
    End Sub

    Public Overrides Function GetKnownRequestHeader(index As Integer) As String
        Return If(index = HeaderHost, m_url.Authority, MyBase.GetKnownRequestHeader(index))
    End Function

    Public Overrides Function GetServerName() As String
        Return m_url.Host
    End Function
End Class
