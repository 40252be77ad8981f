' Stand-in for the maker's shared library SMTCommon (not to be had): the globals and general
' routines its programs share. Written from what the Import/Export Utility calls; see README.md.
Imports Microsoft.Win32

Public Module modCommonGlobal
    Public Const gcstrCrLf As String = vbCrLf
    Public Const gcstr2CrLf As String = vbCrLf & vbCrLf

    Public Enum enuColorIndex
        Random = 0
        Cyan = 1
        Yellow = 2
        Orange = 3
        Green = 4
        Red = 5
        Violet = 6
        Magenta = 7
        Blue = 8
    End Enum

    Public gstrApplicationName As String = ""
    Public gstrApplicationVersion As String = ""
    Public gstrStartupPath As String = ""
    Public gstrApplicationKey As String = ""
    Public gstrCommonKey As String = ""
    Public gstrUserDataPath As String = ""
    Public gstrAppDataPath As String = ""
    Public gstrErrorLogPath As String = ""
    Public gstrDebugFilesPath As String = ""
    Public gstrTraceFileName As String = ""
    Public gstrCookie As String = ""
    Public gstrHostAddress As String = ""
    Public gstrSite As String = ""
    Public gstrConnectionInfo As String = ""
    Public gstrStatus As String = ""
    Public gstrMSPWCPath As String = ""

    Public gblnIsInitializing As Boolean = False
    Public gblnDebugMode As Boolean = False
    Public gblnSharedData As Boolean = False
    Public gblnSuperSize As Boolean = False
    Public gblnSSL As Boolean = True
    Public gblnIsEventApp As Boolean = False
    Public gblnLoggedIn As Boolean = False

    Public genuBackgroundImageIndex As enuColorIndex = enuColorIndex.Random
    Public gRNG As New Random

    ''' <summary>Credential document returned by the site controller at log on.</summary>
    Public gCredential As XmlDocument = Nothing
    ''' <summary>Registers of the site, by system id, filled by GetRefInteg.</summary>
    Public gColRegisters As New Dictionary(Of Integer, clsRegisterType)
    Public gHttpConn As New clsHttpConnection
    Public gfrmChgPW As frmChgPsw = Nothing

    Public Function DisplayMessage(ByVal strText As String, ByVal strCaption As String, ByVal enuButtons As MessageBoxButtons, ByVal enuIcon As MessageBoxIcon, Optional ByVal objOwner As IWin32Window = Nothing) As DialogResult
        Return MessageBox.Show(objOwner, strText, strCaption, enuButtons, enuIcon)
    End Function

    ''' <summary>
    ''' Appends the error to the day's log file in gstrErrorLogPath and shows it when asked.
    ''' </summary>
    Public Sub ProcessException(ByVal ex As Exception, ByVal strClass As String, ByVal strMethod As String, ByVal blnShow As Boolean, ByVal strExtra As String)
        Dim lstrText As String = Date.Now.ToString & " " & gstrApplicationName & " " & gstrApplicationVersion & gcstrCrLf &
            strClass & "." & strMethod & ": " & ex.Message & gcstrCrLf & strExtra & gcstrCrLf & ex.ToString & gcstr2CrLf

        Try
            File.AppendAllText(gstrErrorLogPath & "Error_" & Date.Now.ToString("yyyyMMdd") & ".log", lstrText)
        Finally
            If blnShow Then
                DisplayMessage(ex.Message & gcstr2CrLf & "Location: " & strClass & "." & strMethod, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    ''' <summary>Forms that GetFormPosition has placed.</summary>
    Private ReadOnly mcolPlaced As New Runtime.CompilerServices.ConditionalWeakTable(Of Form, Object)

    ''' <summary>
    ''' Puts the form where SaveFormPosition left it (and sizes it when blnSize), from the registry
    ''' key gstrApplicationKey\FormName.
    ''' </summary>
    Public Sub GetFormPosition(ByVal frm As Form, ByVal blnSize As Boolean)
        Dim lclsRegistry As New clsRegistry
        Dim lobjBounds As Rectangle = frm.Bounds

        With lclsRegistry
            .ClassKey = RegistryHive.CurrentUser
            .SectionKey = gstrApplicationKey & "\" & frm.Name
            .ValueKey = "Left"
            If .ValueExists Then
                lobjBounds.X = .KeyIntegerValue
                .ValueKey = "Top"
                lobjBounds.Y = .KeyIntegerValue
                .ValueKey = "Width"
                If blnSize AndAlso .ValueExists Then
                    lobjBounds.Width = .KeyIntegerValue
                    .ValueKey = "Height"
                    lobjBounds.Height = .KeyIntegerValue
                End If
                frm.StartPosition = FormStartPosition.Manual
                frm.Bounds = lobjBounds
            End If
        End With
        mcolPlaced.Remove(frm)
        mcolPlaced.Add(frm, Nothing)
    End Sub

    ''' <summary>
    ''' Saves the place (and the size when blnSize) of a normal window. Moves made while the program
    ''' starts, or before GetFormPosition has placed the form (while its window is made), are not
    ''' saved.
    ''' </summary>
    Public Sub SaveFormPosition(ByVal frm As Form, ByVal blnSize As Boolean)
        Dim lclsRegistry As New clsRegistry
        Dim lobjPlaced As Object = Nothing

        If gblnIsInitializing OrElse Not mcolPlaced.TryGetValue(frm, lobjPlaced) OrElse frm.WindowState <> FormWindowState.Normal Then Exit Sub
        With lclsRegistry
            .ClassKey = RegistryHive.CurrentUser
            .SectionKey = gstrApplicationKey & "\" & frm.Name
            .ValueKey = "Left"
            .KeyIntegerValue = frm.Left
            .ValueKey = "Top"
            .KeyIntegerValue = frm.Top
            If blnSize Then
                .ValueKey = "Width"
                .KeyIntegerValue = frm.Width
                .ValueKey = "Height"
                .KeyIntegerValue = frm.Height
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies the site controller addresses of the old INI file (Ixdara\SMT Common\SMTCommon.ini in
    ''' the common application data folder, lines IP0=address, IP1=address...) into the registry list
    ''' gstrCommonKey\IPList.
    ''' </summary>
    Public Sub ConvertINIInfo()
        Dim lclsRegistry As New clsRegistry
        Dim lstrIniFile As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ixdara\SMT Common\SMTCommon.ini"
        Dim lintCount As Integer = 0

        If Not File.Exists(lstrIniFile) Then Exit Sub
        lclsRegistry.ClassKey = RegistryHive.CurrentUser
        lclsRegistry.SectionKey = gstrCommonKey & "\IPList"
        For Each lstrLine As String In File.ReadAllLines(lstrIniFile)
            Dim lintEq As Integer = lstrLine.IndexOf("="c)
            If lintEq > 2 AndAlso lstrLine.StartsWith("IP", StringComparison.OrdinalIgnoreCase) AndAlso IsNumeric(lstrLine.Substring(2, lintEq - 2)) AndAlso lstrLine.Substring(lintEq + 1).Trim <> "" Then
                lclsRegistry.ValueKey = "IP" & lintCount
                lclsRegistry.KeyStringValue = lstrLine.Substring(lintEq + 1).Trim
                lintCount += 1
            End If
        Next
    End Sub
End Module

''' <summary>One register of the site, as the referential data lists it.</summary>
Public Class clsRegisterType
    Public sysid As Integer
    Public registerType As String = ""
End Class
