Imports System.IO
Imports System.Net
Imports System.Text

Namespace comm
    ''' <summary>
    ''' One request to the site: a GET, or a form POST of strPostdata when that is set. The body is
    ''' read with encoding into ResHtml and the response's cookies land in cookieGet.
    ''' </summary>
    Public Class HttpProc
        Public strUrl As String = ""
        Public strPostdata As String = ""
        Public strRefUrl As String = ""
        Public cookiePost As CookieCollection
        Public cookieGet As New CookieCollection
        Public encoding As Encoding = Encoding.GetEncoding("GB2312")
        Public ResHtml As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal url As String)
            strUrl = url
        End Sub

        Public Sub New(ByVal url As String, ByVal postData As String)
            strUrl = url
            strPostdata = postData
        End Sub

        Public Sub New(ByVal url As String, ByVal cookies As CookieCollection)
            strUrl = url
            cookiePost = cookies
        End Sub

        ''' <summary>
        ''' The request Proc sends. Every cookie of cookiePost goes to the host asked, whatever
        ''' Domain it names.
        ''' </summary>
        Public Function CreateRequest() As HttpWebRequest
            Dim uri As New Uri(strUrl)
            Dim req As HttpWebRequest = DirectCast(WebRequest.Create(uri), HttpWebRequest)
            req.CookieContainer = New CookieContainer
            If cookiePost IsNot Nothing Then
                For Each c As Cookie In cookiePost
                    req.CookieContainer.Add(New Cookie(c.Name, c.Value, "/", uri.Host))
                Next
            End If
            If Len(strRefUrl) > 0 Then req.Referer = strRefUrl
            If Len(strPostdata) > 0 Then
                Dim data() As Byte = encoding.GetBytes(strPostdata)
                req.Method = "POST"
                req.ContentType = "application/x-www-form-urlencoded"
                req.ContentLength = data.Length
                Using s As Stream = req.GetRequestStream()
                    s.Write(data, 0, data.Length)
                End Using
            End If
            Return req
        End Function

        ''' <summary>
        ''' Returns the body, or "" when the request fails.
        ''' </summary>
        Public Function Proc() As String
            ResHtml = ""
            Try
                Using res As HttpWebResponse = DirectCast(CreateRequest().GetResponse(), HttpWebResponse)
                    cookieGet = res.Cookies
                    Using sr As New StreamReader(res.GetResponseStream(), encoding)
                        ResHtml = sr.ReadToEnd()
                    End Using
                End Using
            Catch ex As Exception
                ' A failed request leaves ResHtml "".
            End Try
            Return ResHtml
        End Function
    End Class
End Namespace
