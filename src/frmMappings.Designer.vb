Partial Class frmMappings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents cboname As System.Windows.Forms.ComboBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents dtgRPT As System.Windows.Forms.DataGrid
    Friend WithEvents btnShowAll As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnClone As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents txtUsParamCrit As System.Windows.Forms.TextBox
    Friend WithEvents txtUSParamDesc As System.Windows.Forms.TextBox
    Friend WithEvents btnViewParam As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btnViewAC As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.cboname = New System.Windows.Forms.ComboBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.dtgRPT = New System.Windows.Forms.DataGrid
        Me.btnShowAll = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnClone = New System.Windows.Forms.Button
        Me.btnSearch = New System.Windows.Forms.Button
        Me.txtUsParamCrit = New System.Windows.Forms.TextBox
        Me.txtUSParamDesc = New System.Windows.Forms.TextBox
        Me.btnViewParam = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnViewAC = New System.Windows.Forms.Button
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtgRPT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGrid1
        '
        Me.DataGrid1.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(0, 56)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.Size = New System.Drawing.Size(672, 424)
        Me.DataGrid1.TabIndex = 5
        '
        'cboname
        '
        Me.cboname.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboname.Location = New System.Drawing.Point(16, 24)
        Me.cboname.Name = "cboname"
        Me.cboname.Size = New System.Drawing.Size(136, 21)
        Me.cboname.TabIndex = 0
        '
        'StatusBar1
        '
        Me.StatusBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StatusBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusBar1.Location = New System.Drawing.Point(0, 497)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(952, 22)
        Me.StatusBar1.TabIndex = 11
        '
        'dtgRPT
        '
        Me.dtgRPT.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.dtgRPT.DataMember = ""
        Me.dtgRPT.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dtgRPT.Location = New System.Drawing.Point(8, 56)
        Me.dtgRPT.Name = "dtgRPT"
        Me.dtgRPT.ReadOnly = True
        Me.dtgRPT.Size = New System.Drawing.Size(256, 440)
        Me.dtgRPT.TabIndex = 12
        '
        'btnShowAll
        '
        Me.btnShowAll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShowAll.Location = New System.Drawing.Point(168, 24)
        Me.btnShowAll.Name = "btnShowAll"
        Me.btnShowAll.Size = New System.Drawing.Size(80, 23)
        Me.btnShowAll.TabIndex = 13
        Me.btnShowAll.Text = "Show All"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(592, 24)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Delete"
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnEdit.Location = New System.Drawing.Point(512, 24)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.TabIndex = 15
        Me.BtnEdit.Text = "Edit"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.Location = New System.Drawing.Point(432, 24)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 16
        Me.btnAdd.Text = "Add"
        '
        'btnClone
        '
        Me.btnClone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClone.Location = New System.Drawing.Point(352, 24)
        Me.btnClone.Name = "btnClone"
        Me.btnClone.TabIndex = 17
        Me.btnClone.Text = "Clone"
        '
        'btnSearch
        '
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(8, 24)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.TabIndex = 18
        Me.btnSearch.Text = "Search"
        '
        'txtUsParamCrit
        '
        Me.txtUsParamCrit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUsParamCrit.Location = New System.Drawing.Point(280, 486)
        Me.txtUsParamCrit.Name = "txtUsParamCrit"
        Me.txtUsParamCrit.Size = New System.Drawing.Size(392, 20)
        Me.txtUsParamCrit.TabIndex = 19
        Me.txtUsParamCrit.Text = ""
        '
        'txtUSParamDesc
        '
        Me.txtUSParamDesc.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.txtUSParamDesc.Location = New System.Drawing.Point(112, 486)
        Me.txtUSParamDesc.Name = "txtUSParamDesc"
        Me.txtUSParamDesc.Size = New System.Drawing.Size(160, 20)
        Me.txtUSParamDesc.TabIndex = 20
        Me.txtUSParamDesc.Text = ""
        '
        'btnViewParam
        '
        Me.btnViewParam.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left)
        Me.btnViewParam.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewParam.Location = New System.Drawing.Point(8, 486)
        Me.btnViewParam.Name = "btnViewParam"
        Me.btnViewParam.Size = New System.Drawing.Size(96, 24)
        Me.btnViewParam.TabIndex = 21
        Me.btnViewParam.Text = "View US Param"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cboname)
        Me.Panel1.Controls.Add(Me.btnShowAll)
        Me.Panel1.Controls.Add(Me.dtgRPT)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(264, 518)
        Me.Panel1.TabIndex = 22
        '
        'Splitter1
        '
        Me.Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Splitter1.Location = New System.Drawing.Point(264, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(8, 518)
        Me.Splitter1.TabIndex = 23
        Me.Splitter1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnViewAC)
        Me.Panel2.Controls.Add(Me.btnSearch)
        Me.Panel2.Controls.Add(Me.btnViewParam)
        Me.Panel2.Controls.Add(Me.txtUSParamDesc)
        Me.Panel2.Controls.Add(Me.txtUsParamCrit)
        Me.Panel2.Controls.Add(Me.btnClone)
        Me.Panel2.Controls.Add(Me.btnAdd)
        Me.Panel2.Controls.Add(Me.BtnEdit)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.DataGrid1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(272, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(680, 518)
        Me.Panel2.TabIndex = 24
        '
        'btnViewAC
        '
        Me.btnViewAC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewAC.Location = New System.Drawing.Point(88, 24)
        Me.btnViewAC.Name = "btnViewAC"
        Me.btnViewAC.Size = New System.Drawing.Size(72, 23)
        Me.btnViewAC.TabIndex = 22
        Me.btnViewAC.Text = "View A/Cs"
        '
        'frmMappings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(952, 518)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.Panel1)
        Me.Location = New System.Drawing.Point(8, 64)
        Me.Name = "frmMappings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMappings"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtgRPT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
