Imports ImportExportUtility
Imports SMTCommon

''' <summary>The item list that clsImportExport builds from importCfg.xml and the credential.</summary>
Public Class ListTests
    ''' <summary>
    ''' Parses inline XML text, so each test can state its configuration and credential inline.
    ''' </summary>
    Private Shared Function Doc(text As String) As XmlDocument
        Dim d As New XmlDocument
        d.LoadXml(text)
        Return d
    End Function

    ''' <summary>
    ''' There are five entries: A's command carries type NAXML, D has a dataset parameter X, and R
    ''' has a regNum parameter, which expands into one entry per register.
    ''' </summary>
    Private Shared ReadOnly Config As XmlDocument = Doc(
        "<c><icfg><name>A</name><cmd type='NAXML'>a</cmd></icfg><icfg><name>B</name><cmd>b</cmd></icfg>" &
        "<icfg><name>C</name><cmd>c</cmd></icfg><icfg><name>D</name><cmd>d</cmd><param type='dataset'>X</param></icfg>" &
        "<icfg><name>R</name><cmd>r</cmd><param type='regNum'>0</param></icfg></c>")

    ''' <summary>
    ''' The three registers have sysids 1 to 3 with types topaz, C15 and sapphire; GenerateEntries
    ''' runs only after the method, config and credential are all set.
    ''' </summary>
    Private Shared Function Build(method As String, ParamArray functions() As String) As clsImportExport
        Dim list As New clsImportExport
        ' gColRegisters is shared global state, so it is cleared before each build to keep out
        ' registers left by another test.
        gColRegisters.Clear()
        For Each r In {New clsRegisterType With {.sysid = 1, .registerType = "topaz"}, New clsRegisterType With {.sysid = 2, .registerType = "C15"}, New clsRegisterType With {.sysid = 3, .registerType = "sapphire"}}
            gColRegisters(r.sysid) = r
        Next
        list.SetMethod(method)
        list.SetConfigDoc(Config)
        ' A trailing "*" marks a function that needs a one-time password: "vb*" becomes
        ' FunctionCmd "vb" with OTPRequired "True", and "va" gets "False".
        list.SetCredential(Doc("<credential>" & String.Concat(functions.Select(Function(f) $"<function><FunctionCmd>{f.TrimEnd("*"c)}</FunctionCmd><OTPRequired>{f.EndsWith("*")}</OTPRequired></function>")) & "</credential>"))
        list.GenerateEntries()
        Return list
    End Function

    Private Shared Function Items(list As clsImportExport, part As Func(Of Integer, String)) As String()
        ' Reads one property for every index from 0 to Count - 1, in list order.
        Return Enumerable.Range(0, list.Count).Select(part).ToArray()
    End Function

    <Fact> Public Sub Export_KeepsAllowedCommandsWithoutOTP_OnePerRegisterOfAListedType_WithTheirCGI()
        ' b needs a one-time password, c is not in the credential, ua is an import function.
        Dim list = Build("Export", "va", "vb*", "vd", "vr", "ua")

        ' R expands only for registers 1 and 2 (topaz and C15); the sapphire register 3 gets no
        ' entry.
        Assert.Equal({"A", "D", "R Register 1", "R Register 2"}, Items(list, Function(i) list(i)))
        ' A parameter is attached to the command: D's dataset X gives "d&dataset=X", and R's
        ' regNum takes each register's sysid, giving "r&regNum=1".
        Assert.Equal({"a", "d&dataset=X", "r&regNum=1", "r&regNum=2"}, Items(list, Function(i) list.Command(i)))
        Assert.Equal({"a.xml", "d&dataset=X.xml", "r&regNum=1.xml", "r&regNum=2.xml"}, Items(list, Function(i) list.FileName(i)))
        ' A command's type attribute becomes the item's CGI application; commands without one get
        ' "CGI".
        Assert.Equal({"NAXML", "CGI", "CGI", "CGI"}, Items(list, Function(i) list.CGIApplication(i)))
    End Sub

    <Fact> Public Sub Import_KeepsOnlyAllowedItemsWhoseFileIsInTheDataFolder()
        ' The folder ends in "/" because file paths are built below by plain concatenation.
        gstrUserDataPath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(gstrUserDataPath)
        For Each f In {"a.xml", "b.xml", "d&dataset=X.xml", "r&regNum=2.xml"}
            File.WriteAllText(gstrUserDataPath & f, "<x/>")
        Next
        Try
            ' b is not in the credential and d only for export; register 1 has no file.
            Dim list = Build("Import", "ua", "va", "vd", "ur")

            ' Only A (file present, "ua" held) and R Register 2 (file present, "ur" held) remain.
            Assert.Equal({"A", "R Register 2"}, Items(list, Function(i) list(i)))
        Finally
            ' The temporary folder is removed even when the assertion fails.
            Directory.Delete(gstrUserDataPath, True)
        End Try
    End Sub
End Class
