' Stand-in for the shop's site controller, a device on the shop's network that can't be had here.
' A plain HTTPS server on https://127.0.0.1:<port>/cgi-bin/<CGI application>?cmd=<command>. It
' keeps its site, registers and users in <folder>\siteController.xml and its data sets in
' <folder>\datasets\<command less its v/u prefix>.xml, and computes every answer from them.
' Commands: validate, releaseCredential, refInteg, changePassword, v<data set>, u<data set>.
' The session cookie comes in the Cookie header (credential=<cookie>); faults are HTTP 500 with
' <fault>text</fault>.
' Usage: SiteController.exe <port> [folder]   (folder: the data folder beside the program)
Imports System.Diagnostics
Imports System.Net
Imports System.Text
Imports System.Threading

Public Class SiteControllerServer
    Private ReadOnly mintPort As Integer
    Private ReadOnly mstrFolder As String
    Private mobjListener As HttpListener
    Private ReadOnly mcolSessions As New Dictionary(Of String, String)

    Private Class FaultException
        Inherits Exception
        Public Sub New(ByVal strText As String)
            MyBase.New(strText)
        End Sub
    End Class

    Public Sub New(ByVal intPort As Integer, ByVal strFolder As String)
        mintPort = intPort
        mstrFolder = strFolder
    End Sub

    ''' <summary>
    ''' Listens with the certificate Mono's HttpListener reads for the port, made first when missing.
    ''' Mono cannot use some keys (a part with a leading zero byte), so a key that fails its own
    ''' handshake is replaced.
    ''' </summary>
    Public Sub Start()
        Dim lstrCertDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener")
        Dim lstrCert As String = Path.Combine(lstrCertDir, mintPort & ".cer")

        For lintTry As Integer = 1 To 5
            If Not File.Exists(lstrCert) Then
                Dim lstrKey As String = Path.GetTempFileName()
                Dim lstrPem As String = Path.GetTempFileName()
                Directory.CreateDirectory(lstrCertDir)
                Openssl("req -x509 -newkey rsa:2048 -nodes -keyout """ & lstrKey & """ -out """ & lstrPem & """ -days 3650 -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1,DNS:localhost")
                Openssl("rsa -in """ & lstrKey & """ -outform PVK -pvk-none -out """ & Path.ChangeExtension(lstrCert, ".pvk") & """")
                Openssl("x509 -in """ & lstrPem & """ -outform DER -out """ & lstrCert & """")
                File.Delete(lstrKey)
                File.Delete(lstrPem)
            End If
            mobjListener = New HttpListener
            mobjListener.Prefixes.Add("https://127.0.0.1:" & mintPort & "/")
            mobjListener.Start()
            If HandshakeWorks() Then Exit For
            mobjListener.Close()
            File.Delete(lstrCert)
        Next
        Dim lobjThread As New Thread(AddressOf Listen) With {.IsBackground = True}
        lobjThread.Start()
    End Sub

    Private Function HandshakeWorks() As Boolean
        Try
            Using lobjClient As New Sockets.TcpClient("127.0.0.1", mintPort),
                  lobjTls As New Security.SslStream(lobjClient.GetStream(), False, Function(sender, cert, chain, errors) True)
                lobjTls.AuthenticateAsClient("127.0.0.1")
            End Using
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is System.Security.Authentication.AuthenticationException
            Return False
        End Try
    End Function

    Private Shared Sub Openssl(ByVal strArgs As String)
        Using lobjProcess As Process = Process.Start(New ProcessStartInfo("openssl", strArgs) With {.UseShellExecute = False, .RedirectStandardError = True})
            lobjProcess.StandardError.ReadToEnd()
            lobjProcess.WaitForExit()
            If lobjProcess.ExitCode <> 0 Then Throw New IOException("openssl " & strArgs & " failed")
        End Using
    End Sub

    Public Sub [Stop]()
        mobjListener.Close()
    End Sub

    Private Sub Listen()
        Do While mobjListener.IsListening
            Dim lobjContext As HttpListenerContext
            Try
                lobjContext = mobjListener.GetContext()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
                Exit Do
            End Try
            Dim lstrAnswer As String
            Try
                lobjContext.Response.StatusCode = 200
                lstrAnswer = Answer(lobjContext.Request)
            Catch ex As FaultException
                lobjContext.Response.StatusCode = 500
                lstrAnswer = New XElement("fault", ex.Message).ToString
            End Try
            Dim bytAnswer As Byte() = Encoding.UTF8.GetBytes(lstrAnswer)
            Try
                lobjContext.Response.ContentType = "text/xml; charset=utf-8"
                lobjContext.Response.ContentLength64 = bytAnswer.Length
                lobjContext.Response.OutputStream.Write(bytAnswer, 0, bytAnswer.Length)
                lobjContext.Response.Close()
            Catch ex As Exception
                ' The client hung up before the whole answer was sent.
            End Try
        Loop
    End Sub

    Private Function Answer(ByVal objRequest As HttpListenerRequest) As String
        Dim lstrQuery As String = Uri.UnescapeDataString(objRequest.Url.Query.TrimStart("?"c))
        Dim lintCmd As Integer = ("&" & lstrQuery).IndexOf("&cmd=")
        Dim lstrCmd As String = If(lintCmd < 0, "", lstrQuery.Substring(lintCmd + 4))
        Dim lstrBody As String
        Dim lobjSite As New XmlDocument
        Dim lobjBody As New XmlDocument
        Dim lobjUser As XmlElement

        If Not objRequest.Url.AbsolutePath.StartsWith("/cgi-bin/") Then Throw New FaultException("unknown path " & objRequest.Url.AbsolutePath)
        Using lobjReader As New StreamReader(objRequest.InputStream, Encoding.UTF8)
            lstrBody = lobjReader.ReadToEnd()
        End Using
        If lstrBody <> "" Then
            Try
                lobjBody.LoadXml(lstrBody)
            Catch ex As XmlException
                Throw New FaultException("the request is not well-formed XML: " & ex.Message)
            End Try
        End If
        lobjSite.Load(Path.Combine(mstrFolder, "siteController.xml"))

        If lstrCmd = "validate" Then
            lobjUser = FindUser(lobjSite, BodyText(lobjBody, "user"))
            If lobjUser Is Nothing OrElse lobjUser.GetAttribute("password") <> BodyText(lobjBody, "password") Then
                Throw New FaultException("invalid user name or password")
            End If
            Dim lstrCookie As String = Guid.NewGuid().ToString("N")
            mcolSessions(lstrCookie) = lobjUser.GetAttribute("name")
            Dim lobjCredential As New XElement("credential", New XElement("cookie", lstrCookie),
                New XElement("site", lobjSite.DocumentElement.GetAttribute("site")), New XElement("user", lobjUser.GetAttribute("name")))
            For Each lobjFunction As XmlElement In lobjUser.SelectNodes("function")
                lobjCredential.Add(New XElement("function", New XElement("FunctionCmd", lobjFunction.GetAttribute("cmd")),
                    New XElement("OTPRequired", lobjFunction.GetAttribute("otp"))))
            Next
            Return lobjCredential.ToString
        End If

        Dim lstrCookie2 As String = If(objRequest.Headers("Cookie"), "").Replace("credential=", "").Trim
        If Not mcolSessions.ContainsKey(lstrCookie2) Then Throw New FaultException("no credential: log on first")
        lobjUser = FindUser(lobjSite, mcolSessions(lstrCookie2))

        Select Case lstrCmd
            Case "releaseCredential"
                mcolSessions.Remove(lstrCookie2)
                Return "<released/>"
            Case "refInteg"
                Dim lobjRefInteg As XElement = <refInteg/>
                For Each lobjRegister As XmlNode In lobjSite.SelectNodes("//register")
                    lobjRefInteg.Add(XElement.Parse(lobjRegister.OuterXml))
                Next
                Return lobjRefInteg.ToString
            Case "changePassword"
                If lobjUser.GetAttribute("password") <> BodyText(lobjBody, "oldPassword") Then Throw New FaultException("the current password is not correct")
                If BodyText(lobjBody, "newPassword") = "" Then Throw New FaultException("the new password is empty")
                lobjUser.SetAttribute("password", BodyText(lobjBody, "newPassword"))
                lobjSite.Save(Path.Combine(mstrFolder, "siteController.xml"))
                Return "<passwordChanged/>"
        End Select

        ' Data sets: v<name> returns datasets\<name>.xml, u<name> stores the posted document there.
        If lstrCmd.Length < 2 OrElse Not "vu".Contains(lstrCmd(0)) Then Throw New FaultException("unknown command " & lstrCmd)
        Dim lstrFunction As String = lstrCmd.Split("&"c)(0)
        If lobjUser.SelectSingleNode("function[@cmd='" & lstrFunction.Replace("'", "") & "']") Is Nothing Then
            Throw New FaultException("no permission for " & lstrFunction)
        End If
        Dim lstrFile As String = Path.Combine(mstrFolder, "datasets", lstrCmd.Substring(1) & ".xml")
        If lstrCmd(0) = "u"c Then
            If lobjBody.DocumentElement Is Nothing Then Throw New FaultException("no data sent for " & lstrCmd)
            lobjBody.Save(lstrFile)
            Return "<stored/>"
        End If
        If Not File.Exists(lstrFile) Then Throw New FaultException("no data set " & lstrCmd.Substring(1))
        Dim lobjData As New XmlDocument
        lobjData.Load(lstrFile)
        ' A page request (the PLU page) keeps the first pageSize records.
        Dim intPageSize As Integer = If(IsNumeric(BodyText(lobjBody, "pageSize")), CInt(BodyText(lobjBody, "pageSize")), Integer.MaxValue)
        Do While lobjData.DocumentElement.ChildNodes.Count > intPageSize
            lobjData.DocumentElement.RemoveChild(lobjData.DocumentElement.LastChild)
        Loop
        Return lobjData.OuterXml
    End Function

    Private Shared Function FindUser(ByVal objSite As XmlDocument, ByVal strName As String) As XmlElement
        For Each lobjUser As XmlElement In objSite.SelectNodes("//user")
            If lobjUser.GetAttribute("name") = strName Then Return lobjUser
        Next
        Return Nothing
    End Function

    Private Shared Function BodyText(ByVal objBody As XmlDocument, ByVal strName As String) As String
        Dim lobjNode As XmlNode = objBody.SelectSingleNode("//" & strName)
        Return If(lobjNode Is Nothing, "", lobjNode.InnerText)
    End Function
End Class

Module Program
    Sub Main(ByVal args() As String)
        If args.Length = 0 OrElse Not IsNumeric(args(0)) Then
            Console.Error.WriteLine("Usage: SiteController.exe <port> [folder]")
            Environment.Exit(2)
        End If
        Dim lstrFolder As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        Dim lobjServer As New SiteControllerServer(CInt(args(0)), lstrFolder)
        lobjServer.Start()
        Console.WriteLine("Site controller stand-in on https://127.0.0.1:" & args(0) & "/ with data in " & lstrFolder)
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module
