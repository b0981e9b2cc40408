''' <summary>
''' Lists EFASS_CODETABLE, which the program reads but no other window shows.
''' </summary>
Public Class frmSetups

    Private Sub frmSetups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DataGrid1.DataSource = filldataset(global_cnn_str, "SELECT CATEGORY, CODE, DESCRIPTION FROM EFASS_CODETABLE", "EFASS_CODETABLE").Tables(0)
    End Sub

    Private Sub CMDCLOSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()
    End Sub
End Class
