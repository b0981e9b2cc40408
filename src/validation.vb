''' <summary>
''' Lists the rows of a validation table, whatever its columns, picked from those that
''' EFASS_FIELDMAPPINGS.VALIDATETABLE names (item_validate checks the data against them).
''' </summary>
Public Class validation

    Private Sub validation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.CBOTABLE.DisplayMember = "VALIDATETABLE"
        Me.CBOTABLE.DataSource = filldataset(global_cnn_str, "SELECT DISTINCT VALIDATETABLE FROM EFASS_FIELDMAPPINGS WHERE TRIM(VALIDATETABLE) <> ''", "tables").Tables(0)
    End Sub

    Private Sub CBOTABLE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBOTABLE.SelectedIndexChanged
        If Trim(Me.CBOTABLE.Text) <> "" Then
            Me.DataGrid1.DataSource = filldataset(global_cnn_str, "SELECT * FROM [" & Trim(Me.CBOTABLE.Text) & "]", "codes").Tables(0)
        End If
    End Sub

    Private Sub CMDCLOSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()
    End Sub
End Class
