Imports Microsoft.Win32
Imports ImportExportUtility
Imports SMTCommon

Public Class SessionTests
    Inherits AppTest

    Private Shared Function Bar() As String()
        ' Reads the Status, SSite and IP panels of the status bar by name.
        Return {"Status", "SSite", "IP"}.Select(Function(n) gfrmMain.sbStatusBar.Items(n).Text).ToArray()
    End Function

    <Fact> Public Sub LogOn_Connects_LoadsTheRegisters_AndKeepsTheAddress()
        StartLoggedOn()

        Assert.Equal({"Connected", "Main Street Store", Address}, Bar())
        Assert.True(gfrmMain.mnuExport.Enabled AndAlso gfrmMain.mnuImport.Enabled AndAlso gfrmMain.mnuLogOut.Enabled)
        Assert.False(gfrmMain.mnuLogin.Enabled)
        ' The registers loaded from the site controller are sorted by sysid, so the order of their
        ' types is fixed.
        Assert.Equal({"topaz", "ruby2", "sapphire"}, gColRegisters.Values.OrderBy(Function(r) r.sysid).Select(Function(r) r.registerType))
        ' The credential is XML: each FunctionCmd shares its function element with an OTPRequired
        ' flag, and vPLUs has "false".
        Assert.Equal("false", gCredential.SelectSingleNode("//FunctionCmd[.='vPLUs']/../OTPRequired").InnerText)
        ' A successful log-on stores the address as the first entry, IP0, in the shared IP list
        ' key.
        Assert.Equal(Address, Registry.CurrentUser.OpenSubKey("Software\Ixdara\SMT Common\IPList").GetValue("IP0"))
    End Sub

    <Fact> Public Sub LogOn_WrongPasswordOrEmptyField_GivesAMessage_AndStaysLoggedOff()
        ' The script answers a wrong password, then an empty user name, each followed by OK; the
        ' seen titles are checked as a whole.
        Dim seen = Start(LogOn("manager", "wrong"), Reply(DialogResult.OK), LogOn("", "manager1"), Reply(DialogResult.OK))

        Assert.Equal({"Log On", "Log On Failed", "Log On", "Log On", "Log On"}, seen)
        Assert.False(gblnLoggedIn)
        Assert.False(gfrmMain.mnuExport.Enabled)
        ' A session that never connected shows "<N/A>" in all three panels.
        Assert.Equal({"<N/A>", "<N/A>", "<N/A>"}, Bar())
    End Sub

    <Fact> Public Sub LogOff_ReleasesTheCredential_AndOpensLogOnAgain()
        StartLoggedOn()
        ' The cookie is kept so the test can check that the site controller released it after
        ' log-off.
        Dim cookie = gstrCookie

        ' Log-off reopens Log On at once, and Cancel there leaves the program logged off.
        Assert.Equal({"Log On"}, Answering(Sub() gfrmMain.mnuLogOut.PerformClick(), Reply(DialogResult.Cancel)))

        Assert.Equal({"Not Connected", "<N/A>", "<N/A>"}, Bar())
        Assert.False(gfrmMain.mnuExport.Enabled OrElse gfrmMain.mnuLogOut.Enabled)
        Assert.True(gfrmMain.mnuLogin.Enabled)
        AssertReleased(cookie)
    End Sub

    <Fact> Public Sub ChangePassword_ChangesItOnTheSiteController()
        StartLoggedOn()
        ' The test expects "Program Not Found" first, and Yes leads on to the change-password form
        ' used below.
        Assert.Equal({"Program Not Found"}, Answering(Sub() gfrmMain.mnuChgPasswd_Click(Nothing, EventArgs.Empty), Reply(DialogResult.Yes)))

        ' Old, new and confirmation fields are filled and OK is pressed; the "Change Password"
        ' message that follows is answered with OK.
        Assert.Equal({"Change Password"}, Answering(Sub() FillAndOK("txtOldPassword", "manager1", "txtNewPassword", "s3cret", "txtConfirm", "s3cret")(gfrmChgPW), Reply(DialogResult.OK)))

        Assert.True(gfrmChgPW.IsDisposed)
        ' After logging off, the old password fails and the new one logs on.
        Dim seen = Answering(Sub() gfrmMain.mnuLogOut.PerformClick(), LogOn("manager", "manager1"), Reply(DialogResult.OK), LogOn("manager", "s3cret"))
        Assert.Equal({"Log On", "Log On Failed", "Log On"}, seen)
        Assert.True(gblnLoggedIn)
    End Sub

    <Fact> Public Sub ChangePassword_MismatchOrWrongCurrentPassword_IsRefused()
        StartLoggedOn()
        Answering(Sub() gfrmMain.mnuChgPasswd_Click(Nothing, EventArgs.Empty), Reply(DialogResult.Yes))

        ' A new password that differs from its confirmation is refused with a "Change Password"
        ' message.
        Assert.Equal({"Change Password"}, Answering(Sub() FillAndOK("txtOldPassword", "manager1", "txtNewPassword", "a1", "txtConfirm", "b1")(gfrmChgPW), Reply(DialogResult.OK)))
        ' A wrong current password is refused by the site controller with "Password Not Changed".
        Assert.Equal({"Password Not Changed"}, Answering(Sub() FillAndOK("txtOldPassword", "nope", "txtNewPassword", "a1", "txtConfirm", "a1")(gfrmChgPW), Reply(DialogResult.OK)))

        Assert.False(gfrmChgPW.IsDisposed)
        ' Neither refusal reaches the site controller's stored password, which remains "manager1".
        Assert.Contains("password=""manager1""", File.ReadAllText(Path.Combine(Site, "siteController.xml")))
    End Sub
End Class
