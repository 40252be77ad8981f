Imports Microsoft.Win32
Imports ImportExportUtility
Imports SMTCommon

Public Class OptionsTests
    Inherits AppTest

    Private Shared Function Setting(name As String) As Object
        ' Reads a value from the product's key under the current user's registry hive.
        Return Registry.CurrentUser.OpenSubKey("Software\Ixdara\" & Product).GetValue(name)
    End Function

    <Fact> Public Sub LargeFiles_Toggles_IsSaved_AndIsReadBackAtTheNextStart()
        Start()
        ' Large files are on by default after a fresh start.
        Assert.True(gfrmMain.mnuOptionsSuperSizePLU.Checked)

        gfrmMain.mnuOptionsSuperSizePLU.PerformClick()

        ' One click turns off both the menu check and gblnSuperSize, and stores 0 in SuperSize.
        Assert.False(gfrmMain.mnuOptionsSuperSizePLU.Checked OrElse gblnSuperSize)
        Assert.Equal(0, Setting("SuperSize"))
        ' Starting a new main window proves the off state is read back from the registry, not kept
        ' in memory.
        gfrmMain.Dispose()
        Start()
        Assert.False(gfrmMain.mnuOptionsSuperSizePLU.Checked OrElse gblnSuperSize)
    End Sub

    <Fact> Public Sub BackgroundColor_ShowsItsImage_MovesTheCheck_AndIsSaved()
        Start()
        ' The first drop-down item is the setting with index 0 and is clicked last; every other
        ' item is clicked in turn.
        Dim items = gfrmMain.mnuOptionsBGColor.DropDownItems.Cast(Of ToolStripMenuItem).ToArray()
        Dim colours As New List(Of Color)

        For Each item In items.Skip(1)
            item.PerformClick()
            ' Exactly one item is checked after each click, and the stored enuColorIndex value
            ' names the clicked item.
            Assert.Equal({item}, items.Where(Function(i) i.Checked))
            Assert.Equal(item.Text, CType(Setting("BackgroundColor"), enuColorIndex).ToString())
            ' The top-left pixel of the background image tells the images apart.
            colours.Add(CType(gfrmMain.BackgroundImage, Bitmap).GetPixel(0, 0))
        Next
        items(0).PerformClick()

        ' Eight distinct pixels mean each of the eight non-default items shows its own image.
        Assert.Equal(8, colours.Distinct().Count())
        Assert.Equal(0, Setting("BackgroundColor"))
        Assert.True(items(0).Checked)
        Assert.Equal(1, items.Skip(1).Count(Function(i) i.Checked))
    End Sub

    <Fact> Public Sub ShowAppFiles_OpensTheAppDataFolderAfterOK_CancelDoesNothing()
        Start()
        Dim bin = Path.Combine(Root, "bin"), opened = Path.Combine(Root, "opened")
        Directory.CreateDirectory(bin)
        ' The fake explorer.exe is a shell script that writes its first argument to the opened
        ' file; putting bin first on PATH makes a launch of explorer.exe by name run it.
        File.WriteAllText(Path.Combine(bin, "explorer.exe"), $"#!/bin/sh{vbLf}printf '%s' ""$1"" > '{opened}'{vbLf}")
        ' chmod marks the script executable, which it must be before it can be launched.
        Process.Start("chmod", $"+x ""{bin}/explorer.exe""").WaitForExit()
        Dim searchPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & searchPath)
        Try
            Assert.Equal({"Notice"}, Answering(Sub() gfrmMain.mnuOptionsAppFiles.PerformClick(), Reply(DialogResult.Cancel)))
            ' Gives any wrongly started process time to write the file before the test checks that
            ' Cancel launched nothing.
            Threading.Thread.Sleep(300)
            Assert.False(File.Exists(opened))

            Assert.Equal({"Notice"}, Answering(Sub() gfrmMain.mnuOptionsAppFiles.PerformClick(), Reply(DialogResult.OK)))
            ' Waits up to about five seconds for the script to write a non-empty argument.
            For i = 1 To 50
                If File.Exists(opened) AndAlso File.ReadAllText(opened) <> "" Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' The folder is passed without its trailing backslash.
            Assert.Equal(gstrAppDataPath.TrimEnd("\"c), File.ReadAllText(opened))
        Finally
            ' PATH is restored whatever the outcome, so later tests launch the real programs.
            Environment.SetEnvironmentVariable("PATH", searchPath)
        End Try
    End Sub

    <Fact> Public Sub Sharing_NoLeavesAllAsItWas_FilesSharedCopiesTheDataToPublicDocuments()
        Start()
        ' A data file lets the test check that turning sharing on copies existing data.
        File.WriteAllText(Data & "PLUs.xml", "<PLUs/>")

        ' Answering No to "Attention!" leaves sharing off and the data path unchanged.
        Assert.Equal({"Attention!"}, Answering(Sub() gfrmMain.mnuOptionsSharingShared.PerformClick(), Reply(DialogResult.No)))
        Assert.False(gblnSharedData OrElse gfrmMain.mnuOptionsSharingShared.Checked)
        Assert.Equal(Data, gstrUserDataPath)

        ' The shared folder sits under the public documents folder, in the same subpath as the
        ' product's registry key.
        Dim sharedFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\Ixdara\" & Product & "\"
        Try
            Assert.Equal({"Attention!", "Operation Successful"}, Answering(Sub() gfrmMain.mnuOptionsSharingShared.PerformClick(), Reply(DialogResult.Yes), Reply(DialogResult.OK)))
            Assert.True(gblnSharedData AndAlso gfrmMain.mnuOptionsSharingShared.Checked)
            ' Turning sharing on stores 1 in SharedData and makes the shared folder the
            ' LastExportPath.
            Assert.Equal({1, sharedFolder}, {Setting("SharedData"), Setting("LastExportPath")})
            Assert.Equal(sharedFolder, gstrUserDataPath)
            Assert.True(File.Exists(sharedFolder & "PLUs.xml"))
        Finally
            ' The shared folder is removed afterwards because it lies outside the test's own
            ' folders.
            If Directory.Exists(sharedFolder) Then Directory.Delete(sharedFolder, True)
        End Try
    End Sub

    <Fact> Public Sub About_ShowsTheProgramsNameVersionAndCopyright()
        Start()
        Dim texts As String() = Nothing

        ' The callback reads the three labels while the About box is open, then sets DialogResult
        ' to close it.
        Dim seen = Answering(Sub() gfrmMain.mnuOptionsAbout.PerformClick(),
                             Sub(f)
                                 texts = {"lblProduct", "lblVersion", "lblCopyright"}.Select(Function(n) Field(Of Label)(f, n).Text).ToArray()
                                 f.DialogResult = DialogResult.OK
                             End Sub)

        Assert.Equal({"About Import Export Utility"}, seen)
        Assert.Equal({"Import Export Utility", "1.0.0", "Copyright © 2022 IxdaRa Inc."}, texts)
    End Sub
End Class
