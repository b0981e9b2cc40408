' Lets the user pick a report code and see its efass_config rows in DataGrid1 next to the contents
' of the table named after that code in dtgRPT, then add, edit, clone or delete configuration
' rows. Loading fills the combo from efass_rptset, and choosing a code fills both grids. Moving
' through dtgRPT narrows DataGrid1 to rows whose cbncode matches column 0 of the current report
' row. Add, Edit and Clone open frmMappingsModify modally, passing the mode in cmbRPT.Tag and the
' s_n key from DataGrid1 column 24 in the form's Tag. Each handler opens and closes its own
' connection from global_cnn_str.
Option Strict Off
Option Explicit On

Public Class frmMappings

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub frmMappings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cnn As New OleDb.OleDbConnection(global_cnn_str)
        ' Resets the shared cur_no_of_breakdown value to 1 each time the form loads.
        cur_no_of_breakdown = 1
        cnn.Open()
        Dim odr As OleDb.OleDbDataReader = execute_reader("select distinct rptcode from efass_rptset order by rptcode", cnn)
        While odr.Read
            ' Null report codes are skipped, so the combo lists only real codes.
            If IsDBNull(odr("rptcode")) = False Then
                cboname.Items.Add(odr("rptcode"))
            End If
        End While
        odr = Nothing
        cnn.Close()
    End Sub

    Private Sub cboname_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboname.SelectedIndexChanged
        Dim con = New OleDb.OleDbConnection(global_cnn_str)
        Dim dtadpt As New OleDb.OleDbDataAdapter
        Dim dtbl As New DataTable
        Dim dtbl2 As New DataTable
        con.Open()
        Dim sel As String = "Select * from efass_config where rpt = ?"
        Try
            dtadpt.SelectCommand = New OleDb.OleDbCommand(sel, con)
            ' OleDb placeholders are positional, so the "?" name is ignored and only the order of
            ' added parameters matters.
            dtadpt.SelectCommand.Parameters.AddWithValue("?", Trim(cboname.Text))
            dtadpt.TableMappings.Add("Table", "data_table2")
            dtadpt.Fill(dtbl)
            Me.DataGrid1.DataSource = dtbl
            Me.DataGrid1.CaptionText = "Configuration for " & Trim(cboname.Text)
            ' The selected code doubles as a table name, so each code listed in efass_rptset needs
            ' a table of that name; otherwise Fill throws and the Catch shows the message.
            sel = "Select * from " & Trim(cboname.Text)
            dtadpt.SelectCommand = New OleDb.OleDbCommand(sel, con)
            dtadpt.TableMappings.Add("RPTTable", "data_table2")
            dtadpt.Fill(dtbl2)
            dtgRPT.DataSource = dtbl2
            dtgRPT.CaptionText = Trim(cboname.Text)
        Catch
            MsgBox("Error pls check the base table if it exist..." & Err.Description)
        Finally
            con.Close()
        End Try
    End Sub

    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
        ' RowNumber is zero-based, so the first row shows as "On row 0".
        StatusBar1.Text = "On row " & DataGrid1.CurrentCell.RowNumber
        ' Clears the parameter boxes so they don't keep values from a previously viewed row.
        txtUsParamCrit.Text = ""
        txtUSParamDesc.Text = ""
    End Sub

    Private Sub dtgRPT_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtgRPT.CurrentCellChanged
        Dim con = New OleDb.OleDbConnection(global_cnn_str)
        Dim dtadpt As New OleDb.OleDbDataAdapter
        Dim dtbl As New DataTable
        con.Open()
        Dim sel As String = "Select * from efass_config where rpt = ? and cbncode = ?"
        Try
            ' Appending "" turns a DBNull cell into an empty string, so a blank cbncode matches
            ' nothing rather than failing.
            Dim cbncode As String = dtgRPT.Item(dtgRPT.CurrentCell.RowNumber, 0) & ""
            dtadpt.SelectCommand = New OleDb.OleDbCommand(sel, con)
            dtadpt.SelectCommand.Parameters.AddWithValue("?", Trim(cboname.Text))
            ' Added after the rpt value to match the placeholder order in the query.
            dtadpt.SelectCommand.Parameters.AddWithValue("?", cbncode)
            dtadpt.TableMappings.Add("RPTTable", "data_table2")
            dtadpt.Fill(dtbl)
            Me.DataGrid1.DataSource = dtbl
        Catch
            MsgBox("Error pls check the base table if it exist..." & Err.Description)
        Finally
            con.Close()
        End Try
    End Sub

    Private Sub btnShowAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowAll.Click
        Dim con = New OleDb.OleDbConnection(global_cnn_str)
        Dim dtadpt As New OleDb.OleDbDataAdapter
        Dim dtbl As New DataTable
        con.Open()
        ' Reloads every configuration row for the report, undoing the cbncode filter applied from
        ' dtgRPT.
        Dim sel As String = "Select * from efass_config where rpt = ?"
        Try
            dtadpt.SelectCommand = New OleDb.OleDbCommand(sel, con)
            dtadpt.SelectCommand.Parameters.AddWithValue("?", Trim(cboname.Text))
            dtadpt.TableMappings.Add("RPTTable", "data_table2")
            dtadpt.Fill(dtbl)
            Me.DataGrid1.DataSource = dtbl
        Catch
            MsgBox("Error pls check the base table if it exist..." & Err.Description)
        Finally
            con.Close()
        End Try
    End Sub

    Private Sub dtgRPT_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtgRPT.GotFocus
        ' Reapplies the filter on focus, because entering the grid does not always change the
        ' current cell.
        dtgRPT_CurrentCellChanged(sender, e)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If MsgBox("Are you sure you want to delete?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Try
                Dim cmdDelete As New OleDb.OleDbCommand
                With cmdDelete
                    .Connection = New OleDb.OleDbConnection(global_cnn_str)
                    .CommandTimeout = 10000
                    .Connection.Open()
                    .CommandText = "Delete from efass_config where s_n = ?"
                    ' Column 24 of DataGrid1 holds the s_n key; Edit and Clone read the same
                    ' column.
                    .Parameters.AddWithValue("?", DataGrid1.Item(DataGrid1.CurrentCell.RowNumber, 24))
                    .ExecuteNonQuery()
                End With
                cmdDelete.Connection.Close()
                ' Rerunning the filter query reloads DataGrid1, so the deleted row no longer
                ' appears.
                dtgRPT_CurrentCellChanged(sender, e)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim frmModi As frmMappingsModify = New frmMappingsModify
        Module1.CurrentForm = frmModi
        frmModi.Owner = Me
        ' An empty Tag together with the "Add" mode means no existing row is being loaded; the
        ' sign defaults to "+".
        frmModi.Tag = ""
        frmModi.cmbRPT.Text = Me.cboname.Text
        frmModi.cmbsigncomp.Text = "+"
        frmModi.cmbRPT.Tag = "Add"
        frmModi.ShowDialog()
    End Sub

    Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEdit.Click
        ' Edit needs a current row to read the key from, so nothing happens while the grid shows
        ' no rows.
        If DataGrid1.VisibleRowCount > 0 Then
            Dim frmModi As frmMappingsModify = New frmMappingsModify
            Module1.CurrentForm = frmModi
            frmModi.Owner = Me
            frmModi.Tag = DataGrid1.Item(DataGrid1.CurrentCell.RowNumber, 24)
            frmModi.cmbRPT.Tag = "Edit"
            frmModi.ShowDialog()
        End If
    End Sub

    Private Sub btnClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClone.Click
        If DataGrid1.VisibleRowCount > 0 Then
            Dim frmModi As frmMappingsModify = New frmMappingsModify
            Module1.CurrentForm = frmModi
            frmModi.Owner = Me
            frmModi.Tag = DataGrid1.Item(DataGrid1.CurrentCell.RowNumber, 24)
            ' Clone passes the same key as Edit; only the mode tag differs.
            frmModi.cmbRPT.Tag = "Clone"
            frmModi.ShowDialog()
        End If
    End Sub

    Private Sub dtgRPT_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles dtgRPT.Navigate

    End Sub

    Private Sub btnViewParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewParam.Click
        Try
            ' Rows whose column 2 starts with "S" show no parameter; an empty value makes
            ' Substring throw, which the Catch below absorbs.
            If DataGrid1.Item(DataGrid1.CurrentCell.RowNumber, 2).ToString.Substring(0, 1) <> "S" Then
                Dim con As OleDb.OleDbConnection
                Dim odr As OleDb.OleDbDataReader
                ' Column 1 gives the usparam name; doubling single quotes keeps the value inside
                ' the SQL string literal.
                Dim sel As Object = "Select * from efass_USParam where usparam = '" & Replace(DataGrid1.Item(DataGrid1.CurrentCell.RowNumber, 1) & "", "'", "''") & "'"
                con = New OleDb.OleDbConnection(global_cnn_str)
                con.Open()
                odr = execute_reader(sel, con)
                ' If several rows match, the boxes end up with the last one whose criteria is not
                ' null.
                While odr.Read
                    If IsDBNull(odr("criteria")) = False Then
                        Me.txtUsParamCrit.Text() = odr("criteria")
                        Me.txtUSParamDesc.Text() = odr("description")
                    End If
                End While
                odr.Close()
                odr = Nothing
                con.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
