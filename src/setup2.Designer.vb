<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class setup2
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
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents CMDCLOSE1 As System.Windows.Forms.Button
    Friend WithEvents CMDSAVE1 As System.Windows.Forms.Button
    Friend WithEvents CMDDELETE1 As System.Windows.Forms.Button
    Friend WithEvents CMDCLEAR1 As System.Windows.Forms.Button
    Friend WithEvents CMDREFRESH1 As System.Windows.Forms.Button
    Friend WithEvents CMDADD1 As System.Windows.Forms.Button
    Friend WithEvents TXTDESC As System.Windows.Forms.TextBox
    Friend WithEvents TXTSETID As System.Windows.Forms.TextBox
    Friend WithEvents CMDCLOSE As System.Windows.Forms.Button
    Friend WithEvents TXTFORMID As System.Windows.Forms.TextBox
    Friend WithEvents TXTDESC2 As System.Windows.Forms.TextBox
    Friend WithEvents TXTTYPEID As System.Windows.Forms.TextBox
    Friend WithEvents CMDSAVE As System.Windows.Forms.Button
    Friend WithEvents CMDDELETE As System.Windows.Forms.Button
    Friend WithEvents CMDCLEAR As System.Windows.Forms.Button
    Friend WithEvents CMDREFRESH As System.Windows.Forms.Button
    Friend WithEvents CMDADD2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(setup2))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.CMDCLOSE1 = New System.Windows.Forms.Button
        Me.CMDSAVE1 = New System.Windows.Forms.Button
        Me.CMDDELETE1 = New System.Windows.Forms.Button
        Me.CMDCLEAR1 = New System.Windows.Forms.Button
        Me.CMDREFRESH1 = New System.Windows.Forms.Button
        Me.CMDADD1 = New System.Windows.Forms.Button
        Me.TXTDESC = New System.Windows.Forms.TextBox
        Me.TXTSETID = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.CMDCLOSE = New System.Windows.Forms.Button
        Me.TXTFORMID = New System.Windows.Forms.TextBox
        Me.TXTDESC2 = New System.Windows.Forms.TextBox
        Me.TXTTYPEID = New System.Windows.Forms.TextBox
        Me.CMDSAVE = New System.Windows.Forms.Button
        Me.CMDDELETE = New System.Windows.Forms.Button
        Me.CMDCLEAR = New System.Windows.Forms.Button
        Me.CMDREFRESH = New System.Windows.Forms.Button
        Me.CMDADD2 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.DataGrid2 = New System.Windows.Forms.DataGrid
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2})
        Me.TabControl1.Location = New System.Drawing.Point(8, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(584, 424)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CMDCLOSE1, Me.CMDSAVE1, Me.CMDDELETE1, Me.CMDCLEAR1, Me.CMDREFRESH1, Me.CMDADD1, Me.TXTDESC, Me.TXTSETID, Me.Label2, Me.Label1, Me.DataGrid1})
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(576, 398)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Define Report Sets"
        '
        'CMDCLOSE1
        '
        Me.CMDCLOSE1.Location = New System.Drawing.Point(496, 104)
        Me.CMDCLOSE1.Name = "CMDCLOSE1"
        Me.CMDCLOSE1.Size = New System.Drawing.Size(72, 32)
        Me.CMDCLOSE1.TabIndex = 10
        Me.CMDCLOSE1.Text = "Close"
        '
        'CMDSAVE1
        '
        Me.CMDSAVE1.Location = New System.Drawing.Point(304, 104)
        Me.CMDSAVE1.Name = "CMDSAVE1"
        Me.CMDSAVE1.Size = New System.Drawing.Size(72, 32)
        Me.CMDSAVE1.TabIndex = 9
        Me.CMDSAVE1.Text = "Save"
        '
        'CMDDELETE1
        '
        Me.CMDDELETE1.Location = New System.Drawing.Point(408, 104)
        Me.CMDDELETE1.Name = "CMDDELETE1"
        Me.CMDDELETE1.Size = New System.Drawing.Size(72, 32)
        Me.CMDDELETE1.TabIndex = 8
        Me.CMDDELETE1.Text = "Delete"
        '
        'CMDCLEAR1
        '
        Me.CMDCLEAR1.Location = New System.Drawing.Point(208, 104)
        Me.CMDCLEAR1.Name = "CMDCLEAR1"
        Me.CMDCLEAR1.Size = New System.Drawing.Size(72, 32)
        Me.CMDCLEAR1.TabIndex = 7
        Me.CMDCLEAR1.Text = "Clear"
        '
        'CMDREFRESH1
        '
        Me.CMDREFRESH1.Location = New System.Drawing.Point(112, 104)
        Me.CMDREFRESH1.Name = "CMDREFRESH1"
        Me.CMDREFRESH1.Size = New System.Drawing.Size(72, 32)
        Me.CMDREFRESH1.TabIndex = 6
        Me.CMDREFRESH1.Text = "Refresh"
        '
        'CMDADD1
        '
        Me.CMDADD1.Location = New System.Drawing.Point(16, 104)
        Me.CMDADD1.Name = "CMDADD1"
        Me.CMDADD1.Size = New System.Drawing.Size(72, 32)
        Me.CMDADD1.TabIndex = 5
        Me.CMDADD1.Text = "Add"
        '
        'TXTDESC
        '
        Me.TXTDESC.Location = New System.Drawing.Point(144, 48)
        Me.TXTDESC.Name = "TXTDESC"
        Me.TXTDESC.Size = New System.Drawing.Size(344, 20)
        Me.TXTDESC.TabIndex = 4
        Me.TXTDESC.Text = ""
        '
        'TXTSETID
        '
        Me.TXTSETID.Location = New System.Drawing.Point(144, 16)
        Me.TXTSETID.Name = "TXTSETID"
        Me.TXTSETID.Size = New System.Drawing.Size(144, 20)
        Me.TXTSETID.TabIndex = 3
        Me.TXTSETID.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Description"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "SetID"
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(8, 152)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(560, 248)
        Me.DataGrid1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.CMDCLOSE, Me.TXTFORMID, Me.TXTDESC2, Me.TXTTYPEID, Me.CMDSAVE, Me.CMDDELETE, Me.CMDCLEAR, Me.CMDREFRESH, Me.CMDADD2, Me.Label5, Me.Label4, Me.Label3, Me.DataGrid2})
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(576, 398)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Define Report Analysis Types"
        '
        'CMDCLOSE
        '
        Me.CMDCLOSE.Location = New System.Drawing.Point(496, 112)
        Me.CMDCLOSE.Name = "CMDCLOSE"
        Me.CMDCLOSE.Size = New System.Drawing.Size(72, 32)
        Me.CMDCLOSE.TabIndex = 18
        Me.CMDCLOSE.Text = "Close"
        '
        'TXTFORMID
        '
        Me.TXTFORMID.Location = New System.Drawing.Point(120, 72)
        Me.TXTFORMID.Name = "TXTFORMID"
        Me.TXTFORMID.Size = New System.Drawing.Size(120, 20)
        Me.TXTFORMID.TabIndex = 17
        Me.TXTFORMID.Text = ""
        '
        'TXTDESC2
        '
        Me.TXTDESC2.Location = New System.Drawing.Point(120, 40)
        Me.TXTDESC2.Name = "TXTDESC2"
        Me.TXTDESC2.Size = New System.Drawing.Size(416, 20)
        Me.TXTDESC2.TabIndex = 16
        Me.TXTDESC2.Text = ""
        '
        'TXTTYPEID
        '
        Me.TXTTYPEID.Location = New System.Drawing.Point(120, 8)
        Me.TXTTYPEID.Name = "TXTTYPEID"
        Me.TXTTYPEID.Size = New System.Drawing.Size(120, 20)
        Me.TXTTYPEID.TabIndex = 15
        Me.TXTTYPEID.Text = ""
        '
        'CMDSAVE
        '
        Me.CMDSAVE.Location = New System.Drawing.Point(259, 111)
        Me.CMDSAVE.Name = "CMDSAVE"
        Me.CMDSAVE.Size = New System.Drawing.Size(72, 32)
        Me.CMDSAVE.TabIndex = 14
        Me.CMDSAVE.Text = "Save"
        '
        'CMDDELETE
        '
        Me.CMDDELETE.Location = New System.Drawing.Point(343, 112)
        Me.CMDDELETE.Name = "CMDDELETE"
        Me.CMDDELETE.Size = New System.Drawing.Size(72, 32)
        Me.CMDDELETE.TabIndex = 13
        Me.CMDDELETE.Text = "Delete"
        '
        'CMDCLEAR
        '
        Me.CMDCLEAR.Location = New System.Drawing.Point(173, 112)
        Me.CMDCLEAR.Name = "CMDCLEAR"
        Me.CMDCLEAR.Size = New System.Drawing.Size(72, 32)
        Me.CMDCLEAR.TabIndex = 12
        Me.CMDCLEAR.Text = "Clear"
        '
        'CMDREFRESH
        '
        Me.CMDREFRESH.Location = New System.Drawing.Point(8, 112)
        Me.CMDREFRESH.Name = "CMDREFRESH"
        Me.CMDREFRESH.Size = New System.Drawing.Size(72, 32)
        Me.CMDREFRESH.TabIndex = 11
        Me.CMDREFRESH.Text = "Refresh"
        '
        'CMDADD2
        '
        Me.CMDADD2.Location = New System.Drawing.Point(88, 112)
        Me.CMDADD2.Name = "CMDADD2"
        Me.CMDADD2.Size = New System.Drawing.Size(72, 32)
        Me.CMDADD2.TabIndex = 10
        Me.CMDADD2.Text = "Add New"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 72)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "FormID"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Description"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "TypeID"
        '
        'DataGrid2
        '
        Me.DataGrid2.DataMember = ""
        Me.DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.Location = New System.Drawing.Point(8, 152)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.Size = New System.Drawing.Size(560, 248)
        Me.DataGrid2.TabIndex = 0
        '
        'setup2
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(592, 446)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "setup2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Define Report Sets"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
