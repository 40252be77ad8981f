' Lets the user choose entries from an import configuration and post the matching data files to
' the server. Load reads importCfg.xml from the startup folder and passes it, with the global
' credential, to a clsImportExport object. It then fills the list from that object's entries, and
' Browse rebuilds the list after changing the global data folder. Import walks the selected list
' indices, sends each one through ImportFiles to gHttpConn.ImportPostData, holds any registercfg
' entry until the rest are done, and reports counts. List positions are used directly as
' clsImportExport indices, and the import loop shares mblnActive and mblnRequestCancel with the
' Cancel button and the Escape key.
Imports System.Xml
Imports System.IO
Imports SMTCommon
Imports SMTCommon.modCommonGlobal
Friend Class frmImport
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Holds the configuration and the entry list; list item i shows entry i, and Command(i) and
	''' FileName(i) are read by that same index.
	''' </summary>
	Private mImportExport As clsImportExport = Nothing
	''' <summary>
	''' True only while the import loop runs, so Cancel and Escape request a stop instead of closing
	''' the form.
	''' </summary>
	Private mblnActive As Boolean = False
	
	''' <summary>
	''' Read between items after DoEvents and reset in the import's Finally, so a stop request never
	''' carries over to the next import.
	''' </summary>
	Private mblnRequestCancel As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so its single Elapsed event reaches mBrowserTimer_Elapsed.
    ''' </summary>
    Private WithEvents mBrowserTimer As System.Timers.Timer

    Private Sub cmdSelectAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectAll.Click
        Dim intItems As Integer

		' Each SetSelected call raises SelectedValueChanged, so the status label ends showing the
		' full count.
		For intItems = 0 To lstAvailCmds.Items.Count - 1
            lstAvailCmds.SetSelected(intItems, True)
        Next
	End Sub
	
	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        Dim intIdx As Integer
        Dim dlgFolder As New FolderBrowserDialog
        Try
            ' Without importCfg.xml (see Load) there is no list to rebuild, so the path stays.
            If mImportExport Is Nothing Then Exit Sub

            dlgFolder.Description = "Select Folder to Import From:"
            ' The dialog opens at the current data folder, which is also the value compared
            ' against below.
            dlgFolder.SelectedPath = gstrUserDataPath

            ' Because AutoReset is False, this arms one Elapsed event about 500 ms after the modal
            ' dialog starts.
            mBrowserTimer.Start()

            If dlgFolder.ShowDialog(Me) = DialogResult.OK Then
                Dim strPath As String = dlgFolder.SelectedPath

                ' ImportFiles joins this folder and a file name with no separator, so the trailing
                ' backslash must be kept.
                If Not strPath.EndsWith("\") Then strPath &= "\"
                ' This is an exact, case-sensitive string compare, so the same folder typed in a
                ' different case counts as a new path.
                If strPath = gstrUserDataPath Then
                    DisplayMessage("Selected path is the same as the current path!", "Operation Canceled", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Nothing)
                    Exit Sub
                End If
                gstrUserDataPath = strPath
                txtEDPath.Text = gstrUserDataPath

                ' The list is cleared before the entries are regenerated so that list positions
                ' match the new entry indices.
                lstAvailCmds.Items.Clear()
                'Initialize clsImportExport object with DIRECTORY option
                mImportExport.SetMethod(mImportExport.ImportMethod)
                mImportExport.GenerateEntries()
                If mImportExport.Count <> 0 Then
                    For intIdx = 0 To mImportExport.Count - 1
                        lstAvailCmds.Items.Add(mImportExport(intIdx))
                    Next
                Else
                    ' The global path has already changed here, so an empty result leaves the new
                    ' folder in use with an empty list.
                    DisplayMessage("No importable files found in this directory", "Files Not Found", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                End If
            End If
        Catch ex As Exception
            ProcessException(ex, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod.Name, True, "")
        End Try
    End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' During an import this only raises a flag; the loop stops at its next check, after the
        ' current item finishes.
        If mblnActive Then
            mblnRequestCancel = True
        Else
            Me.Close()
        End If
	End Sub

    Private Sub frmImport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim objXMLCfg As New XmlDocument
        Try
            mBrowserTimer = New System.Timers.Timer
            ' Fires once per Start; cmdBrowse restarts it each time the dialog opens.
            mBrowserTimer.AutoReset = False
            mBrowserTimer.Interval = 500

            ' If this throws, mImportExport stays Nothing and the Catch below only shows the
            ' message.
            objXMLCfg.Load(gstrStartupPath & "importCfg.xml")

            'default to the global path
            txtEDPath.Text = gstrUserDataPath

            'Initialize clsImportExport object with DIRECTORY option
            mImportExport = New clsImportExport
            ' The method, config, credential and GenerateEntries steps run in this order before
            ' Count or any entry is read.
            mImportExport.SetMethod(mImportExport.ImportMethod)
            mImportExport.SetConfigDoc(objXMLCfg)
            mImportExport.SetCredential(gCredential)
            mImportExport.GenerateEntries()

            lstAvailCmds.Items.Clear()
            Dim intIdx As Integer

            GetFormPosition(Me, False)
            ' The form is made visible first so the warning below appears over it, with Me as the
            ' owner.
            Me.Visible = True
            If mImportExport.Count <> 0 Then

                For intIdx = 0 To mImportExport.Count - 1
                    lstAvailCmds.Items.Add(mImportExport(intIdx))
                Next
            Else
                DisplayMessage("No importable files found in this directory:" & gcstr2CrLf & gstrUserDataPath, "Files Not Found", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Me)
            End If
        Catch ex As XmlException
            DisplayMessage(ex.Message, "XML Exception", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
        Catch ex As Exception
            ProcessException(ex, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod.Name, True, "")
        End Try
    End Sub
    Private Sub cmdImport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImport.Click
        Dim strPath As String = ""
        Dim intIdx As Integer = 0
        Dim blnReqFilesRegistered As Boolean
        Dim blnDoImport As Boolean
        Dim RegisterIndex As Integer = 0
        Dim strFunc As String = ""
        Dim intSelected As Integer = 0
        Dim intSucceeded As Integer = 0
        Dim intFailed As Integer = 0
        Dim intAttempted As Integer = 0
        Dim intChoice As DialogResult = DialogResult.None
        Dim strMessage As String = ""
        Dim strXMessage As String = ""
        Dim intButtons As MessageBoxButtons
        Dim blnTitleErr As Boolean
        Dim strMsgTitle As String = ""

        Try
            Me.cmdCancel.Text = "Cancel"
            ' The buttons stay disabled until the Finally block, so a second import cannot start
            ' while one runs.
            Me.cmdImport.Enabled = False
            Me.cmdBrowse.Enabled = False
            Me.cmdSelectAll.Enabled = False
            mblnActive = True
            Me.Cursor = Cursors.WaitCursor
            intFailed = 0
            ' Exit Sub still runs the Finally block, which restores the buttons, cursor and flags.
            If lstAvailCmds.SelectedItems.Count = 0 Then
                DisplayMessage("No item(s) selected. Select one or more items to import,", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
                Exit Sub
            End If
            'If the user hasn't already selected  path (because the program defaulted to the global path as the source of the export data), ask for it now
            If txtEDPath.Text.Trim = "" Then
                DisplayMessage("There is no path selected.", "Import XML", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
                Exit Sub
            End If
            intSelected = lstAvailCmds.SelectedItems.Count
            ' The loop scans every index with GetSelected, not SelectedItems, so intIdx is the
            ' clsImportExport index.
            For intIdx = 0 To lstAvailCmds.Items.Count - 1
                If lstAvailCmds.GetSelected(intIdx) Then
                    intAttempted = intAttempted + 1
                    'get the command helper function
                    strFunc = mImportExport.Command(intIdx)
                    strXMessage = mImportExport(intIdx)
                    Try
                        ' A registercfg entry is only recorded here; it is imported after the
                        ' loop, and if several are selected only the last index is kept.
                        If (strFunc = "registercfg") Then
                            blnReqFilesRegistered = True
                            RegisterIndex = intIdx
                        Else
                            Me.Cursor = Cursors.WaitCursor
                            lblStatus.Text = "Importing: " & mImportExport.FileName(intIdx)
                            lblStatus.Refresh()
                            ' A False result counts as a failure with no message; exceptions go to
                            ' the handlers below.
                            blnDoImport = ImportFiles(intIdx)
                            If blnDoImport = False Then intFailed = intFailed + 1
                        End If
                    Catch fx As FaultException
                        strMsgTitle = ""
                        blnTitleErr = False
                        strMessage = "Failure on data file: " & strXMessage
                        strXMessage = strMessage & gcstr2CrLf & fx.Message
                        intButtons = MessageBoxButtons.OKCancel
                        intFailed = intFailed + 1
                        ' The case is chosen from the lowercased fault text: "permission" allows
                        ' continuing, "no credential" forces a stop, and anything else allows
                        ' continuing.
                        If fx.Message.ToLower.Contains("permission") = True Then
                            strMsgTitle = "Permissions Problem"
                            strXMessage = strXMessage & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation"
                        ElseIf fx.Message.ToLower.Contains("no credential") = True Then
                            strMsgTitle = "Credentials Expired"
                            blnTitleErr = True
                            intButtons = MessageBoxButtons.OK
                        Else
                            strMsgTitle = "Fault Exception"
                            strXMessage = strXMessage & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation"
                        End If
                        intChoice = DisplayMessage(strXMessage, strMsgTitle,
                                            intButtons, MessageBoxIcon.Error, Nothing)
                        ' The credential case offers only OK, so it always ends the import;
                        ' otherwise only Cancel ends it.
                        If intButtons = MessageBoxButtons.OK OrElse intChoice = DialogResult.Cancel Then
                            lblStatus.Text = strMessage
                            Me.Close()
                            ' Logout runs after Close, so FormClosing has already saved the
                            ' position and disposed the timer.
                            If blnTitleErr Then gfrmMain.mnuLogOut.PerformClick()
                            Exit Sub
                        End If

                    Catch exXML As XmlException
                        strXMessage = "XML Parse Error Reading File '" & mImportExport.FileName(intIdx) & "'"
                        intFailed = intFailed + 1
                        intChoice = DisplayMessage("XML Parse Error: " & gcstrCrLf & exXML.Message & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation",
                           strXMessage, MessageBoxButtons.OKCancel, MessageBoxIcon.Error, Nothing)
                        If intChoice = DialogResult.Cancel Then
                            lblStatus.Text = strXMessage
                            Exit Sub
                        End If
                    Catch ex As Exception
                        intFailed = intFailed + 1
                        intChoice = DisplayMessage(ex.Message & ". Function = " & strFunc & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation",
                           "Exception Occurred", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, Nothing)
                        If intChoice = DialogResult.Cancel Then
                            lblStatus.Text = ex.Message
                            Exit Sub
                        End If
                    End Try
                    Me.lstAvailCmds.Refresh()
                End If
                ' Pumping messages here is what lets a Cancel click or an Escape key press set
                ' mblnRequestCancel during the loop.
                System.Windows.Forms.Application.DoEvents()
                If mblnRequestCancel Then
                    ' A cancel also skips the deferred registration step, which then no longer
                    ' counts as processed.
                    If blnReqFilesRegistered Then intAttempted = intAttempted - 1
                    blnReqFilesRegistered = False
                    Exit For
                End If
            Next

            If blnReqFilesRegistered Then
                Try
                    ' RegisterIndex is the saved loop index, so this imports the same entry that
                    ' was deferred.
                    strPath = mImportExport.FileName(RegisterIndex)
                    lblStatus.Text = "Importing: " & strPath
                    lblStatus.Refresh()
                    blnDoImport = ImportFiles(RegisterIndex)
                    ' A throw is counted by its Catch below; only a False result is counted here.
                    If blnDoImport = False Then intFailed = intFailed + 1
                Catch fx As FaultException
                    'no LogException here
                    strMsgTitle = ""
                    intFailed = intFailed + 1
                    ' Failures in this step offer only OK, since nothing else is left to continue
                    ' to.
                    If fx.Message.ToLower.Contains("permission") = True Then
                        strMsgTitle = "Permissions Problem"
                    ElseIf fx.Message.ToLower.Contains("no credential") = True Then
                        strMsgTitle = "Credentials Expired"
                    Else
                        strMsgTitle = "Fault Exception"
                    End If

                    DisplayMessage("Failure on command: 'registercfg'" & gcstr2CrLf & fx.Message,
                        strMsgTitle, MessageBoxButtons.OK,
                        MessageBoxIcon.Error, Nothing)
                Catch ex As Exception
                    intFailed = intFailed + 1
                    ' strFunc still holds the last command read in the loop, not necessarily
                    ' registercfg.
                    intChoice = DisplayMessage(ex.Message & ". Function = " & strFunc & gcstr2CrLf & "Click 'OK' to continue, or 'Cancel' to cancel the export operation",
                                               "Exception Occurred", MessageBoxButtons.OKCancel, MessageBoxIcon.Error, Nothing)
                    If intChoice = DialogResult.Cancel Then
                        lblStatus.Text = ex.Message
                    End If
                End Try
            End If
            ' intAttempted counts only the selected items reached before a cancel, while
            ' intSelected counts every selected item. For example, 5 selected with a cancel after
            ' 2 were processed and 0 failures gives "2 of 5".
            intSucceeded = intAttempted - intFailed

            If intFailed > 0 Then
                ' The four branches differ only in the "Import Interrupted." prefix, the failed
                ' count and the icon.
                If mblnRequestCancel Then
                    lblStatus.Text = "Import Interrupted. " & intSucceeded.ToString() & " of " & intSelected.ToString() & " items completed successfully, " & intFailed.ToString() & " failed"
                    DisplayMessage(lblStatus.Text, "Operation Complete", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                Else
                    lblStatus.Text = intSucceeded.ToString() & " of " & intSelected.ToString() & " items completed successfully, " & intFailed.ToString() & " failed"
                    DisplayMessage(lblStatus.Text, "Operation Complete", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                End If
            Else
                If mblnRequestCancel Then
                    lblStatus.Text = "Import Interrupted. " & intSucceeded.ToString() & " of " & intSelected.ToString() & " items completed successfully"
                    DisplayMessage(lblStatus.Text, "Operation Complete", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                Else
                    'If you get here, success!
                    lblStatus.Text = intSucceeded.ToString() & " of " & intSelected.ToString() & " items completed successfully"
                    DisplayMessage(lblStatus.Text, "Operation Complete", MessageBoxButtons.OK, MessageBoxIcon.Information, Nothing)
                End If
            End If

        Catch fx As FaultException
            lblStatus.Text = "Failed!!!"
            ' A credential fault that escapes the inner handlers logs the user out and closes the
            ' form.
            If fx.Message.ToLower.Contains("no credential") = True Then 'NOTE: might not work with other language versions of Windows
                DisplayMessage("Your session has been closed by the server due to inactivity. Please log in again", "Not Logged In", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
                gfrmMain.mnuLogOut.PerformClick()
                Me.Close()
            Else
                DisplayMessage("Failure on command: " & strFunc & gcstr2CrLf & fx.Message,
                    "Operation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            End If
        Catch ex As Exception
            lblStatus.Text = "Error!!!"
            ProcessException(ex, Me.GetType().Name, System.Reflection.MethodBase.GetCurrentMethod.Name, True, "")
        Finally
            ' This runs on every exit, including the early Exit Subs, so the form returns to the
            ' idle "Close" state.
            mblnRequestCancel = False
            mblnActive = False
            Me.cmdCancel.Text = "Close"
            cmdImport.Enabled = True
            cmdBrowse.Enabled = True
            cmdSelectAll.Enabled = True
            lstAvailCmds.Refresh()
            Cursor = Cursors.Default

        End Try
    End Sub
    ''' <summary>
    ''' Maps list index x to a full path and a command; the folder must end in a backslash. Example:
    ''' "dir\" and "a.xml" give "dir\a.xml".
    ''' </summary>
    Private Function ImportFiles(ByVal x As Integer) As Boolean
        Dim strPath As String = ""
        Dim strCmd As String = ""

        strPath = gstrUserDataPath & mImportExport.FileName(x)
        strCmd = mImportExport.Command(x)

        ' Exceptions are not caught here; the caller's handlers count them and show the message.
        Return gHttpConn.ImportPostData(strPath, strCmd, True)
    End Function
   
    Private Sub frmImport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        SaveFormPosition(Me, False)
        ' Disposing and clearing the WithEvents field detaches the Elapsed handler, so no key
        ' press is sent after the form closes.
        mBrowserTimer.Dispose()
        mBrowserTimer = Nothing
    End Sub

    Private Sub frmImport_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            If mblnActive Then
                mblnRequestCancel = True
            End If
        End If
    End Sub

    Private Sub lstAvailCmds_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles lstAvailCmds.SelectedValueChanged
        If Me.lstAvailCmds.SelectedItems.Count > 0 Then
            ' Shows the selection count; the import loop replaces this text with per-file status.
            Me.lblStatus.Text = Me.lstAvailCmds.SelectedItems.Count.ToString() & " items selected"
        Else
            Me.lblStatus.Text = ""
        End If
    End Sub

    Private Sub frmImport_Move(sender As Object, e As System.EventArgs) Handles Me.Move
        ' Saves on each move as well as at closing; the True argument here differs from the False
        ' used in FormClosing.
        SaveFormPosition(Me, True)
    End Sub

    Private Sub frmImport_ResizeEnd(sender As Object, e As System.EventArgs) Handles Me.ResizeEnd
        SaveFormPosition(Me, True)
    End Sub

    Private Sub mBrowserTimer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles mBrowserTimer.Elapsed
        ' No SynchronizingObject is set, so this runs on a thread-pool thread. It sends one
        ' Right-arrow key press to whichever window has focus then.
        SendKeys.SendWait("{Right}")
    End Sub
End Class
