' Stand-in for the maker's shared library SMTCommon (not to be had): changes the logged-on user's
' password on the site controller.
Imports System.Net
Imports System.ServiceModel

Public Class frmChgPsw
    Inherits Form

    Friend txtOldPassword As New TextBox With {.Name = "txtOldPassword", .PasswordChar = "*"c}
    Friend txtNewPassword As New TextBox With {.Name = "txtNewPassword", .PasswordChar = "*"c}
    Friend txtConfirm As New TextBox With {.Name = "txtConfirm", .PasswordChar = "*"c}
    Friend WithEvents cmdOK As New Button With {.Name = "cmdOK", .Text = "OK"}

    Public Sub New()
        Text = "Change Password"
        Name = "frmChgPsw"
        AddField(Me, "Current password:", txtOldPassword, 0)
        AddField(Me, "New password:", txtNewPassword, 1)
        AddField(Me, "Repeat new password:", txtConfirm, 2)
        AddButtons(Me, cmdOK, New Button With {.Name = "cmdCancel", .Text = "Cancel"}, 3)
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        If txtOldPassword.Text = "" OrElse txtNewPassword.Text = "" Then
            DisplayMessage("Enter your current password and the new one.", "Change Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Me)
            Exit Sub
        End If
        If txtNewPassword.Text <> txtConfirm.Text Then
            DisplayMessage("The new password and its repeat do not match.", "Change Password", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Me)
            Exit Sub
        End If
        Try
            gHttpConn.SendForXml("changePassword", <changePassword><oldPassword><%= txtOldPassword.Text %></oldPassword><newPassword><%= txtNewPassword.Text %></newPassword></changePassword>.ToString)
            DisplayMessage("The password has been changed.", "Change Password", MessageBoxButtons.OK, MessageBoxIcon.Information, Me)
            Close()
        Catch ex As Exception When TypeOf ex Is FaultException OrElse TypeOf ex Is WebException
            DisplayMessage(ex.Message, "Password Not Changed", MessageBoxButtons.OK, MessageBoxIcon.Error, Me)
        Finally
            gHttpConn.ResetParams()
        End Try
    End Sub
End Class
