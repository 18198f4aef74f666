Imports Newtonsoft.Json
Imports System.Net
Imports System.Xml
Imports System.IO
Imports System.Text.Encoding

Public Class connection
    '' v 10
    Private Const v10APIAddress As String = "/staff/interface/"
    '' v 11
    Private Const v11APIAddress As String = "/api/"

    '' EFA 10.0.1
    ''  https://[Server]/api/[Version]/[Company ID]/[Resource]/
    '' EFA 11.0.2
    ''  https://[Server]/api/[Version]/[Resource]/ 

    '' v10 & v11
    Public Const input_json As String = "?input=json"
    Public Const input_xml As String = "?input=xml" '' only valid for V10
    ''' <summary>
    ''' Per the note, the output format is chosen separately from the soap input flag.
    ''' </summary>
    Public Const input_soap As String = "?input=soap" '' &output={xml|json}

    '' if errors or warning strings exist 
    Public errors As New List(Of thrownError)
    ''' <summary>
    ''' doPost adds to errors and this class never clears it, so entries build up over the life
    ''' of the connection.
    ''' </summary>
    Public warnings As New List(Of thrownError)

#Region "private variables"
    Private s_simPROusername As String = ""
    Private s_talreVoPassword As String = ""
    Private s_talreVoHost As String = ""
    Private s_edition As String = "E"
    Private s_talreVoCompanyID As Integer = 0
    Private nvc_companies As New Specialized.NameValueCollection
    Private b_isV11 As Boolean
    Private vr_version As New VersionResult
    Private nvc_versionBreakdown As New Specialized.NameValueCollection
    Private b_useHttps As Boolean = True
    Private b_proxy_use As Boolean
    Private s_proxy_host As String = ""
    Private s_proxy_username As String = ""
    Private s_proxy_password As String = ""
    Private s_proxy_port As String = ""
    ''' <summary>
    ''' Defaults to JSON. Only the V11 address built by buildHost uses this value.
    ''' </summary>
    Private s_input As String = input_json
#End Region
#Region "properies"

    Property username As String
        Get
            Return s_simPROusername
        End Get
        Set(ByVal value As String)
            s_simPROusername = value
        End Set
    End Property
    Property password As String
        Get
            Return s_talreVoPassword
        End Get
        Set(ByVal value As String)
            s_talreVoPassword = value
        End Set
    End Property
    Property host As String
        Get
            Return s_talreVoHost
        End Get
        Set(ByVal value As String)
            s_talreVoHost = value
        End Set
    End Property
    Property edition As String
        Get
            Return s_edition
        End Get
        Set(ByVal value As String)
            s_edition = value
        End Set
    End Property
    Property companyID As Integer
        Get
            Return s_talreVoCompanyID
        End Get
        Set(ByVal value As Integer)
            s_talreVoCompanyID = value
        End Set
    End Property
    Property companies As Specialized.NameValueCollection
        Get
            Return nvc_companies
        End Get
        Set(ByVal value As Specialized.NameValueCollection)
            nvc_companies = value
        End Set
    End Property
    Property v11 As Boolean
        Get
            Return b_isV11
        End Get
        Set(ByVal value As Boolean)
            b_isV11 = value
        End Set
    End Property
    Property version As VersionResult
        Get
            Return vr_version
        End Get
        Set(ByVal value As VersionResult)
            vr_version = value
        End Set
    End Property
    Property versionBreakdown As Specialized.NameValueCollection
        Get
            Return nvc_versionBreakdown
        End Get
        Set(ByVal value As Specialized.NameValueCollection)
            nvc_versionBreakdown = value
        End Set
    End Property
    Property useHttps As Boolean
        Get
            Return b_useHttps
        End Get
        Set(ByVal value As Boolean)
            b_useHttps = value
        End Set
    End Property
    Property useProxy As Boolean
        Get
            Return b_proxy_use
        End Get
        Set(ByVal value As Boolean)
            b_proxy_use = value
        End Set
    End Property
    Property proxyHost As String
        Get
            Return s_proxy_host
        End Get
        Set(ByVal value As String)
            s_proxy_host = value
        End Set
    End Property
    Property proxyUsername As String
        Get
            Return s_proxy_username
        End Get
        Set(ByVal value As String)
            s_proxy_username = value
        End Set
    End Property
    Property proxyPassword As String
        Get
            Return s_proxy_password
        End Get
        Set(ByVal value As String)
            s_proxy_password = value
        End Set
    End Property
    Property proxyPort As String
        Get
            Return s_proxy_port
        End Get
        Set(ByVal value As String)
            s_proxy_port = value
        End Set
    End Property
    Property input As String
        Get
            Return s_input
        End Get
        Set(ByVal value As String)
            s_input = value
        End Set
    End Property
