' Stand-in for the maker's shared library SMTCommon (not to be had): the HTTPS connection to the
' site controller. Requests go to http[s]://<SiteIP>/cgi-bin/<CGIApplication>?cmd=<cmd>[&name=value]
' with the session cookie in the Cookie header; a fault answer (HTTP 500, <fault>text</fault>)
' becomes a FaultException with that text.
Imports System.Net
Imports System.ServiceModel
Imports System.Text

Public Class clsHttpConnection
    Private mParams As New List(Of KeyValuePair(Of String, String))

    Public ReadOnly Property CGIDefault As String = "CGI"
    Public ReadOnly Property CGIPLU As String = "CGIPLU"
    Public Property CGIApplication As String = "CGI"
    Public Property SSL As Boolean = True
    Public Property SiteIP As String = ""
    Public Property Cookie As String = ""

    Shared Sub New()
        ' The site controller presents its own self-signed certificate.
        ServicePointManager.ServerCertificateValidationCallback = Function(sender, cert, chain, errors) True
        ServicePointManager.Expect100Continue = False
    End Sub

    ''' <summary>Sets a query part; a command may carry its own "&amp;name=value" parts.</summary>
    Public Sub SetParam(ByVal strName As String, ByVal strValue As String)
        mParams.RemoveAll(Function(p) p.Key = strName)
        mParams.Add(New KeyValuePair(Of String, String)(strName, strValue))
    End Sub

    Public Sub ResetParams()
        mParams.Clear()
        CGIApplication = CGIDefault
    End Sub

    ''' <summary>Sends the command (POST when there is a body) and returns the answer.</summary>
    Friend Function Send(ByVal strCmd As String, ByVal bytBody As Byte()) As HttpWebResponse
        Dim lobjRequest As HttpWebRequest

        SetParam("cmd", strCmd)
        lobjRequest = CType(WebRequest.Create(If(SSL, "https://", "http://") & SiteIP & "/cgi-bin/" & CGIApplication & "?" &
            String.Join("&", mParams.ConvertAll(Function(p) p.Key & "=" & p.Value))), HttpWebRequest)
        If Cookie <> "" Then lobjRequest.Headers(HttpRequestHeader.Cookie) = "credential=" & Cookie
        If bytBody IsNot Nothing Then
            lobjRequest.Method = "POST"
            lobjRequest.ContentType = "text/xml; charset=utf-8"
            lobjRequest.ContentLength = bytBody.Length
            Using lobjStream As Stream = lobjRequest.GetRequestStream()
                lobjStream.Write(bytBody, 0, bytBody.Length)
            End Using
        End If
        Try
            Return CType(lobjRequest.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing AndAlso CType(ex.Response, HttpWebResponse).StatusCode = HttpStatusCode.InternalServerError
            Dim lobjFault As New XmlDocument
            lobjFault.Load(ex.Response.GetResponseStream())
            Throw New FaultException(lobjFault.DocumentElement.InnerText)
        End Try
    End Function

    ''' <summary>Sends the command and returns the XML document it answers.</summary>
    Friend Function SendForXml(ByVal strCmd As String, ByVal strBody As String) As XmlDocument
        Dim lobjDoc As New XmlDocument
        Using lobjResponse As HttpWebResponse = Send(strCmd, If(strBody Is Nothing, Nothing, Encoding.UTF8.GetBytes(strBody)))
            lobjDoc.Load(lobjResponse.GetResponseStream())
        End Using
        Return lobjDoc
    End Function

    ''' <summary>File name of a command's data set: the command less its v/u prefix, + ".xml".</summary>
    Friend Shared Function DataFileName(ByVal strCmd As String) As String
        Return strCmd.Substring(1) & ".xml"
    End Function

    ''' <summary>Streams the command's answer into its data file in strFolder.</summary>
    Private Function SaveAnswer(ByVal strFolder As String, ByVal strCmd As String, ByVal bytBody As Byte()) As Boolean
        Using lobjResponse As HttpWebResponse = Send(strCmd, bytBody),
              lobjFile As FileStream = File.Create(strFolder & DataFileName(strCmd))
            lobjResponse.GetResponseStream().CopyTo(lobjFile)
        End Using
        Return True
    End Function

    Public Function ExportGetData(ByVal strFolder As String, ByVal strCmd As String) As Boolean
        Return SaveAnswer(strFolder, strCmd, Nothing)
    End Function

    Public Function ExportPostData(ByVal strFolder As String, ByVal strCmd As String, ByVal objRequest As XmlDocument) As Boolean
        Return SaveAnswer(strFolder, strCmd, Encoding.UTF8.GetBytes(objRequest.OuterXml))
    End Function

    ''' <summary>
    ''' Sends a data file with the "u" command for strCmd; blnCheckXml loads it first, so a file
    ''' that is not well-formed throws XmlException and is not sent.
    ''' </summary>
    Public Function ImportPostData(ByVal strFile As String, ByVal strCmd As String, ByVal blnCheckXml As Boolean) As Boolean
        If blnCheckXml Then
            Dim lobjDoc As New XmlDocument
            lobjDoc.Load(strFile)
        End If
        Using Send("u" & strCmd, File.ReadAllBytes(strFile))
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Ends the session on the site controller. The session ends on this side whatever the answer,
    ''' so a credential the site controller has already dropped is not an error.
    ''' </summary>
    Public Sub ReleaseCredential()
        If Cookie = "" Then Exit Sub
        Try
            Using Send("releaseCredential", Nothing)
            End Using
        Catch ex As Exception When TypeOf ex Is FaultException OrElse TypeOf ex Is WebException
        Finally
            Cookie = ""
            ResetParams()
        End Try
    End Sub
End Class
