Imports System.Reflection
Imports Microsoft.Win32
Imports ImportExportUtility
Imports SMTCommon

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers, in order, the modal dialogs that the code under test opens; a dialog with no answer
''' left is cancelled. Seen holds the caption of each dialog met.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Private WithEvents mTimer As New Timer With {.Interval = 50}
    Private ReadOnly mAnswers As Queue(Of Action(Of Form))
    Private mLast As Form
    Friend ReadOnly Seen As New List(Of String)

    Friend Sub New(ParamArray answers() As Action(Of Form))
        mAnswers = New Queue(Of Action(Of Form))(answers)
        mTimer.Start()
    End Sub

    Private Sub mTimer_Tick(sender As Object, e As EventArgs) Handles mTimer.Tick
        Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If frm Is Nothing OrElse frm Is mLast Then Return
        mLast = frm
        Seen.Add(frm.Text)
        Dim answer As Action(Of Form) = If(mAnswers.Count > 0, mAnswers.Dequeue(), Reply(DialogResult.Cancel))
        frm.BeginInvoke(New MethodInvoker(Sub() answer(frm)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class

Friend Module Answers
    Friend Function Reply(result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = result
    End Function

    Friend Function Field(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    Friend Function FillAndOK(ParamArray nameAndText() As String) As Action(Of Form)
        Return Sub(f)
                   For i = 0 To nameAndText.Length - 1 Step 2
                       Field(Of Control)(f, nameAndText(i)).Text = nameAndText(i + 1)
                   Next
                   Field(Of Button)(f, "cmdOK").PerformClick()
               End Sub
    End Function

    Friend Function LogOn(user As String, password As String) As Action(Of Form)
        Return FillAndOK("cboAddress", AppTest.Address, "txtUser", user, "txtPassword", password)
    End Function

    ''' <summary>Picks a folder in the folder dialog as a user does: down the tree, then OK.</summary>
    Friend Function PickFolder(folder As String) As Action(Of Form)
        Return Sub(f)
                   Dim tree As TreeView = f.Controls.OfType(Of TreeView).Single()
                   Dim node As TreeNode = tree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "My Computer")
                   node.Expand()
                   node = node.Nodes.Cast(Of TreeNode).Single(Function(n) "/".Equals(n.Tag))
                   For Each part In folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                       node.Expand()
                       node = node.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = part)
                   Next
                   tree.SelectedNode = node
                   f.Controls.OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
               End Sub
    End Function
End Module

