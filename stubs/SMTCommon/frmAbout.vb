' Stand-in for the maker's shared library SMTCommon (not to be had): the About box, showing the
' name, version and copyright of the program that SourceForm belongs to.
Imports System.Reflection

Public Class frmAbout
    Inherits Form

    Public Property SourceForm As Form

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim lobjAssembly As Assembly = SourceForm.GetType().Assembly
        Dim lstrProduct As String = lobjAssembly.GetCustomAttribute(Of AssemblyProductAttribute)().Product
        Dim cmdOK As New Button With {.Name = "cmdOK", .Text = "OK", .DialogResult = DialogResult.OK}

        Text = "About " & lstrProduct
        Icon = SourceForm.Icon
        AddField(Me, "Program:", New Label With {.Name = "lblProduct", .Text = lstrProduct}, 0)
        AddField(Me, "Version:", New Label With {.Name = "lblVersion", .Text = lobjAssembly.GetCustomAttribute(Of AssemblyInformationalVersionAttribute)().InformationalVersion}, 1)
        AddField(Me, "Copyright:", New Label With {.Name = "lblCopyright", .Text = lobjAssembly.GetCustomAttribute(Of AssemblyCopyrightAttribute)().Copyright}, 2)
        AddButtons(Me, cmdOK, New Button With {.Visible = False}, 3)
    End Sub
End Class
