' Main window: on load it reads the saved background colour and super-size setting from the
' current user's registry, fills the status bar, restores the window position and opens the login
' dialog at once. Login and logout swap which menu items are enabled and update the status bar; a
' login counts as connected only after referential integrity loads. Menu handlers open reusable
' child forms, change the background, toggle super-size and relocate the data folder, each
' persisting its setting under the gstrApplicationKey registry section. Moving, resizing and
' closing the window save its position.
Option Strict Off
Option Explicit On

Imports SMTCommon
Imports SMTCommon.clsCommon
Imports SMTCommon.modCommonGlobal
Imports SMTCommon.clsRegistry

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Settings are applied before the window is made visible, and the login prompt is raised last
    ''' so the status bar and menus are already in their logged-out state when it appears.
    ''' </summary>
    Private Sub frmMain_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load

        Dim lclsWinRegistry As New clsRegistry

        Try
            ' String.Contains compares ordinally, so this match is case-sensitive.
            If gstrStartupPath.Contains("Program Files") Then
                Me.mnuOptionsSharing.Visible = True
            Else
                Me.mnuOptionsSharing.Visible = False
            End If

            gblnIsEventApp = False

            'get last entries from registry
            With lclsWinRegistry
                .ClassKey = Microsoft.Win32.RegistryHive.CurrentUser
                .SectionKey = gstrApplicationKey

                'get background color
                .ValueKey = "BackgroundColor"
                ' The stored integer is cast straight to the enum; SetBackGround then writes the
                ' same value back to the registry.
                genuBackgroundImageIndex = CType(.KeyIntegerValue, enuColorIndex)
                Call SetBackGround()

                gblnSSL = True

				'Check if super size is enabled.
				.ValueKey = "SuperSize"
				' Only a stored value of exactly 1 turns super-size on; any other value leaves it
				' off.
				gblnSuperSize = (.KeyIntegerValue = 1)
				mnuOptionsSuperSizePLU.Checked = gblnSuperSize
			End With

            ' Status bar items are looked up by their Name keys, so renaming an item in the
            ' designer breaks these lookups.
            sbStatusBar.Items("Status").Text = "<N/A>"
            sbStatusBar.Items("SSite").Text = "<N/A>"
            sbStatusBar.Items("IP").Text = "<N/A>"
            sbStatusBar.Items("CopyRight").Text = My.Application.Info.Copyright

            sbStatusBar.Refresh()

            Call SetMenu(True)

            Call GetFormPosition(Me, True)

            mnuOptionsSharing.Visible = True
            mnuOptionsSharingShared.Checked = gblnSharedData
            mnuOptionsSharingNotShared.Checked = Not mnuOptionsSharingShared.Checked

            ' The initializing flag is cleared before the login dialog opens, so code run during
            ' login sees a fully loaded main form.
            gblnIsInitializing = False
            Me.Visible = True

            ' PerformClick raises Click only for an enabled item, so this relies on mnuLogin being
            ' enabled here.
            mnuLogin.PerformClick()

        Catch ex As Exception
            ' Any failure during load is reported with this form's type and method name instead of
            ' stopping startup.
            ProcessException(ex, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, True, "")
        End Try

    End Sub

    ''' <summary>
    ''' Shows the background image for genuBackgroundImageIndex, checks the matching colour menu
    ''' item and saves the choice to the registry.
    ''' </summary>
    Friend Sub SetBackGround()

        Dim lclsWinRegistry As New clsRegistry
        Dim lenuImageIndex As enuColorIndex

        lenuImageIndex = enuColorIndex.Random

        ' All checks are cleared first so that after the Select below only the shown colour, plus
        ' Random when chosen, stays checked.
        mnuBGColorRandom.Checked = False
        mnuBGColorYellow.Checked = False
        mnuBGColorGreen.Checked = False
        mnuBGColorRed.Checked = False
        mnuBGColorViolet.Checked = False
        mnuBGColorCyan.Checked = False
        mnuBGColorBlue.Checked = False
        mnuBGColorMagenta.Checked = False
        mnuBGColorOrange.Checked = False

        If genuBackgroundImageIndex = enuColorIndex.Random Then
            ' NextDouble is in [0,1), so this gives 1 to 8; for example 0.99 * 8 = 7.92, Int gives
            ' 7, plus 1 is 8.
            lenuImageIndex = CInt(Int(gRNG.NextDouble() * 8)) + 1
            mnuBGColorRandom.Checked = True
        Else
            lenuImageIndex = genuBackgroundImageIndex
        End If

        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch

        ' A value matching none of these cases leaves the previous image in place and no colour
        ' item checked.
        Select Case lenuImageIndex
            Case enuColorIndex.Yellow
                Me.BackgroundImage = My.Resources.BackgroundYellow
                mnuBGColorYellow.Checked = True
            Case enuColorIndex.Green
                Me.BackgroundImage = My.Resources.BackgroundGreen
                mnuBGColorGreen.Checked = True
            Case enuColorIndex.Red
                Me.BackgroundImage = My.Resources.BackgroundRed
                mnuBGColorRed.Checked = True
            Case enuColorIndex.Violet
                Me.BackgroundImage = My.Resources.BackgroundViolet
                mnuBGColorViolet.Checked = True
            Case enuColorIndex.Cyan
                Me.BackgroundImage = My.Resources.BackgroundCyan
                mnuBGColorCyan.Checked = True
            Case enuColorIndex.Magenta
                Me.BackgroundImage = My.Resources.BackgroundMagenta
                mnuBGColorMagenta.Checked = True
            Case enuColorIndex.Orange
                Me.BackgroundImage = My.Resources.BackgroundOrange
                mnuBGColorOrange.Checked = True
            Case enuColorIndex.Blue
                Me.BackgroundImage = My.Resources.BackgroundBlue
                mnuBGColorBlue.Checked = True
        End Select

        With lclsWinRegistry
            .ClassKey = Microsoft.Win32.RegistryHive.CurrentUser
            .SectionKey = gstrApplicationKey
            .ValueKey = "BackgroundColor"
            ' The requested index is saved, not the colour actually drawn, so a Random choice
            ' stays Random and picks again on the next start.
            .KeyIntegerValue = CInt(genuBackgroundImageIndex)

        End With

    End Sub

    ''' <summary>
    ''' Uses the external multi-site password program when it can be found; otherwise offers to
    ''' change the password on this site only.
    ''' </summary>
    Public Sub mnuChgPasswd_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuChgPasswd.Click

        ' The program's path is looked up once and cached in gstrMSPWCPath for later clicks.
        If String.IsNullOrEmpty(gstrMSPWCPath) Then
            gstrMSPWCPath = CheckForMSPWChange()
        End If

        If String.IsNullOrEmpty(gstrMSPWCPath) Then
            If MessageBox.Show("The Multi-Site Password Change Program could not be found. Proceed with changing password just on this site?", "Program Not Found", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = System.Windows.Forms.DialogResult.Yes Then
                'open change password form
                If gfrmChgPW Is Nothing OrElse gfrmChgPW.IsDisposed Then
                    ' One change-password form is reused until it has been disposed.
                    gfrmChgPW = New frmChgPsw
                End If
                Me.Cursor = Cursors.WaitCursor
                gfrmChgPW.Show()
            End If
        Else
            ' The session is marked logged out because the user must log in again with the new
            ' password after using the external program.
            gblnLoggedIn = False

            Me.Cursor = Cursors.Default

            DisplayMessage("Application will now open the multi-site password change application. Please change your password there. Afterwards, re-attempt your login with the new credentials.", "Notice", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Nothing)

            LaunchMSPWChange()
        End If
        ' Every branch ends here, so the wait cursor set above never stays on.
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Public Sub mnuExport_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuExport.Click
        ' One export form is kept and reused while it is alive; it is shown with this window as
        ' owner, unlike the import form.
        If gfrmExport Is Nothing OrElse gfrmExport.IsDisposed Then
            gfrmExport = New frmExport
        End If

        gfrmExport.Show(Me)
    End Sub

    Public Sub mnuFileExit_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuFileExit.Click
        Close()
    End Sub

    Public Sub mnuImport_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuImport.Click
        If gfrmImport Is Nothing OrElse gfrmImport.IsDisposed Then
            gfrmImport = New frmImport
        End If

        gfrmImport.Show()
    End Sub

    ''' <summary>
    ''' Clears the session cookie and credentials, restores the logged-out menus and status bar,
    ''' then prompts for login again.
    ''' </summary>
    Public Sub mnuLogOut_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuLogOut.Click
        Me.Cursor = Cursors.WaitCursor

        gstrCookie = ""

        Call gHttpConn.ReleaseCredential()

        gblnLoggedIn = False
        Call SetMenu(True)
        mnuLogOut.Enabled = False
        ' mnuLogin must be enabled before the PerformClick below, or the click would not be
        ' raised.
        mnuLogin.Enabled = True
        mnuChgPasswd.Enabled = False
        gstrStatus = "Not Connected"
        sbStatusBar.Items("Status").Text = gstrStatus
        sbStatusBar.Items("SSite").Text = "<N/A>"
        sbStatusBar.Items("IP").Text = "<N/A>"
        sbStatusBar.Refresh()

        Me.Cursor = Cursors.Default

        mnuLogin.PerformClick()

    End Sub

    ''' <summary>
    ''' Shows the login dialog modally, then reads gblnLoggedIn to decide whether to finish
    ''' connecting.
    ''' </summary>
    Public Sub mnuLogin_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuLogin.Click
        Dim frm As New frmLogin

        Me.Cursor = Cursors.WaitCursor

        With frm
            .ShowDialog(Me)
        End With

        If gblnLoggedIn Then
            sbStatusBar.Items("Status").Text = "Getting Referential Integrity"
            sbStatusBar.Refresh()

            ' If referential integrity cannot be loaded the login is treated as failed, and the
            ' menus and status bar keep their logged-out state.
            If Not GetRefInteg() Then
                gblnLoggedIn = False
            Else
                Call SetMenu(False)

                sbStatusBar.Items("Status").Text = "Connected"
                ' A single ampersand in a ToolStrip item's text marks a mnemonic, so it is doubled
                ' to show literally; for example "A&B" becomes "A&&B".
                sbStatusBar.Items("SSite").Text = gstrSite.Replace("&", "&&")
                sbStatusBar.Items("IP").Text = gstrConnectionInfo
                sbStatusBar.Refresh()

                mnuLogin.Enabled = False
                mnuLogOut.Enabled = True
                mnuChgPasswd.Enabled = True
            End If
        End If

        ' A fresh login form is created on each click and disposed here whatever the outcome.
        frm.Dispose()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' The item's check state is flipped here by hand, and the same 0 or 1 is written to the
    ''' registry and to gblnSuperSize so they agree.
    ''' </summary>
    Public Sub mnuOptionsSuperSizePLU_Click(eventSender As Object, eventArgs As EventArgs) Handles mnuOptionsSuperSizePLU.Click

        Dim lclsWinRegistry As New clsRegistry

        With lclsWinRegistry
            .ClassKey = Microsoft.Win32.RegistryHive.CurrentUser
            .SectionKey = gstrApplicationKey
            .ValueKey = "SuperSize"

            If mnuOptionsSuperSizePLU.Checked Then
                mnuOptionsSuperSizePLU.Checked = False
                .KeyIntegerValue = 0
                gblnSuperSize = False
            Else
                mnuOptionsSuperSizePLU.Checked = True
                .KeyIntegerValue = 1
                gblnSuperSize = True
            End If

        End With

    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        EndApp(False)
    End Sub

    ''' <summary>
    ''' FormClosing runs before FormClosed, so credentials are released and the position saved
    ''' before EndApp is called.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If gblnLoggedIn Then
            gHttpConn.ReleaseCredential()
        End If
        Call SaveFormPosition(Me, True)
    End Sub

#Region "Background Colors"
    ''' <summary>
    ''' Each colour handler only sets the requested index; SetBackGround does the drawing, menu
    ''' checks and saving.
    ''' </summary>
    Private Sub mnuBGColorCyan_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorCyan.Click
        genuBackgroundImageIndex = enuColorIndex.Cyan
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorGreen_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorGreen.Click
        genuBackgroundImageIndex = enuColorIndex.Green
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorMagenta_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorMagenta.Click
        genuBackgroundImageIndex = enuColorIndex.Magenta
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorOrange_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorOrange.Click
        genuBackgroundImageIndex = enuColorIndex.Orange
        Call SetBackGround()
    End Sub

    ''' <summary>
    ''' Selecting Random stores the Random index itself, so SetBackGround picks a colour now and on
    ''' each later start.
    ''' </summary>
    Private Sub mnuBGColorRandom_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorRandom.Click
        genuBackgroundImageIndex = enuColorIndex.Random
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorRed_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorRed.Click
        genuBackgroundImageIndex = enuColorIndex.Red
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorViolet_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorViolet.Click
        genuBackgroundImageIndex = enuColorIndex.Violet
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorYellow_Click(sender As Object, e As System.EventArgs) Handles mnuBGColorYellow.Click
        genuBackgroundImageIndex = enuColorIndex.Yellow
        Call SetBackGround()
    End Sub

    Private Sub mnuBGColorBlue_Click(sender As System.Object, e As System.EventArgs) Handles mnuBGColorBlue.Click
        genuBackgroundImageIndex = enuColorIndex.Blue
        Call SetBackGround()
    End Sub
#End Region

    Private Sub mnuOptionsAbout_Click(sender As System.Object, e As System.EventArgs) Handles mnuOptionsAbout.Click
        Dim frm As New frmAbout()

        Try
            Me.Cursor = Cursors.WaitCursor

            frm.SourceForm = Me

            With frm
                .ShowDialog()
                .Dispose()
            End With

            frm = Nothing

        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The position is saved on every move event, not only when the window closes.
    ''' </summary>
    Private Sub frmMain_Move(sender As System.Object, e As System.EventArgs) Handles Me.Move
        Call SaveFormPosition(Me, True)
    End Sub

    Private Sub frmMain_ResizeEnd(sender As System.Object, e As System.EventArgs) Handles Me.ResizeEnd
        Call SaveFormPosition(Me, True)
    End Sub

    Private Sub mnuOptionsAppFiles_Click(sender As System.Object, e As System.EventArgs) Handles mnuOptionsAppFiles.Click
        If DisplayMessage("Windows Explorer will be opened to the folder containing the application's auxiliary files. This location cannot be changed.", "Notice", MessageBoxButtons.OKCancel, MessageBoxIcon.Information, Nothing) = System.Windows.Forms.DialogResult.OK Then
            ' The trailing backslash is trimmed so it cannot escape the closing quote; for example
            ' C:\Data\ is passed as "C:\Data".
            Process.Start("explorer.exe", """" & gstrAppDataPath.TrimEnd("\"c) & """")
        End If
    End Sub

    ''' <summary>
    ''' Clicking the option already in effect does nothing; ChangeShared runs only when the state
    ''' would change.
    ''' </summary>
    Private Sub mnuOptionsSharingShared_Click(sender As System.Object, e As System.EventArgs) Handles mnuOptionsSharingShared.Click
        If Not gblnSharedData Then ChangeShared()
    End Sub


    Private Sub mnuOptionsSharingNotShared_Click(sender As System.Object, e As System.EventArgs) Handles mnuOptionsSharingNotShared.Click
        If gblnSharedData Then ChangeShared()
    End Sub

    ''' <summary>
    ''' Switches between shared and private data: it confirms with the user, works out the new
    ''' folder, copies the data there and saves the new setting and path to the registry.
    ''' </summary>
    Private Sub ChangeShared()
        Dim lclsRegistry As New clsRegistry
        Dim lstrNewPath As String = ""

        Try
            'toggle status and check option appropriately
            mnuOptionsSharingShared.Checked = Not mnuOptionsSharingShared.Checked
            mnuOptionsSharingNotShared.Checked = Not mnuOptionsSharingShared.Checked

            'Make the change
            If mnuOptionsSharingShared.Checked Then
                If DisplayMessage("In order to share data, the data folders will be moved from their current location to the 'Public Documents' folder. You can still modify the location afterwards in the Import or Export dialog, but the new location must be accessible to all users of this system." & gcstr2CrLf & "Do you wish to proceed?", "Attention!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, Nothing) = System.Windows.Forms.DialogResult.No Then
                    mnuOptionsSharingNotShared.Checked = True
                    mnuOptionsSharingShared.Checked = Not mnuOptionsSharingNotShared.Checked
                    Exit Sub
                Else
                    ' When the current path lies under My Documents only that prefix is swapped,
                    ' keeping subfolders; for example Documents\A\B becomes Public Documents\A\B.
                    If gstrUserDataPath.Contains(Environment.GetFolderPath(Environment.SpecialFolder.Personal)) Then
                        lstrNewPath = gstrUserDataPath.Replace(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments))
                    Else
                        ' Any other current location falls back to a fixed application folder
                        ' under Public Documents.
                        lstrNewPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\Ixdara\" & gstrApplicationName & "\"
                    End If

                    gblnSharedData = True
                End If
            Else
                If DisplayMessage("In order to not share data, the data folders will be moved from their current location to the user's 'My Documents' folder. You can still modify the location afterwards in the Import or Export dialog, but the new location should be private to the current user." & gcstr2CrLf & "Do you wish to proceed?", "Attention!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, Nothing) = System.Windows.Forms.DialogResult.No Then
                    mnuOptionsSharingShared.Checked = True
                    mnuOptionsSharingNotShared.Checked = Not mnuOptionsSharingShared.Checked
                    Exit Sub
                Else
                    If gstrUserDataPath.Contains(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments)) Then
                        lstrNewPath = gstrUserDataPath.Replace(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), Environment.GetFolderPath(Environment.SpecialFolder.Personal))
                    Else
                        lstrNewPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Ixdara\" & gstrApplicationName & "\"
                    End If

                    gblnSharedData = False
                End If
            End If

            ' CopyDirectory copies the whole tree and overwrites files of the same name; if it
            ' throws, the path and registry updates below are skipped.
            If Not String.IsNullOrEmpty(lstrNewPath) Then _
             My.Computer.FileSystem.CopyDirectory(gstrUserDataPath, lstrNewPath, True)

            gstrUserDataPath = lstrNewPath
            ' The shared flag is taken again from the menu check so both stay in step.
            gblnSharedData = mnuOptionsSharingShared.Checked

            With lclsRegistry
                .ClassKey = Microsoft.Win32.RegistryHive.CurrentUser
                .SectionKey = gstrApplicationKey
                .ValueKey = "SharedData"
                ' IIf returns Object, so Option Strict Off is needed for the implicit conversion
                ' to Integer.
                .KeyIntegerValue = IIf(gblnSharedData, 1, 0)
                ' The same registry object writes a second value, so ValueKey must be changed
                ' before the string is assigned.
                .ValueKey = "LastExportPath"
                .KeyStringValue = gstrUserDataPath
            End With

            'Tell user it's been done
            DisplayMessage("The data folders have been moved to '" & gstrUserDataPath & "'", "Operation Successful", MessageBoxButtons.OK, MessageBoxIcon.Information, Nothing)

        Catch ex As Exception
            ProcessException(ex, Me.GetType.Name, System.Reflection.MethodInfo.GetCurrentMethod().Name, True, "")
        End Try
    End Sub
End Class
