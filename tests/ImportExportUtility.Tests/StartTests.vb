Imports Microsoft.Win32
Imports ImportExportUtility
Imports SMTCommon

Public Class StartTests
    Inherits AppTest

    ''' <summary>
    ''' Reads a value from a subkey named by key under the same registry root the program uses.
    ''' </summary>
    Private Shared Function Value(key As String, name As String) As Object
        Return Registry.CurrentUser.OpenSubKey("Software\Ixdara\" & key).GetValue(name)
    End Function

    <Fact> Public Sub Start_MakesKeysAndFolders_ConvertsIniOnce_DropsOldLogs_OpensLogOn()
        Dim common = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        Dim ini = Path.Combine(common, "Ixdara", "SMT Common", "SMTCommon.ini")
        Dim logs = Path.Combine(common, "Ixdara", Product, "Error Logs")
        Directory.CreateDirectory(Path.GetDirectoryName(ini))
        Directory.CreateDirectory(logs)
        ' The ini's IP list must be copied into the registry, including an entry that carries a
        ' port.
        File.WriteAllLines(ini, {"[IPList]", "IP0=10.1.1.5", "IP1=10.1.1.6:8443"})
        File.WriteAllText(Path.Combine(logs, "old.log"), "")
        ' The old log's last access is set 40 days back, so startup should delete it while keeping
        ' the new one.
        File.SetLastAccessTime(Path.Combine(logs, "old.log"), Date.Now.AddDays(-40))
        File.WriteAllText(Path.Combine(logs, "new.log"), "")
        ' Deleting the whole tree forces Start to create every key and default value.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Ixdara")
        Try
            Assert.Equal({"Log On"}, Start(Reply(DialogResult.Cancel)))

            Assert.True(gfrmMain.Visible)
            Assert.NotNull(gfrmMain.BackgroundImage)
            Assert.False(gfrmMain.mnuExport.Enabled)
            Assert.Equal({"10.1.1.5", "10.1.1.6:8443"}, {Value("SMT Common\IPList", "IP0"), Value("SMT Common\IPList", "IP1")})
            ' The expected folder string is compared exactly against the stored LastExportPath.
            Dim dataFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Ixdara\\" & Product & "\"
            Assert.Equal(dataFolder, Value(Product, "LastExportPath"))
            Assert.True(Directory.Exists(dataFolder))
            ' Defaults on a fresh start are SharedData 0, BackgroundColor 0 and SuperSize 1.
            Assert.Equal({0, 0, 1}, {Value(Product, "SharedData"), Value(Product, "BackgroundColor"), Value(Product, "SuperSize")})
            Assert.True(Directory.Exists(gstrDebugFilesPath))
            Assert.False(File.Exists(Path.Combine(logs, "old.log")))
            Assert.True(File.Exists(Path.Combine(logs, "new.log")))

            ' The ini is changed and the program restarted, yet IP0 keeps its first value, so the
            ' conversion is expected only once.
            File.WriteAllLines(ini, {"IP0=10.9.9.9"})
            gfrmMain.Dispose()
            Start(Reply(DialogResult.Cancel))
            Assert.Equal("10.1.1.5", Value("SMT Common\IPList", "IP0"))
        Finally
            File.Delete(ini)
            File.Delete(Path.Combine(logs, "new.log"))
        End Try
    End Sub

    <Fact> Public Sub DebugArgument_StartsTheTrace_AndClosingTheWindowEndsTheProgram()
        ' The Dialogs helper answers Log On with Cancel, and the timer fires on the program's own
        ' message loop run by Main.
        Using dlg As New Dialogs(Reply(DialogResult.Cancel)), closer As New Timer With {.Interval = 100}
            ' Closes the main window once the program's own message loop runs it.
            AddHandler closer.Tick, Sub()
                                        ' The test waits until a dialog has been seen and no modal
                                        ' form is open, so the main window is closed only after
                                        ' Log On is gone.
                                        If dlg.Seen.Count = 0 OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal) Then Return
                                        closer.Stop()
                                        gfrmMain.Close()
                                    End Sub
            closer.Start()
            ' Main returns only once the main window closes, which the timer arranges.
            modStartUp.Main({"-Debug"})
        End Using
        ' Lets any messages still queued after Main returns be handled before the checks.
        Application.DoEvents()

        Assert.True(gfrmMain.IsDisposed)
        ' With "-Debug", the trace file begins with a "NEW SESSION" line naming the product.
        Assert.StartsWith("NEW SESSION: (" & Product & ") ", File.ReadAllText(gstrTraceFileName))
    End Sub

    <Fact> Public Sub Exit_ReleasesTheCredentialAndSavesThePlace_NextStartRestoresIt()
        StartLoggedOn()
        Dim cookie = gstrCookie
        ' Bounds are set to known values so the next start can be checked against them.
        gfrmMain.SetBounds(120, 90, 640, 400)

        gfrmMain.mnuFileExit.PerformClick()
        ' Processes queued messages so the close started by Exit finishes before the checks.
        Application.DoEvents()

        Assert.True(gfrmMain.IsDisposed)
        AssertReleased(cookie)
        ' The new main window must open at the bounds saved on exit.
        Start(Reply(DialogResult.Cancel))
        Assert.Equal(New Rectangle(120, 90, 640, 400), gfrmMain.Bounds)
    End Sub

    <Fact> Public Sub ExportAndImportWindows_OpenWhereTheyWereLeft()
        StartLoggedOn()
        ' A file in the data folder keeps Import from stopping at "Files Not Found".
        File.WriteAllText(Data & "registercfg.xml", "<registerConfig/>")
        gfrmMain.mnuExport.PerformClick()
        gfrmExport.Location = New Point(60, 40)
        gfrmExport.Close()
        gfrmMain.mnuImport.PerformClick()
        gfrmImport.Location = New Point(300, 200)
        gfrmImport.Close()

        ' Each window is reopened after being moved and closed, and must come back where it was
        ' left.
        gfrmMain.mnuExport.PerformClick()
        gfrmMain.mnuImport.PerformClick()

        Assert.Equal(New Point(60, 40), gfrmExport.Location)
        Assert.Equal(New Point(300, 200), gfrmImport.Location)
    End Sub

    <Fact> Public Sub HandlerError_IsShownAndWrittenToTheErrorLog()
        StartLoggedOn()
        ' With the startup path pointed at the test root, the test expects frmExport_Load to fail
        ' and the program to show "Error".
        gstrStartupPath = Root & "/"

        Assert.Equal({"Error"}, Answering(Sub() gfrmMain.mnuExport.PerformClick(), Reply(DialogResult.OK)))
        ' The failure is logged in that day's error log file, prefixed with the form and handler
        ' name.
        Assert.Contains("frmExport.frmExport_Load: ", File.ReadAllText(gstrErrorLogPath & "Error_" & Date.Now.ToString("yyyyMMdd") & ".log"))
    End Sub
End Class
