' Stand-in for the maker's shared library SMTCommon (not to be had): the Log On dialog. The address
' list is the registry list gstrCommonKey\IPList (IP0, IP1...); a new address is added to it after
' a successful log on.
Imports System.Net
Imports System.ServiceModel
Imports Microsoft.Win32

Public Class frmLogin
    Inherits Form

    Friend cboAddress As New ComboBox With {.Name = "cboAddress"}
    Friend txtUser As New TextBox With {.Name = "txtUser"}
    Friend txtPassword As New TextBox With {.Name = "txtPassword", .PasswordChar = "*"c}
    Friend WithEvents cmdOK As New Button With {.Name = "cmdOK", .Text = "OK"}
    Private mclsRegistry As New clsRegistry With {.ClassKey = RegistryHive.CurrentUser}

    Public Sub New()
        Text = "Log On"
        Name = "frmLogin"
        AddField(Me, "Site Controller:", cboAddress, 0)
        AddField(Me, "User:", txtUser, 1)
        AddField(Me, "Password:", txtPassword, 2)
        AddButtons(Me, cmdOK, New Button With {.Name = "cmdCancel", .Text = "Cancel"}, 3)

        mclsRegistry.SectionKey = gstrCommonKey & "\IPList"
        Do
            mclsRegistry.ValueKey = "IP" & cboAddress.Items.Count
            If Not mclsRegistry.ValueExists Then Exit Do
            cboAddress.Items.Add(mclsRegistry.KeyStringValue)
        Loop
        If cboAddress.Items.Count > 0 Then cboAddress.SelectedIndex = 0
    End Sub

    Private Sub frmLogin_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Mono maps a window only when its Load has ended, and the main window opens this dialog
        ' from its Load: show the owner again so that the dialog opens over it.
        If Owner IsNot Nothing AndAlso Owner.Visible Then
            Owner.Hide()
            Owner.Show()
        End If
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim lobjCredential As XmlDocument

        If cboAddress.Text.Trim = "" OrElse txtUser.Text.Trim = "" OrElse txtPassword.Text = "" Then
            DisplayMessage("Enter the site controller's address, your user name and your password.", "Log On", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Me)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        Try
            With gHttpConn
                .ResetParams()
                .SSL = gblnSSL
                .SiteIP = cboAddress.Text.Trim
                .Cookie = ""
                lobjCredential = .SendForXml("validate", <validate><user><%= txtUser.Text.Trim %></user><password><%= txtPassword.Text %></password></validate>.ToString)
                .Cookie = lobjCredential.SelectSingleNode("//cookie").InnerText
            End With
            gCredential = lobjCredential
            gstrCookie = gHttpConn.Cookie
            gstrSite = lobjCredential.SelectSingleNode("//site").InnerText
            gstrHostAddress = gHttpConn.SiteIP
            gstrConnectionInfo = gstrHostAddress
            gstrStatus = "Connected"
            If Not cboAddress.Items.Contains(gstrHostAddress) Then
                mclsRegistry.ValueKey = "IP" & cboAddress.Items.Count
                mclsRegistry.KeyStringValue = gstrHostAddress
            End If
            gblnLoggedIn = True
            DialogResult = DialogResult.OK
        Catch ex As FaultException
            DisplayMessage(ex.Message, "Log On Failed", MessageBoxButtons.OK, MessageBoxIcon.Error, Me)
        Catch ex As WebException
            DisplayMessage("The site controller at " & cboAddress.Text.Trim & " could not be reached." & gcstr2CrLf & ex.Message, "Log On Failed", MessageBoxButtons.OK, MessageBoxIcon.Error, Me)
        Finally
            gHttpConn.ResetParams()
            Cursor = Cursors.Default
        End Try
    End Sub
End Class
