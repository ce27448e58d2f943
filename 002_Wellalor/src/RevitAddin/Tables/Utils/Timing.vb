' Gets the current date and time from a web server's HTTP Date response header, and falls back to
' the local machine's date when that fails.
Imports System.Net

Namespace Wellalor.RevitAddin.Tables.Utils
    Public Module Timing

        Public Function GetCurrentDate() As DateTime
            ' Any exception from the host lookup or the request, including an unparsable Date
            ' header, returns today's local date with no time part.
            Try
                Dim entry As IPHostEntry = Dns.GetHostEntry("www.google.com")
                Return GetNistTime("http://time-server.example/")
            Catch ex As Exception
                Return DateTime.Today
            End Try
        End Function

        Private Function GetNistTime(ByVal ntpServer As String) As DateTime
            Dim request As HttpWebRequest
            Dim response As HttpWebResponse
            Dim result As DateTime
            ' Get the header information if there is a Date stamp you can use
            request = CType(WebRequest.Create(ntpServer), HttpWebRequest)
            request.Credentials = CredentialCache.DefaultCredentials
            request.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 1.0.3705; .NET CLR 1.1.4322; .NET CLR 2.0.50727)"
            request.KeepAlive = True
            request.Headers.Set("Date", "Date")
            ' The timeout is in milliseconds, so a server that does not answer within five seconds
            ' sends control to the fallback in GetCurrentDate.
            request.Timeout = 5000
            request.Method = "Date"
            response = CType(request.GetResponse(), HttpWebResponse)
            result = DateTime.Parse(response.Headers.GetValues("Date")(0))
            response.Close()
            Return result
        End Function
    End Module
End Namespace
