' Stand-in for the maker's shared library SMTCommon (not to be had): layout of its small dialogs.

Friend Module modFormLayout
    ''' <summary>Adds a captioned field on row intRow of a dialog and returns the field.</summary>
    Friend Function AddField(Of T As Control)(ByVal frm As Form, ByVal strCaption As String, ByVal ctl As T, ByVal intRow As Integer) As T
        frm.Controls.Add(New Label With {.Text = strCaption, .Left = 12, .Top = 15 + intRow * 30, .Width = 140})
        ctl.SetBounds(155, 12 + intRow * 30, 190, 22)
        frm.Controls.Add(ctl)
        Return ctl
    End Function

    ''' <summary>Gives the dialog its OK and Cancel buttons below intRows rows, and its size.</summary>
    Friend Sub AddButtons(ByVal frm As Form, ByVal cmdOK As Button, ByVal cmdCancel As Button, ByVal intRows As Integer)
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.MaximizeBox = False
        frm.MinimizeBox = False
        frm.StartPosition = FormStartPosition.CenterParent
        cmdOK.SetBounds(180, 20 + intRows * 30, 80, 26)
        cmdCancel.SetBounds(265, 20 + intRows * 30, 80, 26)
        cmdCancel.DialogResult = DialogResult.Cancel
        frm.Controls.AddRange({cmdOK, cmdCancel})
        frm.AcceptButton = cmdOK
        frm.CancelButton = cmdCancel
        frm.ClientSize = New Size(360, 60 + intRows * 30)
    End Sub
End Module
