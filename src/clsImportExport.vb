' Builds the list of import or export entries a user may run by matching the config document's
' icfg items against function commands in the credential document. The caller first sets the
' config document, the credential document and the method ("Import" or "Export", as returned by
' ImportMethod and ExportMethod), then calls GenerateEntries. GenerateEntries clears the shared
' entry list and refills it through CreateEntries. For imports, an entry is kept only when a file
' with its name exists in the user data folder. The results are read back by index through
' Description, Command, CGIApplication and FileName, bounded by Count.
Imports System.Xml
Imports SMTCommon
Imports SMTCommon.modCommonGlobal
Imports SMTCommon.modCommonCGI
Imports System.IO

Class clsImportExport
#Region "Member Variables"
    ''' <summary>
    ''' Filled only by GenerateEntries, in the order of the icfg items in the config document;
    ''' per-register entries follow the order in which gColRegisters.Values yields them.
    ''' </summary>
    Dim mEntries As New List(Of clsImportExportEntry)
    ''' <summary>
    ''' Holds Credential - Config Values Dom
    ''' </summary>
    ''' <remarks></remarks>
    Dim mCred As XmlDocument = Nothing

    ''' <summary>
    ''' Config document whose "icfg" elements each carry a "cmd" (optionally with a "type"
    ''' attribute), a "name" and an optional "param" with a "type" attribute; it is read by
    ''' CreateEntries.
    ''' </summary>
    Dim mConfig As XmlDocument = Nothing
    ''' <summary>
    ''' Holds Method for Entries, Currently only 2 values Import or Export
    ''' </summary>
    ''' <remarks></remarks>
    Dim mMethod As String = ""
#End Region

#Region "Constants"
    Const mcstrImport As String = "Import"
    Const mcstrExport As String = "Export"
#End Region

#Region "Functions & Procedures"

    ''' <summary>
    ''' Set Config Dom to be Passed 
    ''' </summary>
    ''' <param name="dom"></param>
    ''' <remarks></remarks>
    Public Sub SetConfigDoc(ByVal dom As XmlDocument)
        mConfig = dom
    End Sub

    ''' <summary>
    ''' Set Credential Dom to be Passed 
    ''' </summary>
    ''' <param name="dom"></param>
    ''' <remarks></remarks>
    Public Sub SetCredential(ByVal dom As XmlDocument)
        mCred = dom
    End Sub

    ''' <summary>
    ''' Fill List with Entry Objects
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub GenerateEntries()
        Try

            ' Both documents must be set before generating, and these checks run before the list
            ' is cleared, so a failed call leaves any earlier entries in place.
            If (mConfig Is Nothing) Then
                Throw New InvalidOperationException("call setConfigDoc() first")
            End If
            If (mCred Is Nothing) Then
                Throw New InvalidOperationException("call setCredential() first")
            End If
            ' Each call rebuilds from scratch, so calling GenerateEntries twice does not duplicate
            ' entries.
            mEntries.Clear()
            ' The method chooses the prefix that CreateEntries joins to each command when looking
            ' it up in the credential document. Any other value, including the empty default,
            ' throws and is handed to ProcessException.
            Select Case mMethod
                Case mcstrExport
                    CreateEntries("v")
                Case mcstrImport
                    CreateEntries("u")
                Case Else
                    Throw New InvalidOperationException("Invalid Method, allowed methods are " & _
                        "Export or Import")
            End Select
        Catch ex As Exception
            ProcessException(ex, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, True, "")
        End Try
    End Sub

    ''' <summary>
    ''' For each icfg item, looks for a credential FunctionCmd equal to prefix plus cmd; for
    ''' example, prefix "v" and cmd "abc" give "vabc". Items with no match, or whose FunctionCmd's
    ''' sibling OTPRequired converts to True, are skipped. Each remaining item becomes one entry, or
    ''' one entry per qualifying register when its param type is "regNum".
    ''' </summary>
    Private Sub CreateEntries(ByVal prefix As String)
        Dim xn As XmlNode = Nothing
        Dim xnlConfigItems As XmlNodeList = Nothing
        Dim strCmd As String = ""
        Dim ent As clsImportExportEntry = Nothing

        Dim blnHasParamValue As Boolean = False
        Dim strParamType As String = ""
        Dim strParamVal As String = ""
        Dim fileList() As FileInfo = Nothing

        Dim reg As clsRegisterType = Nothing

        Dim xnPrefix As XmlNode = Nothing

        xnlConfigItems = mConfig.SelectNodes("//icfg")
        If (prefix = "u") Then
            ' For imports, the user data folder is listed once up front, so every entry's file is
            ' checked against this one snapshot.
            Dim di As New IO.DirectoryInfo(gstrUserDataPath)
            fileList = di.GetFiles("*.*")
            ' Prompts only when the folder holds more than ten files beyond the icfg count; for
            ' example, 40 items give a warning above 50 files. Answering No returns with the list
            ' empty, because GenerateEntries has already cleared it.
            If (fileList.Length > (xnlConfigItems.Count + 10)) Then
                If (DisplayMessage("There are " & fileList.Length.ToString & " files in: " & gcstrCrLf & gstrUserDataPath & gcstrCrLf & "it may take several minutes to build the import list." & gcstrCrLf & gcstrCrLf & "Do you want to continue?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, Nothing) = Windows.Forms.DialogResult.No) Then
                    Return
                End If
            End If
        End If
        ' This check runs after the folder prompt, so an empty config can still show the warning
        ' when the folder holds more than ten files.
        If xnlConfigItems.Count = 0 Then Exit Sub

        For Each xn In xnlConfigItems

            strCmd = xn.SelectSingleNode("cmd").InnerText

            ' Whether a "param" element exists decides between a single parameterless entry and
            ' the parameterised branch below.
            If (xn.SelectSingleNode("param") Is Nothing) Then
                blnHasParamValue = False
            Else
                blnHasParamValue = True
            End If

            xnPrefix = mCred.SelectSingleNode("//FunctionCmd[.='" & prefix & strCmd & "']")
            If xnPrefix Is Nothing Then Continue For
            ' Entries are built only when OTPRequired, read from the same credential parent as the
            ' matched FunctionCmd, converts to False.
            If Not CType(xnPrefix.ParentNode.SelectSingleNode("OTPRequired").InnerText, Boolean) Then
                If blnHasParamValue = False Then
                    ent = New clsImportExportEntry
                    ent.EntryCommand = strCmd
                    ' The file name is the bare command plus ".xml", such as "abc.xml", and
                    ' CheckFile compares against exactly this name.
                    ent.FileName = strCmd & ".xml"
                    ent.Description = xn.SelectSingleNode("name").InnerText
                    ent.ParamType = "none"
                    ent.ParamValue = "none"

                    ' When cmd has no "type" attribute, the application defaults to "CGI"; the
                    ' same rule is repeated in both branches below.
                    If (Not (xn.SelectSingleNode("cmd/@type") Is Nothing)) Then
                        ent.CGIApp = xn.SelectSingleNode("cmd/@type").InnerText
                    Else
                        ent.CGIApp = "CGI"
                    End If
                    ' Imports keep only entries whose file already exists in the folder, while
                    ' exports keep every entry.
                    If (prefix = "u") Then
                        If CheckFile(ent, fileList) Then
                            mEntries.Add(ent)
                        End If
                    Else
                        mEntries.Add(ent)
                    End If
                Else
                    strParamType = xn.SelectSingleNode("param/@type").InnerText
                    strParamVal = xn.SelectSingleNode("param").InnerText
                    ' If param is of type reg number then populate the result per register
                    If (strParamType = "regNum") Then
                        ' One entry is made per register of type topaz, ruby2, C18 or C15, and the
                        ' param element's own text is not used. For example, cmd "abc" and sysid 3
                        ' give command "abc&regNum=3", file "abc&regNum=3.xml" and a description
                        ' ending " Register 3".
                        For Each reg In gColRegisters.Values
                            'iterate on register type 'topaz' or iterate if the imp/exp list is for 'xxx + Reg' 
                            If (reg.registerType = "topaz" OrElse reg.registerType = "ruby2" OrElse reg.registerType = "C18") Or reg.registerType = "C15" Then
                                ent = New clsImportExportEntry
                                ent.EntryCommand = strCmd & "&" & strParamType & "=" & CStr(reg.sysid)
                                ent.ParamType = strParamType
                                ent.ParamValue = reg.sysid.ToString
                                ent.FileName = ent.EntryCommand & ".xml"
                                ent.Description = xn.SelectSingleNode("name").InnerText & " Register " & reg.sysid.ToString
                                If (Not (xn.SelectSingleNode("cmd/@type") Is Nothing)) Then
                                    ent.CGIApp = xn.SelectSingleNode("cmd/@type").InnerText
                                Else
                                    ent.CGIApp = "CGI"
                                End If
                                If (prefix = "u") Then
                                    If CheckFile(ent, fileList) Then
                                        mEntries.Add(ent)
                                    End If
                                Else
                                    mEntries.Add(ent)
                                End If
                            End If
                        Next
                    Else
                        ent = New clsImportExportEntry
                        ' The parameter is joined as a query-style pair; for example, type "id"
                        ' with value "5" gives "abc&id=5" and file "abc&id=5.xml".
                        ent.EntryCommand = strCmd & "&" & strParamType & "=" & strParamVal
                        ent.ParamType = strParamType
                        ent.ParamValue = strParamVal
                        ent.FileName = ent.EntryCommand & ".xml"
                        ent.Description = xn.SelectSingleNode("name").InnerText
                        If (Not (xn.SelectSingleNode("cmd/@type") Is Nothing)) Then
                            ent.CGIApp = xn.SelectSingleNode("cmd/@type").InnerText
                        Else
                            ent.CGIApp = "CGI"
                        End If
                        If (prefix = "u") Then
                            If CheckFile(ent, fileList) Then
                                mEntries.Add(ent)
                            End If
                        Else
                            mEntries.Add(ent)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares the entry's FileName against the name-with-extension of each listed file, without
    ''' its folder path, and returns True on the first equal name.
    ''' </summary>
    Private Function CheckFile(ByVal entry As clsImportExportEntry, ByVal fc() As FileInfo) As Boolean

        Return fc.Any(Function(f1) f1.Name = entry.FileName)

    End Function
    ''' <summary>
    ''' Procedure to Set Method for Entries
    ''' </summary>
    ''' <param name="method"></param>
    ''' <remarks></remarks>
    Public Sub SetMethod(ByVal method As String)
        ' Stored as given; GenerateEntries accepts only the values of mcstrImport and mcstrExport
        ' and throws for anything else.
        mMethod = method
    End Sub

    ''' <summary>
    ''' As the default property, obj(i) returns the description. Index must lie between 0 and Count
    ''' - 1, or the underlying List indexer throws.
    ''' </summary>
    Default Public ReadOnly Property Description(ByVal Index As Integer) As String
        Get
            Return mEntries(Index).Description
        End Get
    End Property

    Public ReadOnly Property Command(ByVal Index As Integer) As String
        Get
            Return mEntries(Index).EntryCommand
        End Get
    End Property

    Public ReadOnly Property CGIApplication(ByVal Index As Integer) As String
        Get
            Return mEntries(Index).CGIApp
        End Get
    End Property

    Public ReadOnly Property FileName(ByVal Index As Integer) As String
        Get
            Return mEntries(Index).FileName
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return mEntries.Count
        End Get
    End Property

    ''' <summary>
    ''' Together with ImportMethod, exposes the only two strings that GenerateEntries accepts after
    ''' SetMethod.
    ''' </summary>
    Public ReadOnly Property ExportMethod() As String
        Get
            Return mcstrExport
        End Get
    End Property

    Public ReadOnly Property ImportMethod() As String
        Get
            Return mcstrImport
        End Get
    End Property
#End Region
End Class