''' <summary>
''' Each test gets a fresh site controller stand-in (its own copy of the stand-in's files), an empty
''' data folder saved as LastExportPath, and the program's registry key made anew.
''' </summary>
Public MustInherit Class AppTest
    Implements IDisposable
    Friend Const Port As Integer = 18443
    Friend Const Address As String = "127.0.0.1:18443"
    ''' <summary>The tests' folder, where importCfg.xml and the stand-in are copied.</summary>
    Protected Shared ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c) & "/"
    Friend Shared ReadOnly Product As String = GetType(ImportExportContext).Assembly.GetCustomAttribute(Of AssemblyProductAttribute)().Product
    Protected ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "ieu-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Data As String = Path.Combine(Root, "data") & "/"
    Protected ReadOnly Site As String = Path.Combine(Root, "site")
    Protected Server As Process

    Protected Sub New()
        Directory.CreateDirectory(Data)
        Directory.CreateDirectory(Path.Combine(Site, "datasets"))
        Dim seeds As String = Bin & "data"
        For Each f In Directory.GetFiles(seeds, "*", SearchOption.AllDirectories)
            File.Copy(f, Site & f.Substring(seeds.Length))
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\Ixdara", False)
        Registry.CurrentUser.CreateSubKey("Software\Ixdara\" & Product).SetValue("LastExportPath", Data)
        gblnLoggedIn = False
        gstrUserDataPath = ""
        gblnDebugMode = False
        gstrMSPWCPath = ""
        gfrmExport = Nothing
        gfrmImport = Nothing
        gHttpConn.Cookie = ""
        StartSiteController()
    End Sub

    ''' <summary>Starts the stand-in in its own process, as the device is its own machine.</summary>
    Protected Sub StartSiteController()
        Server = Process.Start(New ProcessStartInfo("mono", $"""{Bin}SiteController.exe"" {Port} ""{Site}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.NotNull(Server.StandardOutput.ReadLine())
    End Sub

    Protected Sub StopSiteController()
        Server.Kill()
        Server.WaitForExit()
    End Sub

    ''' <summary>Starts the program as Main does; answers are for the Log On dialog and on.</summary>
    Protected Function Start(ParamArray answers() As Action(Of Form)) As List(Of String)
        Using dlg As New Dialogs(answers)
            Dim context As New ImportExportContext
            ' importCfg.xml is copied beside the tests, not beside the test host.
            gstrStartupPath = Bin
            Return dlg.Seen
        End Using
    End Function

    Protected Sub StartLoggedOn(Optional user As String = "manager")
        Assert.Equal({"Log On"}, Start(LogOn(user, user & "1")))
        Assert.True(gblnLoggedIn)
    End Sub

    ''' <summary>Runs the action, answering the dialogs it opens; returns their captions.</summary>
    Protected Function Answering(action As Action, ParamArray answers() As Action(Of Form)) As List(Of String)
        Using dlg As New Dialogs(answers)
            action()
            Application.DoEvents()
            Return dlg.Seen
        End Using
    End Function

    ''' <summary>Selects the named items of an export or import window's list.</summary>
    Private Shared Sub SelectItems(list As ListBox, items As String())
        list.ClearSelected()
        For Each item In items
            list.SetSelected(list.Items.IndexOf(item), True)
        Next
    End Sub

    ''' <summary>Exports the named items from Export Data (opened when not open yet).</summary>
    Protected Function Export(items As String(), ParamArray answers() As Action(Of Form)) As List(Of String)
        If gfrmExport Is Nothing OrElse gfrmExport.IsDisposed Then gfrmMain.mnuExport.PerformClick()
        SelectItems(gfrmExport.lstAvailCmds, items)
        Return Answering(Sub() gfrmExport.cmdExport.PerformClick(), answers)
    End Function

    ''' <summary>Imports the named items from the open Import Data window.</summary>
    Protected Function Import(items As String(), ParamArray answers() As Action(Of Form)) As List(Of String)
        SelectItems(gfrmImport.lstAvailCmds, items)
        Return Answering(Sub() gfrmImport.cmdImport.PerformClick(), answers)
    End Function

    Protected Shared Function Xml(text As String) As String
        Dim doc As New XmlDocument
        doc.LoadXml(text)
        Return doc.OuterXml
    End Function

    ''' <summary>The stand-in refuses the cookie: its session has ended there.</summary>
    Protected Sub AssertReleased(cookie As String)
        gHttpConn.Cookie = cookie
        Assert.Contains("no credential", Assert.Throws(Of ServiceModel.FaultException)(Function() gHttpConn.ExportGetData(Data, "vPLUs")).Message)
    End Sub

    ''' <summary>The stand-in's copy of a data set.</summary>
    Protected Function SiteData(name As String) As String
        Return File.ReadAllText(Path.Combine(Site, "datasets", name))
    End Function

    ''' <summary>Drops a function from a user on the stand-in (its credential still lists it).</summary>
    Protected Sub Revoke(user As String, cmd As String)
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(Site, "siteController.xml"))
        Dim fn = doc.SelectSingleNode("//user[@name='" & user & "']/function[@cmd='" & cmd & "']")
        fn.ParentNode.RemoveChild(fn)
        doc.Save(Path.Combine(Site, "siteController.xml"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
            f.Dispose()
        Next
        ' Clears the quit that closing the main window (EndApp) leaves for the next message loop.
        Application.DoEvents()
        StopSiteController()
        Directory.Delete(Root, True)
    End Sub
End Class
