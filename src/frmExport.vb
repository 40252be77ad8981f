' Drives a dialog that exports site data, one file per selected list entry, into the user data
' folder. The entries come from clsImportExport, built in export mode from importCfg.xml. A list
' row's index is also that entry's index in mImportExport, and the export loop relies on this to
' look up each entry's command and CGI application. The Browse handler can move the export folder,
' copy or delete the files in the old one, store the new path in the registry and rebuild the
' list. mblnActive and mblnRequestCancel are shared by the export loop, the Cancel button and the
' Escape key, so a running export stops after its current item.
Option Strict Off
Option Explicit On

Imports SMTCommon

Friend Class frmExport
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Remains Nothing when importCfg.xml cannot be loaded, because Load assigns it only after the
	''' document loads.
	''' </summary>
	Private mImportExport As clsImportExport = Nothing
	''' <summary>
	''' True only while cmdExport_Click runs. The Cancel button and the Escape key check it to tell
	''' a cancel request from a plain close.
	''' </summary>
	Private mblnActive As Boolean = False
	''' <summary>
	''' Read by the export loop after each item and reset in that method's Finally block, so a
	''' request never carries over to the next export.
	''' </summary>
	Private mblnRequestCancel As Boolean = False
    ''' <summary>
    ''' One-shot timer, started just before the folder dialog opens, that sends a keystroke to the
    ''' dialog after it appears.
    ''' </summary>
    Private WithEvents mBrowserTimer As System.Timers.Timer
	
    ''' <summary>
    ''' Builds the export list from importCfg.xml and restores the saved form position. Any failure,
    ''' including a missing or malformed config file, goes to ProcessException and leaves the list
    ''' empty.
    ''' </summary>
    Private Sub frmExport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim xmlDoc As Xml.XmlDocument = New Xml.XmlDocument
		
		Try
            ' With AutoReset off the timer fires once per Start, 500 ms after each Browse click.
            mBrowserTimer = New System.Timers.Timer
            mBrowserTimer.AutoReset = False
            mBrowserTimer.Interval = 500

            xmlDoc.Load(gstrStartupPath & "importCfg.xml")
			txtEDPath.Text = gstrUserDataPath
			
            ' The export method and the config document are set before GenerateEntries, which
            ' produces the entries that fill the list.
            mImportExport = New clsImportExport
			mImportExport.SetMethod(mImportExport.ExportMethod)
			mImportExport.SetConfigDoc(xmlDoc)
            mImportExport.SetCredential(gCredential)
            mImportExport.GenerateEntries()
			Dim i As Integer
			' Rows are added in index order, so row i and mImportExport(i) always refer to the
			' same entry.
			For i = 0 To mImportExport.Count - 1
				lstAvailCmds.Items.Add(mImportExport(i))
			Next i
            GetFormPosition(Me, False)
            Me.Visible = True
		Catch excpt As Exception
            ProcessException(excpt, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, True, "")
		End Try
	End Sub

    Private Sub frmExport_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveFormPosition(Me, False)
    End Sub

    ''' <summary>
    ''' Selecting every row raises SelectedValueChanged, so the status label shows the total count.
    ''' </summary>
    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click
        Dim i As Integer
        For i = 0 To lstAvailCmds.Items.Count - 1
            lstAvailCmds.SetSelected(i, True)
        Next
    End Sub
    ''' <summary>
    ''' Lets the user pick a new export folder, optionally copying and then deleting the old
    ''' folder's files, and saves the new path. Every file operation still uses the old
    ''' gstrUserDataPath, which changes only after they finish.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Dim ctr, i As Integer
        Dim pth() As String
        ctr = 0
        Dim regThisApp As New clsRegistry
        Dim objBrowser As New FolderBrowserDialog

        Try
            objBrowser.Description = "Select Export Folder:"
            objBrowser.SelectedPath = gstrUserDataPath
            objBrowser.ShowNewFolderButton = True
            ' The timer is started before ShowDialog because ShowDialog blocks until the dialog
            ' closes.
            mBrowserTimer.Start()
            If objBrowser.ShowDialog() = DialogResult.OK Then
                Dim newpath As String = objBrowser.SelectedPath
                ' A trailing backslash is added so the comparison matches the stored path, which
                ' always ends in one.
                If Not newpath.EndsWith("\") Then newpath += "\"
                ' Picking the same folder exits before anything is copied, deleted or saved.
                If newpath = gstrUserDataPath Then
                    DisplayMessage("Selected path is the same as the current path!",
                                   "Operation Canceled",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Exclamation,
                                   Nothing)
                    Exit Sub
                End If
                'Set path
                txtEDPath.Text = newpath

                Dim ret As DialogResult = DisplayMessage("Do you wish to copy the existing files from the old location to the new location?",
                                                         "Please Confirm",
                                                         MessageBoxButtons.YesNo,
                                                         MessageBoxIcon.Question,
                                                         Nothing)

                ' Full paths, both ending in a separator, match only a folder below the old one, e.g.
                ' old "C:\Data\", new "C:\Data\Out\", however each path writes its separators.
                Dim blnBelowOld As Boolean = IO.Path.GetFullPath(newpath).StartsWith(IO.Path.GetFullPath(gstrUserDataPath))
                If ret = DialogResult.Yes Then
                    ' For a folder below the old one only the top-level files are copied, and
                    ' File.Copy throws if a target exists.
                    If blnBelowOld Then
                        pth = System.IO.Directory.GetFiles(gstrUserDataPath)
                        For ctr = 0 To pth.Length - 1
                            ' SelectedPath is joined with an explicit "\" because the raw value
                            ' has no trailing separator.
                            IO.File.Copy(pth(ctr), objBrowser.SelectedPath & "\" & IO.Path.GetFileName(pth(ctr)))
                        Next ctr
                    Else
                        ' The third argument, True, makes CopyDirectory overwrite files that
                        ' already exist in the target, and the whole tree is copied.
                        My.Computer.FileSystem.CopyDirectory(gstrUserDataPath, objBrowser.SelectedPath, True)
                    End If
                End If
                'Ask if they want to delete the files in the old location
                ret = DisplayMessage("Do you wish to delete the files in the old location?",
                                     "Please Confirm",
                                     MessageBoxButtons.YesNo,
                                     MessageBoxIcon.Question,
                                     Nothing)
                If ret = DialogResult.Yes Then 'They chose to delete the old location
                    ' A folder below the old one keeps the files just copied into it: only the old
                    ' folder's own files are deleted.
                    If blnBelowOld Then
                        pth = System.IO.Directory.GetFiles(gstrUserDataPath)
                        For ctr = 0 To pth.Length - 1
                            IO.File.Delete(pth(ctr))
                        Next ctr
                    Else
                        ' The recursive delete removes the old folder itself together with all its
                        ' subfolders. The user is asked about this even after declining to copy.
                        IO.Directory.Delete(gstrUserDataPath, True)
                    End If
                End If

                ' Stored with exactly one trailing backslash, because export and file paths
                ' elsewhere are built by plain concatenation onto it.
                gstrUserDataPath = objBrowser.SelectedPath & If(objBrowser.SelectedPath.EndsWith("\"), "", "\")

                'Save to registry
                regThisApp.ClassKey = Microsoft.Win32.RegistryHive.CurrentUser
                regThisApp.SectionKey = gstrApplicationKey
                regThisApp.ValueKey = "LastExportPath"
                regThisApp.KeyStringValue = gstrUserDataPath

                'Clear out the export items and re-populate
                ' Without importCfg.xml (see Load) there is no list to rebuild.
                If mImportExport Is Nothing Then Exit Sub
                ' The list is rebuilt after the path changes, and any earlier selection is lost.
                lstAvailCmds.Items.Clear()
                mImportExport.GenerateEntries()
                For i = 0 To mImportExport.Count - 1
                    lstAvailCmds.Items.Add(mImportExport(i))
                Next i

            End If

        Catch excpt As Exception
            ProcessException(excpt, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, True, "")
        End Try
	End Sub
	
    ''' <summary>
    ''' During an export this only raises the cancel flag, and the loop stops after its current
    ''' item. Otherwise it closes the form.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If mblnActive Then
            mblnRequestCancel = True
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Exports every selected entry in list order and counts the failures. A failure may end the
    ''' run when the user picks Cancel or when the server reports expired credentials. Finally
    ''' always restores the buttons and the cursor, even after the early exits for no selection or
    ''' no path.
    ''' </summary>
    Private Sub cmdExport_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cmdExport.Click
        Dim cmd As String = ""
        Dim xmlToSave As String = ""
        Dim i As Integer = 0
        Dim totalitems As Integer = 0
        Dim attemptedCount As Integer = 0
        Dim failcount As Integer = 0
        Dim retval As DialogResult = Windows.Forms.DialogResult.None
        Dim currentFileName As String = ""

        Try
            ' The controls are locked before validation. An early Exit Sub still runs Finally,
            ' which unlocks them.
            mblnActive = True
            cmdCancel.Text = "Cancel"
            cmdBrowse.Enabled = False
            cmdExport.Enabled = False
            cmdSelectAll.Enabled = False

            ' Nothing is exported and no summary is shown when no row is selected.
            If lstAvailCmds.SelectedItems.Count = 0 Then
                'Show a message that no selection was made
                DisplayMessage("No item(s) selected. Select one or more items to export,",
                               "No Selection",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Error,
                               Nothing)
                Exit Sub
            End If

            If txtEDPath.Text.Trim = "" Then
                DisplayMessage("There is no download path selected.",
                               "Export XML",
                               MessageBoxButtons.OK,
                               MessageBoxIcon.Exclamation,
                               Nothing)
                Exit Sub
            End If

            ' totalitems stays fixed at the selection count. Interrupted and failed runs report
            ' against it, for example "Export Interrupted. 2 of 5 items completed successfully".
            Me.Cursor = Cursors.WaitCursor

            totalitems = lstAvailCmds.SelectedItems.Count
            For i = 0 To lstAvailCmds.Items.Count - 1
                If lstAvailCmds.GetSelected(i) Then
                    ' Successes are attemptedCount - failcount. For example, 5 selected with 2
                    ' failures reports "3 of 5 items completed successfully, 2 failed".
                    attemptedCount += 1
                    ' DoEvents runs before each item so that a Cancel click or Escape press queued
                    ' during the previous item can set the flag checked at the bottom of the loop.
                    lstAvailCmds.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    Try
                        ' The stored command gets a "v" prefix, so an entry whose command is
                        ' "PLUs" matches the "vPLUs" branch.
                        cmd = "v" & mImportExport.Command(i)
                        currentFileName = mImportExport(i)
                        lblStatus.Text = "Exporting: " & mImportExport(i)
                        lblStatus.Refresh()

                        If cmd = "vPLUs" Then
                            Dim plu As clsPLUConf = New clsPLUConf
                            ' For PLU exports the request body comes from clsPLUConf. The page
                            ' size is set before GetPLUPageRequest builds that body.
                            plu.PLUPageSize = 500000
                            xmlToSave = plu.GetPLUPageRequest
                            ' gblnSuperSize decides the transfer path. ExportXML signals failure
                            ' with False, while RetrieveXML signals it with an empty or null
                            ' result.
                            If gblnSuperSize Then
                                If Not ExportXML(cmd, gstrUserDataPath, xmlToSave) Then failcount += 1
                            Else
                                If String.IsNullOrEmpty(RetrieveXML(cmd, True, gstrUserDataPath, xmlToSave, "")) Then failcount += 1
                            End If
                        ElseIf cmd = "vMaintenance&dataset=Item" Then
                            'CGI Application will be in the XML file element
                            If gblnSuperSize Then
                                ' In this branch the entry's CGI application value is passed as
                                ' the third argument to both calls.
                                If Not ExportXML(cmd, gstrUserDataPath, mImportExport.CGIApplication(i)) Then
                                    failcount += 1
                                End If
                            Else
                                If String.IsNullOrEmpty(RetrieveXML(cmd, True, gstrUserDataPath, mImportExport.CGIApplication(i), "")) Then failcount += 1
                            End If
                        ElseIf mImportExport.CGIApplication(i) = "NAXML" Then
                            ' NAXML entries pass their CGI application value to RetrieveXML. All
                            ' other entries pass an empty string.
                            If String.IsNullOrEmpty(RetrieveXML(cmd, True, gstrUserDataPath, mImportExport.CGIApplication(i), "")) Then failcount += 1
                        Else
                            If String.IsNullOrEmpty(RetrieveXML(cmd, True, gstrUserDataPath, "", "")) Then failcount += 1
                        End If

                    Catch f As FaultException
                        ' A server fault fails only the current item. The message text decides
                        ' whether the user may go on, may cancel, or is logged out.
                        Dim Heading = ""
                        Dim MessageType As MessageBoxButtons
                        Dim msgFailure = "Failure on data file: " & currentFileName
                        Dim msgDetail = msgFailure & gcstr2CrLf & f.Message
                        Dim Message = ""
                        Dim exitApp As Boolean = False

                        failcount += 1

                        If f.Message.ToLower.Contains("permission") Then
                            'Not a valid user name or password
                            Heading = "Permissions Problem"
                            MessageType = MessageBoxButtons.OKCancel
                            Message = msgDetail & gcstr2CrLf & _
                                "Click 'OK' to continue, or 'Cancel' to cancel the export operation"
                        ElseIf f.Message.ToLower.Contains("no credential") Then
                            'Session has expired
                            Heading = "Credentials Expired"
                            Message = msgDetail
                            MessageType = MessageBoxButtons.OK
                            exitApp = True
                        Else
                            'Unknown error
                            Heading = "Fault Exception"
                            MessageType = MessageBoxButtons.OKCancel
                            Message &= msgDetail & gcstr2CrLf & _
                                "Click 'OK' to continue, or 'Cancel' to cancel the export operation"
                        End If
                        retval = DisplayMessage(Message,
                                                Heading,
                                                MessageType,
                                                MessageBoxIcon.Error,
                                                Nothing)
                        ' For expired credentials the form closes and the main form's Log Out menu
                        ' item is clicked. Because this leaves through Exit Sub, no summary is
                        ' shown.
                        If exitApp Then
                            Me.Close()
                            gfrmMain.mnuLogOut.PerformClick()
                            Exit Sub
                        End If

                        ' Only the expired-credentials case uses MessageBoxButtons.OK, and it has
                        ' already left above, so in practice the run stops here only when the user
                        ' picks Cancel.
                        If (MessageType = MessageBoxButtons.OK) OrElse (retval = DialogResult.Cancel) Then
                            lblStatus.Text = msgFailure
                            Exit Sub
                        End If

                    Catch xmlEx As Xml.XmlException
                        ' A parse error is named after the entry's FileName rather than its
                        ' display text, and the run goes on unless the user picks Cancel.
                        Dim tmp As String = "XML Parse Error Exporting File '" & mImportExport.FileName(i) & "'"
                        failcount += 1
                        retval = DisplayMessage("XML Parse Error: " & gcstrCrLf & xmlEx.Message & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation", tmp, MessageBoxButtons.OKCancel, MessageBoxIcon.Error, Nothing)
                        If retval = DialogResult.Cancel Then
                            lblStatus.Text = tmp
                            Exit Sub
                        End If
                    Catch ex As Exception
                        ' Any other per-item error counts as a failure, and the run stops only if
                        ' the user picks Cancel.
                        failcount += 1
                        retval = DisplayMessage(ex.Message & ". Function = " & cmd & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation", "Exception Occurred", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, Nothing)
                        If retval = DialogResult.Cancel Then Exit Sub 'Cancel was selected.
                    End Try
                End If

                ' Checked after every row, selected or not, so a cancel request stops the loop at
                ' the next row.
                If mblnRequestCancel Then Exit For

            Next i

            'Finished
            Dim successItems = (attemptedCount - failcount)
            ' The four summaries differ by failures and interruption. With failures, successes are
            ' attemptedCount minus failcount. Without failures, every attempted item succeeded.
            If failcount > 0 Then
                If mblnRequestCancel Then
                    lblStatus.Text = "Export Interrupted. " & successItems.ToString & " of " & totalitems.ToString & " items completed successfully, " & failcount.ToString & " failed"
                    DisplayMessage(lblStatus.Text,
                                   "Operation Complete",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Warning,
                                   Nothing)
                Else
                    lblStatus.Text = successItems.ToString & " of " & totalitems.ToString & " items completed successfully, " & failcount.ToString & " failed"
                    DisplayMessage(lblStatus.Text,
                                   "Operation Complete",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Warning,
                                   Nothing)
                End If
            Else
                If mblnRequestCancel Then
                    ' With no failures attemptedCount equals the success count, for example 2
                    ' attempted out of 5 selected.
                    lblStatus.Text = "Export Interrupted. " & attemptedCount.ToString & " of " & totalitems.ToString & " items completed successfully"
                    DisplayMessage(lblStatus.Text,
                                   "Operation Complete",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Warning,
                                   Nothing)
                Else
                    lblStatus.Text = attemptedCount.ToString & " of " & totalitems.ToString & " items completed successfully"
                    DisplayMessage(lblStatus.Text,
                                   "Operation Complete",
                                   MessageBoxButtons.OK,
                                   MessageBoxIcon.Information,
                                   Nothing)
                End If
            End If

        Catch f As FaultException
            ' Handles faults raised outside the per-item handlers. An expired session logs the
            ' user out and closes the form.
            lblStatus.Text = "Failed!!!"
            If f.Message.ToLower.Contains("no credential") Then
                'Session has expired
                DisplayMessage("Your session has been closed by the server due to inactivity. Please log in again", "Not Logged In", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
                gfrmMain.mnuLogOut.PerformClick()
                Me.Close()
            Else
                DisplayMessage(f.Message, "Failure!", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            End If
        Catch excpt As Exception
            lblStatus.Text = "Error!!!"
            ProcessException(excpt, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, True, "")
        Finally
            ' Runs on every exit path: the cancel flag is cleared, the export state ends and the
            ' buttons are restored.
            mblnRequestCancel = False
            mblnActive = False
            cmdCancel.Text = "Close"
            cmdBrowse.Enabled = True
            cmdExport.Enabled = True
            cmdSelectAll.Enabled = True
            lstAvailCmds.Refresh()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Downloads one command's data to filepath through gHttpConn and returns True on success. It
    ''' first offers to send or discard a pending upload file for the same command. Application and
    ''' XML errors are shown here and return False. Fault exceptions are rethrown so the export loop
    ''' can handle expired credentials.
    ''' </summary>
    Private Function ExportXML(ByVal cmd As String, Optional ByVal filepath As String = "", Optional ByVal strPluXml As String = "", Optional ByVal CGIName As String = "") As Boolean
        Dim retval As Boolean = False
        Dim rslt As DialogResult
        Dim xmlDoc As New Xml.XmlDocument
        Dim strPluXmlDoc As New Xml.XmlDocument

        Try
            ' Returns False at once for "validate", or for "releaseCredential" when there is no
            ' cookie.
            If (cmd = "releaseCredential" AndAlso gstrCookie = "") OrElse (cmd = "validate") Then Return retval 'Release credential and already signed out, or validate

            'Check for existing file
            If cmd <> "ufunctionlist" AndAlso IO.File.Exists(gstrUserDataPath & "u" & cmd.Substring(1) & MakeCorrectFileName(gstrHostAddress, False) & ".xml") Then
                ' The pending file is named "u" plus the command without its first character, plus
                ' the host-derived name and ".xml". For example, "vPLUs" looks for "uPLUs"
                ' followed by that name. Picking Yes sends it first and fails the export if the
                ' send fails. Picking No deletes it.
                rslt = DisplayMessage("There is existing data that has not yet been saved for this configuration.  Would you like to send this data to the Site Controller?" & gcstrCrLf & "By selecting 'No' the existing data will be discarded.", "Existing Data", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing)
                If rslt = DialogResult.Yes Then 'Send first
                    xmlDoc.Load(gstrUserDataPath & "u" & cmd.Substring(1) & MakeCorrectFileName(gstrHostAddress, False) & ".xml")
                    If SaveXMLtoSiteController(xmlDoc, cmd.Substring(1)) = False Then
                        Throw New ApplicationException("Send Existing Data Failed!")
                    End If
                ElseIf rslt = DialogResult.Cancel Then 'Cancel
                    Throw New ApplicationException("User Cancelled")
                Else
                    If IO.File.Exists(gstrUserDataPath & "u" & cmd.Substring(1) & MakeCorrectFileName(gstrHostAddress, False) & ".xml") Then
                        IO.File.Delete(gstrUserDataPath & "u" & cmd.Substring(1) & MakeCorrectFileName(gstrHostAddress, False) & ".xml")
                    End If
                End If
            End If

            'Get the HTTP data from the server and save to file
            gHttpConn.CGIApplication = gHttpConn.CGIDefault
            ' The CGI application is set in order of precedence: the default, then the PLU
            ' application for the two PLU commands, then CGIName when it is not empty.
            gHttpConn.SetParam("cmd", cmd)
            gHttpConn.SSL = True
            gHttpConn.SiteIP = gstrHostAddress
            gHttpConn.Cookie = gstrCookie
            If cmd = "vPLUs" OrElse cmd = "vPLUUpdateStatus" Then gHttpConn.CGIApplication = gHttpConn.CGIPLU
            If CGIName <> "" Then gHttpConn.CGIApplication = CGIName
           
            ' PLU commands post the XML request built by the caller. LoadXml throws XmlException
            ' on malformed text, which is caught below and shown in a message box.
            If cmd = "vPLUs" OrElse cmd = "vPLUUpdateStatus" Then
                strPluXmlDoc.LoadXml(strPluXml)
               
                If gHttpConn.ExportPostData(filepath, cmd, strPluXmlDoc) Then
                    ' The session cookie is copied back only after a successful PLU post.
                    gstrCookie = gHttpConn.Cookie
                Else
                    Throw New ApplicationException("Retrieving Data Failed!")
                End If
            Else
                ' All other commands use a plain GET download to filepath.
                If gHttpConn.ExportGetData(filepath, cmd) = False Then
                    Throw New ApplicationException("Retrieving Data Failed!")
                End If
            End If

            retval = True

        Catch app As ApplicationException
            ' Application errors, including a failed send of pending data, are reported here and
            ' the function returns False.
            retval = False
            DisplayMessage(app.Message, "Function Failed", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
        Catch xmlEx As Xml.XmlException
            retval = False
            MessageBox.Show(xmlEx.Message, "XML Exception on file " & IO.Path.GetFileName(filepath), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch f As FaultException
            ' Rethrown so the caller's FaultException handler can tell expired credentials from
            ' permission problems.
            retval = False
            Throw
        Catch ex As Exception
            retval = False
            ProcessException(ex, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod().Name, True, "")
        Finally
            ' Parameters are cleared on every exit so the "cmd" set above does not carry into the
            ' next request on the shared connection.
            gHttpConn.ResetParams()
        End Try
        Return retval

    End Function
	
    Private Sub frmExport_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Returns focus to the main form when it can take it.
        If gfrmMain.CanFocus Then gfrmMain.Focus()
    End Sub

    ''' <summary>
    ''' Escape only requests a cancel while an export is running, and it does nothing otherwise.
    ''' </summary>
    Private Sub frmExport_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            If mblnActive Then
                mblnRequestCancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the number of selected rows. The export loop overwrites the label with per-item status
    ''' while it runs.
    ''' </summary>
    Private Sub lstAvailCmds_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstAvailCmds.SelectedValueChanged
        If lstAvailCmds.SelectedItems.Count > 0 Then
            lblStatus.Text = lstAvailCmds.SelectedItems.Count.ToString & " items selected"
        Else
            lblStatus.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The position is saved on every move. ResizeEnd saves it with the second argument set to
    ''' True.
    ''' </summary>
    Private Sub frmExport_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        SaveFormPosition(Me, False)
    End Sub

    Private Sub frmExport_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        SaveFormPosition(Me, True)
    End Sub

    ''' <summary>
    ''' Raised on a thread-pool thread because no synchronizing object is set. SendWait delivers a
    ''' Right arrow key to whichever window has focus, which at that moment is the open folder
    ''' dialog.
    ''' </summary>
    Private Sub mBrowserTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mBrowserTimer.Elapsed
        System.Windows.Forms.SendKeys.SendWait("{Right}")
    End Sub

End Class
