''' <summary>
''' The program's title and version.
''' </summary>
Public Class frmabout

    Private Sub frmabout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Title and version come from the assembly's attributes, and Version.ToString includes
        ' every defined part, such as build and revision.
        Me.LBLTITLE.Text = My.Application.Info.Title
        Me.LBLVERSION.Text = "Version " & My.Application.Info.Version.ToString
    End Sub

    Private Sub CMDOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDOK.Click
        Me.Close()
    End Sub
End Class
