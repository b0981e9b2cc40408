<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmMappingsModify
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.txtS_N = New System.Windows.Forms.TextBox
        Me.chkDefField = New System.Windows.Forms.CheckBox
        Me.txtFld6 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.txtFld5 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtFld4 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtFld3 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtFld2 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtFld1 = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtFld0 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtCBNCode = New System.Windows.Forms.TextBox
        Me.txtRptCode = New System.Windows.Forms.TextBox
        Me.txtSeqNo = New System.Windows.Forms.TextBox
        Me.txtFld7 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.cmbrpttype = New System.Windows.Forms.ComboBox
        Me.cmbsigncomp = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbRPT = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(672, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 54
        Me.btnCancel.Text = "Cancel"
        '
        'btnSave
        '
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.Location = New System.Drawing.Point(592, 336)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 53
        Me.btnSave.Text = "Save"
        '
        'txtS_N
        '
        Me.txtS_N.Location = New System.Drawing.Point(588, 312)
        Me.txtS_N.Name = "txtS_N"
        Me.txtS_N.ReadOnly = True
        Me.txtS_N.Size = New System.Drawing.Size(36, 20)
        Me.txtS_N.TabIndex = 52
        Me.txtS_N.Text = ""
        '
        'chkDefField
        '
        Me.chkDefField.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDefField.Location = New System.Drawing.Point(736, 24)
        Me.chkDefField.Name = "chkDefField"
        Me.chkDefField.TabIndex = 51
        Me.chkDefField.Text = "Default Field"
        '
        'txtFld6
        '
        Me.txtFld6.Location = New System.Drawing.Point(588, 192)
        Me.txtFld6.Multiline = True
        Me.txtFld6.Name = "txtFld6"
        Me.txtFld6.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld6.Size = New System.Drawing.Size(272, 56)
        Me.txtFld6.TabIndex = 50
        Me.txtFld6.Text = ""
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(500, 200)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 23)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Field6"
        '
        'txtFld5
        '
        Me.txtFld5.Location = New System.Drawing.Point(588, 136)
        Me.txtFld5.Multiline = True
        Me.txtFld5.Name = "txtFld5"
        Me.txtFld5.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld5.Size = New System.Drawing.Size(272, 56)
        Me.txtFld5.TabIndex = 46
        Me.txtFld5.Text = ""
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(500, 144)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 23)
        Me.Label12.TabIndex = 45
        Me.Label12.Text = "Field5"
        '
        'txtFld4
        '
        Me.txtFld4.Location = New System.Drawing.Point(588, 80)
        Me.txtFld4.Multiline = True
        Me.txtFld4.Name = "txtFld4"
        Me.txtFld4.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld4.Size = New System.Drawing.Size(272, 56)
        Me.txtFld4.TabIndex = 44
        Me.txtFld4.Text = ""
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(500, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 23)
        Me.Label11.TabIndex = 43
        Me.Label11.Text = "Field4"
        '
        'txtFld3
        '
        Me.txtFld3.Location = New System.Drawing.Point(112, 296)
        Me.txtFld3.Multiline = True
        Me.txtFld3.Name = "txtFld3"
        Me.txtFld3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld3.Size = New System.Drawing.Size(272, 56)
        Me.txtFld3.TabIndex = 42
        Me.txtFld3.Text = ""
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 304)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 23)
        Me.Label10.TabIndex = 41
        Me.Label10.Text = "Field3"
        '
        'txtFld2
        '
        Me.txtFld2.Location = New System.Drawing.Point(112, 240)
        Me.txtFld2.Multiline = True
        Me.txtFld2.Name = "txtFld2"
        Me.txtFld2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld2.Size = New System.Drawing.Size(272, 56)
        Me.txtFld2.TabIndex = 40
        Me.txtFld2.Text = ""
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 248)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(80, 23)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Field2"
        '
        'txtFld1
        '
        Me.txtFld1.Location = New System.Drawing.Point(112, 184)
        Me.txtFld1.Multiline = True
        Me.txtFld1.Name = "txtFld1"
        Me.txtFld1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld1.Size = New System.Drawing.Size(272, 56)
        Me.txtFld1.TabIndex = 38
        Me.txtFld1.Text = ""
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 192)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 23)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Field1"
        '
        'txtFld0
        '
        Me.txtFld0.Location = New System.Drawing.Point(112, 128)
        Me.txtFld0.Multiline = True
        Me.txtFld0.Name = "txtFld0"
        Me.txtFld0.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld0.Size = New System.Drawing.Size(272, 56)
        Me.txtFld0.TabIndex = 36
        Me.txtFld0.Text = ""
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 23)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Field0"
        '
        'txtCBNCode
        '
        Me.txtCBNCode.Location = New System.Drawing.Point(640, 24)
        Me.txtCBNCode.Name = "txtCBNCode"
        Me.txtCBNCode.Size = New System.Drawing.Size(72, 20)
        Me.txtCBNCode.TabIndex = 33
        Me.txtCBNCode.Text = ""
        '
        'txtRptCode
        '
        Me.txtRptCode.Location = New System.Drawing.Point(112, 72)
        Me.txtRptCode.Multiline = True
        Me.txtRptCode.Name = "txtRptCode"
        Me.txtRptCode.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtRptCode.Size = New System.Drawing.Size(272, 56)
        Me.txtRptCode.TabIndex = 31
        Me.txtRptCode.Text = ""
        '
        'txtSeqNo
        '
        Me.txtSeqNo.Location = New System.Drawing.Point(344, 24)
        Me.txtSeqNo.Name = "txtSeqNo"
        Me.txtSeqNo.Size = New System.Drawing.Size(32, 20)
        Me.txtSeqNo.TabIndex = 30
        Me.txtSeqNo.Text = "10"
        '
        'txtFld7
        '
        Me.txtFld7.Location = New System.Drawing.Point(588, 248)
        Me.txtFld7.Multiline = True
        Me.txtFld7.Name = "txtFld7"
        Me.txtFld7.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtFld7.Size = New System.Drawing.Size(272, 56)
        Me.txtFld7.TabIndex = 49
        Me.txtFld7.Text = ""
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(500, 256)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(80, 23)
        Me.Label14.TabIndex = 47
        Me.Label14.Text = "Field7"
        '
        'cmbrpttype
        '
        Me.cmbrpttype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbrpttype.Location = New System.Drawing.Point(128, 48)
        Me.cmbrpttype.Name = "cmbrpttype"
        Me.cmbrpttype.Size = New System.Drawing.Size(56, 21)
        Me.cmbrpttype.TabIndex = 55
        '
        'cmbsigncomp
        '
        Me.cmbsigncomp.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbsigncomp.Items.AddRange(New Object() {"+", "-"})
        Me.cmbsigncomp.Location = New System.Drawing.Point(472, 24)
        Me.cmbsigncomp.Name = "cmbsigncomp"
        Me.cmbsigncomp.Size = New System.Drawing.Size(56, 21)
        Me.cmbsigncomp.TabIndex = 56
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(288, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "Seq No"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "Selection Type"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "Selection"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(424, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 16)
        Me.Label4.TabIndex = 60
        Me.Label4.Text = "Sign"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(560, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "CBN Code"
        '
        'cmbRPT
        '
        Me.cmbRPT.Location = New System.Drawing.Point(88, 24)
        Me.cmbRPT.Name = "cmbRPT"
        Me.cmbRPT.Size = New System.Drawing.Size(96, 21)
        Me.cmbRPT.TabIndex = 62
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 63
        Me.Label6.Text = "Report"
        '
        'frmMappingsModify
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(882, 384)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmbRPT)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbsigncomp)
        Me.Controls.Add(Me.cmbrpttype)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.txtS_N)
        Me.Controls.Add(Me.chkDefField)
        Me.Controls.Add(Me.txtFld6)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.txtFld5)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtFld4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtFld3)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtFld2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtFld1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtFld0)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtCBNCode)
        Me.Controls.Add(Me.txtRptCode)
        Me.Controls.Add(Me.txtSeqNo)
        Me.Controls.Add(Me.txtFld7)
        Me.Controls.Add(Me.Label14)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmMappingsModify"
        Me.Text = "frmMappingsModify"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtS_N As System.Windows.Forms.TextBox
    Friend WithEvents chkDefField As System.Windows.Forms.CheckBox
    Friend WithEvents txtFld6 As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtFld5 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtFld4 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtFld3 As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtFld2 As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFld1 As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtFld0 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtCBNCode As System.Windows.Forms.TextBox
    Friend WithEvents txtRptCode As System.Windows.Forms.TextBox
    Friend WithEvents txtSeqNo As System.Windows.Forms.TextBox
    Friend WithEvents txtFld7 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmbsigncomp As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmbRPT As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cmbrpttype As System.Windows.Forms.ComboBox
End Class
