' Edits one row of the efass_config mapping table in a dialog. On load it fills the two report
' combos from lookup queries and, when the form's Tag holds an s_n key, copies that row into the
' controls through LoadData. The mode text in cmbRPT.Tag decides what btnSave does: Add and Clone
' insert a new row from the controls, and Edit updates the row whose key is in txtS_N. Both Tag
' values are read during load and save, so they are expected to be set before the form is shown,
' and DialogResult tells the caller whether a save went through.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports System.data
Partial Public Class frmMappingsModify
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Both combos are filled before LoadData runs, so the saved Rpttype and Rpt values land in
    ''' lists that already hold their items. An empty Tag means a new record and leaves the controls
    ''' blank. Any exception here is caught and ignored, so a failed lookup leaves the form open
    ''' with empty lists.
    ''' </summary>
    Private Sub frmMappingsModify_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call LoadCombo(Me.cmbrpttype, "select CODE from EFASS_CODETABLE WHERE CATEGORY ='RPTTYPES'")
            Call LoadCombo(Me.cmbRPT, "select distinct rptcode from efass_rptset order by rptcode")
            If Me.Tag.ToString <> "" Then
                Call LoadData()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Reads the row whose s_n equals the form's Tag and copies each column into its control, using
    ''' only the first row returned. txtS_N is filled only in Edit mode, so in Clone mode the key
    ''' stays empty and the copied values are later saved as a new row. Errors are shown in a
    ''' message box and leave the controls as they were.
    ''' </summary>
    Private Function LoadData()
        Try

            Dim Cmd As New OleDbCommand

            With Cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()

                .CommandText = "select * from efass_config where s_n = ?"
                ' OleDb binds each ? by position, not by name; the name is only a label.
                .Parameters.Add("@s_n", Me.Tag)
                Dim reader As OleDbDataReader = .ExecuteReader
                With reader
                    If .HasRows Then
                        .Read()
                        If Me.cmbRPT.Tag = "Edit" Then 'data retrieval while editing has to be renewed
                            Me.txtS_N.Text = NZ(reader("s_n"), "")
                        End If

                        Me.txtSeqNo.Text = NZ(reader("Seq_No"), "")
                        Me.cmbsigncomp.Text = NZ(reader("SignComp"), "")
                        Me.txtRptCode.Text = NZ(reader("RptCode"), "")
                        Me.cmbrpttype.Text = NZ(reader("Rpttype"), "")
                        Me.cmbRPT.Text = NZ(reader("Rpt"), "")
                        Me.txtFld7.Text = NZ(reader("fld7"), "")
                        Me.txtFld6.Text = NZ(reader("fld6"), "")
                        Me.txtFld5.Text = NZ(reader("fld5"), "")
                        Me.txtFld4.Text = NZ(reader("fld4"), "")
                        Me.txtFld3.Text = NZ(reader("fld3"), "")
                        Me.txtFld2.Text = NZ(reader("fld2"), "")
                        Me.txtFld1.Text = NZ(reader("fld1"), "")
                        Me.txtFld0.Text = NZ(reader("fld0"), "")
                        Me.txtCBNCode.Text = NZ(reader("CBNCode"), "")
                        Me.chkDefField.Checked = NZ(reader("deffield"), "")
                    End If
                End With

                .Connection.Close()

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' btnSave already closes the dialog with OK. Resetting to None when validation fails, the
        ' save is declined or it fails keeps the form open so the user can correct the input.
        DialogResult = DialogResult.OK

        ' ValidateData shows its own message, so this only cancels the close.
        If ValidateData() = False Then
            DialogResult = DialogResult.None
            Exit Sub
        End If

        'check for errors
        Dim key_fields As String
        Dim val_fields As String

        Dim sSQL As String
        If MessageBox.Show("Do you want to save the record?", "ComplianceXML", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

            Try

                Dim Cmd As New OleDbCommand
                With Cmd
                    .Connection = New OleDbConnection(global_cnn_str)
                    .CommandTimeout = 10000
                    .Connection.Open()

                    ' The mode in cmbRPT.Tag picks the statement. For any other value no
                    ' parameters are added and sSQL stays Nothing, so ExecuteNonQuery throws and
                    ' the catch below keeps the dialog open.
                    Select Case Me.cmbRPT.Tag
                        Case "Clone", "Add"
                            'field data
                            key_fields = "seq_no, rptcode, rpttype, signcomp, cbncode, rpt, fld0, fld1, fld2, fld3, fld4, fld5, fld6, fld7"

                            val_fields = "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?"

                            ' Parameters are added in the same order as the columns in key_fields
                            ' because each ? is matched by position. For example, swapping the
                            ' fld0 and fld1 calls would store txtFld1 in fld0. The insert lists
                            ' neither s_n nor deffield, so those columns take whatever the table
                            ' supplies.
                            .Parameters.Add("@seq_no", NZ(Me.txtSeqNo.Text, ""))
                            .Parameters.Add("@rptcode", NZ(Me.txtRptCode.Text, ""))
                            .Parameters.Add("@rpttype", NZ(Me.cmbrpttype.Text, ""))
                            .Parameters.Add("@signcomp", NZ(Me.cmbsigncomp.Text, ""))
                            .Parameters.Add("@cbncode", NZ(Me.txtCBNCode.Text, ""))
                            .Parameters.Add("@rpt", NZ(Me.cmbRPT.Text, ""))
                            .Parameters.Add("@fld0", NZ(Me.txtFld0.Text, ""))
                            .Parameters.Add("@fld1", NZ(Me.txtFld1.Text, ""))
                            .Parameters.Add("@fld2", NZ(Me.txtFld2.Text, ""))
                            .Parameters.Add("@fld3", NZ(Me.txtFld3.Text, ""))
                            .Parameters.Add("@fld4", NZ(Me.txtFld4.Text, ""))
                            .Parameters.Add("@fld5", NZ(Me.txtFld5.Text, ""))
                            .Parameters.Add("@fld6", NZ(Me.txtFld6.Text, ""))
                            .Parameters.Add("@fld7", NZ(Me.txtFld7.Text, ""))

                            sSQL = "Insert into efass_config (" & key_fields & ") values(" & val_fields & ")"

                        Case "Edit"
                            key_fields = "seq_no = ?, rptcode=?, rpttype=?, signcomp=?, cbncode=?, rpt=?, fld0=?, fld1=?, fld2=?, fld3=?, fld4=?, fld5=?, fld6=?, fld7=?, DefField=?"

                            sSQL = "Update efass_config set " & key_fields & " where s_n = ?"
                            .Parameters.Add("@seq_no", NZ(Me.txtSeqNo.Text, ""))
                            .Parameters.Add("@rptcode", NZ(Me.txtRptCode.Text, ""))
                            .Parameters.Add("@rpttype", NZ(Me.cmbrpttype.Text, ""))
                            .Parameters.Add("@signcomp", NZ(Me.cmbsigncomp.Text, ""))
                            .Parameters.Add("@cbncode", NZ(Me.txtCBNCode.Text, ""))
                            .Parameters.Add("@rpt", NZ(Me.cmbRPT.Text, ""))
                            .Parameters.Add("@fld0", NZ(Me.txtFld0.Text, ""))
                            .Parameters.Add("@fld1", NZ(Me.txtFld1.Text, ""))
                            .Parameters.Add("@fld2", NZ(Me.txtFld2.Text, ""))
                            .Parameters.Add("@fld3", NZ(Me.txtFld3.Text, ""))
                            .Parameters.Add("@fld4", NZ(Me.txtFld4.Text, ""))
                            .Parameters.Add("@fld5", NZ(Me.txtFld5.Text, ""))
                            .Parameters.Add("@fld6", NZ(Me.txtFld6.Text, ""))
                            .Parameters.Add("@fld7", NZ(Me.txtFld7.Text, ""))

                            ' DefField is written only on update, as True or False from the
                            ' checkbox.
                            .Parameters.Add("@defField", Convert.ToBoolean(NZ(Me.chkDefField.Checked, "")))
                            ' The key comes last to match the ? in the where clause, after the
                            ' fifteen placeholders in the set list.
                            .Parameters.Add("@s_n", Me.txtS_N.Text)

                    End Select
                    .CommandText = sSQL
                    .ExecuteNonQuery()

                End With
                Cmd.Connection.Close()

            Catch ex As Exception
                MessageBox.Show(ex.Message)
                ' A failed statement keeps the dialog open with the user's input intact.
                DialogResult = DialogResult.None
            End Try
        Else
            DialogResult = DialogResult.None
        End If


    End Sub
    ''' <summary>
    ''' Checks the three fields the save needs, in a fixed order, and stops at the first empty one
    ''' with its message; the other columns may be blank. A value of only spaces passes, since the
    ''' test is exact equality with an empty string.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If Me.txtRptCode.Text = "" Then
            MessageBox.Show("Please enter the selection")
            Return False
        End If
        If Me.cmbrpttype.Text = "" Then
            MessageBox.Show("Please enter the Selection Type")
            Return False
        End If
        If Me.txtCBNCode.Text = "" Then
            MessageBox.Show("Please enter the CBN Code")
            Return False
        End If
        Return True
    End Function
End Class