#End Region
#Region "connection control"
    ''' <summary>
    ''' Only stores settings. No network call happens until establishConnection or doPost.
    ''' </summary>
    Public Sub New(ByVal talreVoUsername As String, ByVal talreVoPassword As String, ByVal talreVoHost As String, Optional ByVal optionUseHttps As Boolean = True, Optional ByVal optionUseProxy As Boolean = False, Optional ByVal userPoxyHost As String = "", Optional ByVal userProxyUsername As String = "", Optional ByVal userProxyPassword As String = "", Optional ByVal userProxyPort As String = "", Optional ByVal userCompanyID As Integer = 0)
        '' reference initial properties
        username = talreVoUsername
        password = talreVoPassword
        host = talreVoHost

        useHttps = optionUseHttps

        useProxy = optionUseProxy
        proxyHost = userPoxyHost
        proxyUsername = userProxyUsername
        proxyPassword = userProxyPassword
        proxyPort = userProxyPort

        ' A companyID of 0 is the default when none is given.
        companyID = userCompanyID

    End Sub
    ''' <summary>
    ''' Any failure from checkVersion reaches the caller unchanged. No state is rolled back
    ''' here.
    ''' </summary>
    Public Sub establishConnection()
        '' grab version info
        ''  also used to validate the provided talreVo information
        Dim control As New procedures(Me)
        Try
            control.checkVersion()
        Catch ex As Exception
            '' throw exception and halt further execution
            Throw
        End Try
    End Sub
    Public Function buildHost()
        '' takes the talreVoHost and formats it to correctly access the proper API version
        '' also needs to account for the talreVoHost being formatted with 'https://'

        '' buildHost is used in procedures to access the API for posts
        If v11 Then
            '' is v11 
            If useHttps Then
                '' use https
                Return "https://" & host & v11APIAddress & input
            Else
                '' use http
                Return host.Replace("https://", "") & v11APIAddress & input
            End If
        Else
            '' is v10 or less
            If useHttps Then
                '' use HTTPS, added to the persons host option
                Return "https://" & host & v10APIAddress
            Else
                '' use HTTP ONLY
                Return host & v10APIAddress
            End If
        End If
    End Function
    Public Function doPost(ByVal postData As String)
        ' This sets the handler on ServicePointManager, so it replaces any process-wide
        ' certificate check each time a post is made, not only for this request.
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
        '' takes string and posts it to the host, returns string response
        Try
            '' must be connected
            If (host = "") Then
                ' An empty host or username stops the post before any request is created. The
                ' exception is logged by the generic handler below.
                Throw New Exception("No talreVo host was specified.  Unable to do post.")
            End If
            If (username = "") Then
                Throw New Exception("No talreVo API username was specified.  Unable to do post.")
            End If

            '' init request
            Dim request As WebRequest = WebRequest.Create(host)

            ' Only V11 attaches a NetworkCredential. V10 posts send no request credentials.
            If v11 Then
                '' apply credentials as needed
                Dim user As New NetworkCredential
                user.UserName = username
                user.Password = password
                request.Credentials = user
            End If

            request.Method = "POST"
            request.ContentType = "text/xml"

            '' convert post data to bytes
            Dim byteArray As Array
            ' V11 bodies are sent as UTF-8. V10 bodies use ASCII, where each non-ASCII
            ' character becomes "?", so the byte count equals the character count.
            If (v11) Then
                byteArray = System.Text.Encoding.UTF8.GetBytes(postData)
            Else
                byteArray = System.Text.Encoding.ASCII.GetBytes(postData)
            End If

            '' set timeout for request to 110 seconds -- allowing this for long talreVo page loading
            request.Timeout = 110000

            '' check for use of proxy
            If useProxy Then
                Dim proxy As WebProxy
                '' proxy is being used, apply settings from class properties
                If proxyPort <> "" Then
                    ' proxyPort is a string. CInt throws on a non-numeric value, and that
                    ' error is logged here as a doPost failure.
                    proxy = New WebProxy(proxyHost, CInt(proxyPort))
                Else
                    ' With no port, proxyHost is used as an address, and True makes local
                    ' addresses bypass the proxy.
                    proxy = New WebProxy(proxyHost, True)
                End If

                '' apply credentials
                If proxyUsername <> "" And proxyPassword <> "" Then
                    '' credentials are needed
                    proxy.Credentials = New NetworkCredential(proxyUsername, proxyPassword)
                End If

                '' apply proxy to web connection
                request.Proxy = proxy
            End If

            '' apply length of post to request
            request.ContentLength = byteArray.Length

            '' get request stream / write data / close stream
            Dim dataStream As Stream = request.GetRequestStream()
            ' ContentLength was set from byteArray.Length, so exactly that many bytes must be
            ' written before the stream is closed.
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()


            ''  get response data / get response stream / read response
            Dim TheResponse As WebResponse = request.GetResponse()

            ''   response must be read in different manner for each version
            Dim ResponseString As String = ""
            ' The reader encoding must match the body the server sends. Reading UTF-8 text as
            ' ASCII turns multi-byte characters into "?".
            If (v11) Then
                '' V11 encodes in UTF8
                Dim Reader As New StreamReader(TheResponse.GetResponseStream, System.Text.Encoding.UTF8)
                ResponseString = Reader.ReadToEnd()
                Reader.Close()
                TheResponse.Close()
            Else
                '' V10 and prior says the document is UTF8 while it is actually ASCII
                Dim Reader As New StreamReader(TheResponse.GetResponseStream, System.Text.Encoding.ASCII)
                ResponseString = Reader.ReadToEnd()
                Reader.Close()
                TheResponse.Close()
                ' Must run before the Substring below so that cleaned text is searched for the
                ' first "<".
                ResponseString = extra.remove_invalid(ResponseString, True)
                ' Skips anything before the first "<" so the V10 text starts at the markup.
                ' With no "<" present, IndexOf gives -1, Substring throws, and the handler
                ' below logs the failure.
                ResponseString = ResponseString.Substring(ResponseString.IndexOf("<"))
            End If
            ' Frees the connection: Mono keeps it taken until the response is closed, so with two
            ' responses left open the next post to the same host waits until it times out.
            TheResponse.Close()
            ' The match is checked on the response text of either version. It turns a
            ' normal-looking reply into an InternalException instead of returning it.
            If ResponseString.Contains("The section you are trying to access does not exist") Then
                Throw New InternalException("The called procedure does not exist in the V11 API")
            End If
            Return ResponseString
        Catch ex As InternalException
            Throw
        Catch ex As Exception
            '' log the error
            Dim et As New thrownError
            et.errorProcedure = "doPost"
            et.errorString = "An error occured while posting to talreVo :: " & ex.Message
            et.errorType = "internal"
            errors.Add(et)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Accepts a server certificate only when .NET reports no SSL policy errors, so a name
    ''' mismatch or an untrusted chain fails the post.
    ''' </summary>
    Public Function ValidateCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function
#End Region
End Class
