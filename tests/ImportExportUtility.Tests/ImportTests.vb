Imports ImportExportUtility
Imports SMTCommon

Public Class ImportTests
    Inherits AppTest

    <Fact> Public Sub Import_SendsTheSelectedFiles_RegistercfgLast_AndAnExportGetsThemBack()
        StartLoggedOn()
        Dim items = {"Departments", "Register Configuration", "Items"}
        ' The export produces the three files this test then imports.
        Export(items, Reply(DialogResult.OK))
        ' Renaming "Snacks" to "Candy" in the local file lets the later re-export show that the
        ' import reached the site controller.
        File.WriteAllText(Data & "departmentcfg.xml", File.ReadAllText(Data & "departmentcfg.xml").Replace("Snacks", "Candy"))
        gfrmMain.mnuImport.PerformClick()
        ' The import list holds only items whose files exist in the data folder, here exactly the
        ' three just exported.
        Assert.Equal(items, gfrmImport.lstAvailCmds.Items.Cast(Of String))

        Assert.Equal({"Operation Complete"}, Import(items, Reply(DialogResult.OK)))

        Assert.Equal("3 of 3 items completed successfully", gfrmImport.lblStatus.Text)
        Dim stored = {"departmentcfg.xml", "Maintenance&dataset=Item.xml", "registercfg.xml"}
        ' The stored datasets are sorted by write time, and registercfg.xml must come last even
        ' though Register Configuration is selected between the other two.
        Assert.Equal("registercfg.xml", stored.OrderBy(Function(n) File.GetLastWriteTimeUtc(Path.Combine(Site, "datasets", n))).Last())
        ' The local copy is removed so the next export writes a fresh file taken from the site
        ' controller.
        File.Delete(Data & "departmentcfg.xml")
        Export({"Departments"}, Reply(DialogResult.OK))
        Assert.Contains("Candy", File.ReadAllText(Data & "departmentcfg.xml"))
    End Sub

    <Fact> Public Sub Import_AFileThatIsNotWellFormed_IsReportedAndCountedAsFailed()
        StartLoggedOn()
        ' This departments file is cut off and so not well formed; the fuel-price file below is
        ' minimal but well formed.
        File.WriteAllText(Data & "departmentcfg.xml", "<departments><department>")
        File.WriteAllText(Data & "fuelPrices.xml", "<NAXML-FuelPrice/>")
        gfrmMain.mnuImport.PerformClick()

        ' The parse error does not stop the run: OK on it continues to the fuel prices, and a
        ' second OK closes "Operation Complete".
        Dim seen = Import({"Departments", "NAXML Fuel Prices"}, Reply(DialogResult.OK), Reply(DialogResult.OK))

        Assert.Equal({"XML Parse Error Reading File 'departmentcfg.xml'", "Operation Complete"}, seen)
        Assert.Equal("1 of 2 items completed successfully, 1 failed", gfrmImport.lblStatus.Text)
        ' The failed file must not reach the site controller, so its departments still contain
        ' "Snacks".
        Assert.Contains("Snacks", SiteData("departmentcfg.xml"))
        Assert.Equal("<NAXML-FuelPrice />", Xml(SiteData("fuelPrices.xml")))
    End Sub

    <Fact> Public Sub Import_NoFilesSaysSo_BrowseRebuildsTheListFromAnotherFolder()
        StartLoggedOn()
        ' With an empty data folder, opening Import shows "Files Not Found" straight away.
        Assert.Equal({"Files Not Found"}, Answering(Sub() gfrmMain.mnuImport.PerformClick(), Reply(DialogResult.OK)))
        Dim other = Path.Combine(Root, "other")
        Directory.CreateDirectory(other)
        File.WriteAllText(Path.Combine(other, "registercfg.xml"), "<registerConfig/>")

        ' Picking a folder that holds only registercfg.xml rebuilds the list to that one item and
        ' switches gstrUserDataPath to the folder.
        Assert.Equal({"Browse For Folder"}, Answering(Sub() gfrmImport.cmdBrowse.PerformClick(), PickFolder(other)))
        Assert.Equal({"Register Configuration"}, gfrmImport.lstAvailCmds.Items.Cast(Of String))
        Assert.Equal(other & "\", gstrUserDataPath)

        ' The test expects that picking the folder already in use is answered with "Operation
        ' Canceled".
        Assert.Equal({"Browse For Folder", "Operation Canceled"}, Answering(Sub() gfrmImport.cmdBrowse.PerformClick(), PickFolder(other), Reply(DialogResult.OK)))
    End Sub
End Class
