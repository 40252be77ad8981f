' Stand-in for the maker's shared library SMTCommon (not to be had): the site controller
' functions built on gHttpConn.
Imports System.Net
Imports System.Text

Public Module modCommonCGI

    ''' <summary>Points gHttpConn at the logged-on session.</summary>
    Private Sub UseSession()
        gHttpConn.SSL = gblnSSL
        gHttpConn.SiteIP = gstrHostAddress
        gHttpConn.Cookie = gstrCookie
    End Sub

    ''' <summary>
    ''' Gets the data set of strCmd and returns its XML. The answer is saved in strFolder as the
    ''' item's file (the command less its prefix, + ".xml"); without blnSave it is not kept.
    ''' strRequestOrCGI is the request XML to post (the PLU page request), a CGI application name,
    ''' or "" for the default one; strParams adds "&amp;name=value" parts to the command.
    ''' </summary>
    Public Function RetrieveXML(ByVal strCmd As String, ByVal blnSave As Boolean, ByVal strFolder As String, ByVal strRequestOrCGI As String, ByVal strParams As String) As String
        Dim lstrFolder As String = If(blnSave, strFolder, Path.GetTempPath())
        Dim lobjRequest As New XmlDocument
        Dim lstrFile As String

        strCmd &= strParams
        lstrFile = lstrFolder & clsHttpConnection.DataFileName(strCmd)
        Try
            UseSession()
            With gHttpConn
                If strCmd = "vPLUs" OrElse strCmd = "vPLUUpdateStatus" Then .CGIApplication = .CGIPLU
                If strRequestOrCGI.StartsWith("<") Then
                    lobjRequest.LoadXml(strRequestOrCGI)
                    If Not .ExportPostData(lstrFolder, strCmd, lobjRequest) Then Return ""
                Else
                    If strRequestOrCGI <> "" Then .CGIApplication = strRequestOrCGI
                    If Not .ExportGetData(lstrFolder, strCmd) Then Return ""
                End If
            End With
            RetrieveXML = File.ReadAllText(lstrFile)
            If Not blnSave Then File.Delete(lstrFile)
        Finally
            gHttpConn.ResetParams()
        End Try
    End Function

    ''' <summary>Sends the document to the site controller with the "u" command for strCmd.</summary>
    Public Function SaveXMLtoSiteController(ByVal objDoc As XmlDocument, ByVal strCmd As String) As Boolean
        Try
            UseSession()
            Using gHttpConn.Send("u" & strCmd, Encoding.UTF8.GetBytes(objDoc.OuterXml))
            End Using
            Return True
        Catch ex As WebException
            Return False
        Finally
            gHttpConn.ResetParams()
        End Try
    End Function

    ''' <summary>
    ''' Makes a name safe for a file by replacing the characters a file name may not hold with "_";
    ''' blnReplaceDots replaces dots as well. The caller adds the extension.
    ''' </summary>
    Public Function MakeCorrectFileName(ByVal strName As String, ByVal blnReplaceDots As Boolean) As String
        For Each lchrBad As Char In "\/:*?""<>|" & If(blnReplaceDots, ".", "")
            strName = strName.Replace(lchrBad, "_"c)
        Next
        Return strName
    End Function

    ''' <summary>Loads the site's registers (referential data) into gColRegisters.</summary>
    Public Function GetRefInteg() As Boolean
        Try
            Dim lobjDoc As XmlDocument = gHttpConn.SendForXml("refInteg", Nothing)
            gColRegisters.Clear()
            For Each lobjNode As XmlNode In lobjDoc.SelectNodes("//register")
                Dim lobjRegister As New clsRegisterType
                lobjRegister.sysid = CInt(lobjNode.SelectSingleNode("sysid").InnerText)
                lobjRegister.registerType = lobjNode.SelectSingleNode("registerType").InnerText
                gColRegisters(lobjRegister.sysid) = lobjRegister
            Next
            Return True
        Catch ex As Exception
            ProcessException(ex, "modCommonCGI", "GetRefInteg", True, "")
            Return False
        Finally
            gHttpConn.ResetParams()
        End Try
    End Function
End Module

''' <summary>Builds the request for one page of PLUs.</summary>
Public Class clsPLUConf
    Public Property PLUPageSize As Integer = 1000

    Public ReadOnly Property GetPLUPageRequest As String
        Get
            Return <PLUPageRequest><pageSize><%= PLUPageSize %></pageSize></PLUPageRequest>.ToString()
        End Get
    End Property
End Class
