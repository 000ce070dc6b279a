Public Module mHTTPRequest
    ''' <summary>
    ''' Validates the availability of a remote resource by excecuting a web request resource...
    ''' </summary>
    ''' <param name="fullUrl">The FQDN of the resource, e.g http://server.example/resource.xml</param>
    ''' <param name="bAllowAutoRedirect">Whether or not to continue to redirect (bubble) until page resource is available.</param>
    ''' <param name="iTimeout">Timeout - defaults to -1</param>
    ''' <returns>String value of remote resource - most likely XML or HTML</returns>
    ''' <exception cref="Exception">When the resource is unavailable and a response cannot be established.</exception>
    ''' <remarks></remarks>
    Public Function ExecuteUrl(
    ByVal fullUrl As String,
    Optional ByVal bAllowAutoRedirect As Boolean = True,
    Optional ByVal iTimeout As Int32 = System.Threading.Timeout.Infinite) As String

        Dim oWebRequest As System.Net.HttpWebRequest
        Dim oWebResponse As System.Net.HttpWebResponse = Nothing
        Dim oResponseStream As System.IO.Stream
        Dim oStreamReader As System.IO.StreamReader
        Dim sResponseHtml As String

        ''' HTTP location request
        Try
            ''' Execute URL.
            oWebRequest = System.Net.WebRequest.Create(fullUrl)

            ''' configure request.
            oWebRequest.AllowAutoRedirect = bAllowAutoRedirect
            ' The default, Timeout.Infinite, lets the request wait with no time limit.
            oWebRequest.Timeout = iTimeout

            Try
                ''' Exectute and assign the response.
                oWebResponse = oWebRequest.GetResponse()

                ''' Get the status code of the response
                Select Case oWebResponse.StatusCode

                    Case System.Net.HttpStatusCode.OK
                        ''' Return the body of the response using StreamReader
                        oResponseStream = oWebResponse.GetResponseStream()
                        ' The body is decoded as UTF-8 whatever charset the response declares.
                        oStreamReader = New System.IO.StreamReader(oResponseStream, System.Text.Encoding.UTF8)
                        sResponseHtml = oStreamReader.ReadToEnd()
                        Return sResponseHtml

                    ' Reached only when bAllowAutoRedirect is False; otherwise redirects are
                    ' followed and the final status is checked.
                    Case System.Net.HttpStatusCode.Found, System.Net.HttpStatusCode.MovedPermanently
                        Throw New System.Exception(String.Format("Unable to read response content.  URL has moved. StatusCode={0}.", oWebResponse.StatusCode))

                    Case System.Net.HttpStatusCode.NotFound
                        Throw New System.Exception(String.Format("Unable to read response content. URL not found. StatusCode={0}.", oWebResponse.StatusCode))

                    ' Any other status, including other 2xx codes such as 204, throws, so only 200
                    ' returns text.
                    Case Else
                        Throw New System.Exception(String.Format("Unable to read response content. StatusCode={0}.", oWebResponse.StatusCode))

                End Select

            Catch ex As System.Net.WebException
                Throw New System.Exception("Unable to execute URL.", ex)

            Finally
                ''' Always close our response...
                If Not IsNothing(oWebResponse) Then
                    ' Closing the response also closes its stream and frees the connection, both
                    ' on success and on every throw.
                    oWebResponse.Close()
                End If
            End Try

        Catch ex As Exception
            ' Every failure is rethrown with this message; a WebException ends up wrapped twice,
            ' so the cause is in the innermost InnerException.
            Throw New System.Exception("Unable to execute URL.", ex)
        End Try
    End Function

    Public Function IsOutsideNetworkAvailable() As Boolean

        Dim bIsAvailable As Boolean = False

        ''' Test for network connectivity.
        If My.Computer.Network.IsAvailable Then
            bIsAvailable = True
        Else
            bIsAvailable = False
        End If

        Return bIsAvailable

    End Function
    
End Module
