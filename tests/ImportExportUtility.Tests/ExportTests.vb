Imports Microsoft.Win32
Imports ImportExportUtility
Imports SMTCommon

Public Class ExportTests
    Inherits AppTest

    Private Shared ReadOnly AllItems As String() = {"PLUs", "Departments", "Soft Keys Register 1", "Soft Keys Register 2", "NAXML Fuel Prices", "Register Configuration", "Items"}

    <Theory, InlineData(True), InlineData(False)>
    Public Sub Export_WritesOneFilePerSelectedItem_WithTheSiteControllersData(largeFiles As Boolean)
        StartLoggedOn()
        ' PerformClick toggles the option, so clicking only when the menu's state differs from the
        ' wanted value sets it, whatever the previous test left behind.
        If gfrmMain.mnuOptionsSuperSizePLU.Checked <> largeFiles Then gfrmMain.mnuOptionsSuperSizePLU.PerformClick()
        gfrmMain.mnuExport.PerformClick()
        ' The export list must show every function the logged-on user holds, in this order, before
        ' anything is selected.
        Assert.Equal(AllItems, gfrmExport.lstAvailCmds.Items.Cast(Of String))

        ' The selection order here differs from the list order, and the test expects a single
        ' "Operation Complete" message, answered with OK.
        Assert.Equal({"Operation Complete"}, Export({"PLUs", "Soft Keys Register 2", "NAXML Fuel Prices", "Departments", "Items"}, Reply(DialogResult.OK)))

        Assert.Equal("5 of 5 items completed successfully", gfrmExport.lblStatus.Text)
        ' Each name is the item's command with any parameter attached, as in
        ' "softkeycfg&regNum=2", plus ".xml".
        Dim names = {"PLUs.xml", "softkeycfg&regNum=2.xml", "fuelPrices.xml", "departmentcfg.xml", "Maintenance&dataset=Item.xml"}
        ' Both sides are sorted, so write order does not matter, while any extra or missing file
        ' still fails the comparison.
        Assert.Equal(names.OrderBy(Function(n) n), Directory.GetFiles(Data).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n))
        For Each name In names
            ' Both texts go through Xml before comparing, so only the content has to match, not
            ' the formatting.
            Assert.Equal(Xml(SiteData(name)), Xml(File.ReadAllText(Data & name)))
        Next
    End Sub

    <Fact> Public Sub Export_NoSelection_GivesItsMessage()
        StartLoggedOn()

        ' An empty selection gives only the "No Selection" message and must leave the data folder
        ' untouched.
        Assert.Equal({"No Selection"}, Export({}, Reply(DialogResult.OK)))
        Assert.Empty(Directory.GetFiles(Data))
    End Sub

    <Fact> Public Sub Export_PermissionFault_AsksWhetherToGoOn()
        StartLoggedOn()
        ' Taking "vdepartmentcfg" away from the manager makes the Departments item fail while PLUs
        ' and Register Configuration still succeed.
        Revoke("manager", "vdepartmentcfg")

        ' OK on "Permissions Problem" carries on past the failed item, so the status counts two
        ' successes and one failure.
        Assert.Equal({"Permissions Problem", "Operation Complete"}, Export({"PLUs", "Departments", "Register Configuration"}, Reply(DialogResult.OK), Reply(DialogResult.OK)))
        Assert.Equal("2 of 3 items completed successfully, 1 failed", gfrmExport.lblStatus.Text)
        ' Deleting registercfg.xml lets the next run show whether the export got past Departments,
        ' which is selected before it.
        File.Delete(Data & "registercfg.xml")

        ' Cancel on "Permissions Problem" stops the run at Departments, so no "Operation Complete"
        ' appears and the later Register Configuration file is not written.
        Assert.Equal({"Permissions Problem"}, Export({"PLUs", "Departments", "Register Configuration"}, Reply(DialogResult.Cancel)))
        Assert.False(File.Exists(Data & "registercfg.xml"))
    End Sub

    <Fact> Public Sub Export_NoCredential_ClosesTheFormAndLogsOff()
        StartLoggedOn()
        ' The form is opened while the session is still good; the site controller is then
        ' restarted, and the test expects the next export to report "Credentials Expired".
        gfrmMain.mnuExport.PerformClick()
        StopSiteController()
        StartSiteController()

        ' After OK on the expiry message a Log On prompt follows, and Cancel there must leave the
        ' program logged off with the export form gone.
        Assert.Equal({"Credentials Expired", "Log On"}, Export({"PLUs"}, Reply(DialogResult.OK), Reply(DialogResult.Cancel)))

        Assert.True(gfrmExport.IsDisposed)
        Assert.False(gblnLoggedIn OrElse gfrmMain.mnuExport.Enabled)
    End Sub

    <Fact> Public Sub Export_PendingData_YesSendsItFirst_NoDiscardsIt()
        StartLoggedOn()
        ' This file holds pending PLU data, named with a leading "u", the item, and this site
        ' controller's address and port.
        Dim pending = Data & "uPLUs127.0.0.1_" & Port & ".xml"
        File.WriteAllText(pending, "<PLUs><PLU><upc>9</upc><description>Pending</description></PLU></PLUs>")

        ' Yes sends the pending PLUs to the site controller before exporting, so the site and the
        ' exported file both contain the pending record.
        Assert.Equal({"Existing Data", "Operation Complete"}, Export({"PLUs"}, Reply(DialogResult.Yes), Reply(DialogResult.OK)))
        Assert.Contains("Pending", SiteData("PLUs.xml"))
        Assert.Contains("Pending", File.ReadAllText(Data & "PLUs.xml"))

        File.WriteAllText(pending, "<PLUs><PLU><upc>8</upc><description>Discarded</description></PLU></PLUs>")
        ' No discards the pending file without sending it, so the site never receives the
        ' "Discarded" record.
        Assert.Equal({"Existing Data", "Operation Complete"}, Export({"PLUs"}, Reply(DialogResult.No), Reply(DialogResult.OK)))
        Assert.False(File.Exists(pending))
        Assert.DoesNotContain("Discarded", SiteData("PLUs.xml"))
    End Sub

    <Fact> Public Sub Browse_CopiesAndDeletesTheOldFilesOnRequest_SavesTheFolder_RebuildsTheList()
        StartLoggedOn()
        ' One exported file gives Browse an old file to offer for copying.
        Export({"Departments"}, Reply(DialogResult.OK))
        Dim inner = Path.Combine(Data, "inner")
        Directory.CreateDirectory(inner)

        ' After the folder is picked, two "Please Confirm" questions follow, and the test answers
        ' Yes to both: copy the old files, then delete them.
        Dim seen = Answering(Sub() gfrmExport.cmdBrowse.PerformClick(), PickFolder(inner), Reply(DialogResult.Yes), Reply(DialogResult.Yes))

        Assert.Equal({"Browse For Folder", "Please Confirm", "Please Confirm"}, seen)
        ' Searching all subfolders of Data finds only the copy in inner, which shows the original
        ' was deleted after copying.
        Assert.Equal({Path.Combine(inner, "departmentcfg.xml")}, Directory.GetFiles(Data, "*", SearchOption.AllDirectories))
        Dim other = Path.Combine(Root, "other")
        Directory.CreateDirectory(other)
        ' Emptying the list lets the final assertion show that Browse rebuilds it.
        gfrmExport.lstAvailCmds.Items.Clear()

        seen = Answering(Sub() gfrmExport.cmdBrowse.PerformClick(), PickFolder(other), Reply(DialogResult.Yes), Reply(DialogResult.Yes))

        Assert.Equal({"Browse For Folder", "Please Confirm", "Please Confirm"}, seen)
        Assert.True(File.Exists(Path.Combine(other, "departmentcfg.xml")))
        ' Moving away from inner removes the old folder itself, not just the files in it.
        Assert.False(Directory.Exists(inner))
        Assert.Equal(other & "\", gstrUserDataPath)
        ' The new folder is kept with a trailing backslash, both in gstrUserDataPath and in the
        ' product's LastExportPath registry value.
        Assert.Equal(other & "\", Registry.CurrentUser.OpenSubKey("Software\Ixdara\" & Product).GetValue("LastExportPath"))
        Assert.Equal(AllItems, gfrmExport.lstAvailCmds.Items.Cast(Of String))
    End Sub
End Class
