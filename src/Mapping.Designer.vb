Partial Public Class mapping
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

	Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Label5 As System.Windows.Forms.Label
	Friend WithEvents Label6 As System.Windows.Forms.Label
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Label8 As System.Windows.Forms.Label
	Friend WithEvents Label9 As System.Windows.Forms.Label
	Friend WithEvents Label10 As System.Windows.Forms.Label
	Friend WithEvents Label11 As System.Windows.Forms.Label
	Friend WithEvents Label12 As System.Windows.Forms.Label
	Friend WithEvents Label13 As System.Windows.Forms.Label
	Friend WithEvents Label14 As System.Windows.Forms.Label
	Friend WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
	Friend WithEvents Label16 As System.Windows.Forms.Label
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents Label17 As System.Windows.Forms.Label
	Friend WithEvents Label18 As System.Windows.Forms.Label
	Friend WithEvents Label19 As System.Windows.Forms.Label
	Friend WithEvents Label20 As System.Windows.Forms.Label
	Friend WithEvents Label21 As System.Windows.Forms.Label
	Friend WithEvents DataGrid2 As System.Windows.Forms.DataGrid
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents TXTFTYPE As System.Windows.Forms.TextBox
	Friend WithEvents CBOSTATUS As System.Windows.Forms.ComboBox
	Friend WithEvents TXTPST As System.Windows.Forms.TextBox
	Friend WithEvents TXTFROW As System.Windows.Forms.TextBox
	Friend WithEvents CHKISFORMULA As System.Windows.Forms.CheckBox
	Friend WithEvents TXTNOOFDECIMAL As System.Windows.Forms.TextBox
	Friend WithEvents TXTVFIELD As System.Windows.Forms.TextBox
	Friend WithEvents TXTVTABLE As System.Windows.Forms.TextBox
	Friend WithEvents CHKSVALIDATE As System.Windows.Forms.CheckBox
	Friend WithEvents TXTDEFAULT As System.Windows.Forms.TextBox
	Friend WithEvents CBOHDS As System.Windows.Forms.ComboBox
	Friend WithEvents TXTDESC As System.Windows.Forms.TextBox
	Friend WithEvents CHKEDITABLE As System.Windows.Forms.CheckBox
	Friend WithEvents CBODTYPE As System.Windows.Forms.ComboBox
	Friend WithEvents TXTFPOS As System.Windows.Forms.TextBox
	Friend WithEvents CBORPTCODE As System.Windows.Forms.ComboBox
	Friend WithEvents TXTSEQNO As System.Windows.Forms.TextBox
	Friend WithEvents CHKEDIT As System.Windows.Forms.CheckBox
	Friend WithEvents TXTROWDESC As System.Windows.Forms.TextBox
	Friend WithEvents TXTROWID As System.Windows.Forms.TextBox
	Friend WithEvents TXTRPTCODE As System.Windows.Forms.TextBox
	Friend WithEvents CMDADDNEW1 As System.Windows.Forms.Button
	Friend WithEvents CMDCLEAR1 As System.Windows.Forms.Button
	Friend WithEvents CMDSAVE1 As System.Windows.Forms.Button
	Friend WithEvents CMDCLOSE1 As System.Windows.Forms.Button
	Friend WithEvents CMDREFRESH1 As System.Windows.Forms.Button
	Friend WithEvents CMDADDNEW As System.Windows.Forms.Button
	Friend WithEvents CMDCLEAR As System.Windows.Forms.Button
	Friend WithEvents CMDSAVE As System.Windows.Forms.Button
	Friend WithEvents CMDCLOSE As System.Windows.Forms.Button
	Friend WithEvents CMDREFRESH As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(mapping))
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.CMDADDNEW1 = New System.Windows.Forms.Button
		Me.CMDCLEAR1 = New System.Windows.Forms.Button
		Me.CMDSAVE1 = New System.Windows.Forms.Button
		Me.CMDCLOSE1 = New System.Windows.Forms.Button
		Me.CMDREFRESH1 = New System.Windows.Forms.Button
		Me.Label16 = New System.Windows.Forms.Label
		Me.TXTFTYPE = New System.Windows.Forms.TextBox
		Me.DataGrid1 = New System.Windows.Forms.DataGrid
		Me.CBOSTATUS = New System.Windows.Forms.ComboBox
		Me.TXTPST = New System.Windows.Forms.TextBox
		Me.Label15 = New System.Windows.Forms.Label
		Me.TXTFROW = New System.Windows.Forms.TextBox
		Me.Label14 = New System.Windows.Forms.Label
		Me.CHKISFORMULA = New System.Windows.Forms.CheckBox
		Me.Label13 = New System.Windows.Forms.Label
		Me.TXTNOOFDECIMAL = New System.Windows.Forms.TextBox
		Me.Label12 = New System.Windows.Forms.Label
		Me.TXTVFIELD = New System.Windows.Forms.TextBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.TXTVTABLE = New System.Windows.Forms.TextBox
		Me.Label10 = New System.Windows.Forms.Label
		Me.CHKSVALIDATE = New System.Windows.Forms.CheckBox
		Me.Label9 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.TXTDEFAULT = New System.Windows.Forms.TextBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.CBOHDS = New System.Windows.Forms.ComboBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.TXTDESC = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.CHKEDITABLE = New System.Windows.Forms.CheckBox
		Me.CBODTYPE = New System.Windows.Forms.ComboBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.TXTFPOS = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.CBORPTCODE = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.CMDADDNEW = New System.Windows.Forms.Button
		Me.CMDCLEAR = New System.Windows.Forms.Button
		Me.CMDSAVE = New System.Windows.Forms.Button
		Me.CMDCLOSE = New System.Windows.Forms.Button
		Me.CMDREFRESH = New System.Windows.Forms.Button
		Me.DataGrid2 = New System.Windows.Forms.DataGrid
		Me.TXTSEQNO = New System.Windows.Forms.TextBox
		Me.CHKEDIT = New System.Windows.Forms.CheckBox
		Me.TXTROWDESC = New System.Windows.Forms.TextBox
		Me.TXTROWID = New System.Windows.Forms.TextBox
		Me.TXTRPTCODE = New System.Windows.Forms.TextBox
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label19 = New System.Windows.Forms.Label
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label17 = New System.Windows.Forms.Label
		Me.Button2 = New System.Windows.Forms.Button
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TabPage2.SuspendLayout()
		Me.Panel1.SuspendLayout()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TabControl1
		'
		Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2})
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(712, 584)
		Me.TabControl1.TabIndex = 0
		'
		'TabPage1
		'
		Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Label16, Me.TXTFTYPE, Me.DataGrid1, Me.CBOSTATUS, Me.TXTPST, Me.Label15, Me.TXTFROW, Me.Label14, Me.CHKISFORMULA, Me.Label13, Me.TXTNOOFDECIMAL, Me.Label12, Me.TXTVFIELD, Me.Label11, Me.TXTVTABLE, Me.Label10, Me.CHKSVALIDATE, Me.Label9, Me.Label8, Me.TXTDEFAULT, Me.Label7, Me.CBOHDS, Me.Label6, Me.TXTDESC, Me.Label5, Me.CHKEDITABLE, Me.CBODTYPE, Me.Label4, Me.Label3, Me.TXTFPOS, Me.Label2, Me.CBORPTCODE, Me.Label1})
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Size = New System.Drawing.Size(704, 558)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "Field Mapping Rules"
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button1, Me.CMDADDNEW1, Me.CMDCLEAR1, Me.CMDSAVE1, Me.CMDCLOSE1, Me.CMDREFRESH1})
		Me.GroupBox1.Location = New System.Drawing.Point(8, 236)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(688, 52)
		Me.GroupBox1.TabIndex = 34
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Control"
		'
		'Button1
		'
		Me.Button1.Location = New System.Drawing.Point(336, 15)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(64, 32)
		Me.Button1.TabIndex = 5
		Me.Button1.Text = "Delete"
		'
		'CMDADDNEW1
		'
		Me.CMDADDNEW1.Location = New System.Drawing.Point(252, 14)
		Me.CMDADDNEW1.Name = "CMDADDNEW1"
		Me.CMDADDNEW1.Size = New System.Drawing.Size(64, 32)
		Me.CMDADDNEW1.TabIndex = 4
		Me.CMDADDNEW1.Text = "Add New"
		'
		'CMDCLEAR1
		'
		Me.CMDCLEAR1.Location = New System.Drawing.Point(167, 14)
		Me.CMDCLEAR1.Name = "CMDCLEAR1"
		Me.CMDCLEAR1.Size = New System.Drawing.Size(64, 32)
		Me.CMDCLEAR1.TabIndex = 3
		Me.CMDCLEAR1.Text = "Clear"
		'
		'CMDSAVE1
		'
		Me.CMDSAVE1.Location = New System.Drawing.Point(87, 14)
		Me.CMDSAVE1.Name = "CMDSAVE1"
		Me.CMDSAVE1.Size = New System.Drawing.Size(64, 32)
		Me.CMDSAVE1.TabIndex = 2
		Me.CMDSAVE1.Text = "Save"
		'
		'CMDCLOSE1
		'
		Me.CMDCLOSE1.Location = New System.Drawing.Point(608, 16)
		Me.CMDCLOSE1.Name = "CMDCLOSE1"
		Me.CMDCLOSE1.Size = New System.Drawing.Size(64, 32)
		Me.CMDCLOSE1.TabIndex = 1
		Me.CMDCLOSE1.Text = "Close"
		'
		'CMDREFRESH1
		'
		Me.CMDREFRESH1.Location = New System.Drawing.Point(8, 14)
		Me.CMDREFRESH1.Name = "CMDREFRESH1"
		Me.CMDREFRESH1.Size = New System.Drawing.Size(64, 32)
		Me.CMDREFRESH1.TabIndex = 0
		Me.CMDREFRESH1.Text = "Refresh"
		'
		'Label16
		'
		Me.Label16.Location = New System.Drawing.Point(560, 133)
		Me.Label16.Name = "Label16"
		Me.Label16.Size = New System.Drawing.Size(79, 16)
		Me.Label16.TabIndex = 33
		Me.Label16.Text = "Formula Type:"
		'
		'TXTFTYPE
		'
		Me.TXTFTYPE.Location = New System.Drawing.Point(638, 129)
		Me.TXTFTYPE.Name = "TXTFTYPE"
		Me.TXTFTYPE.Size = New System.Drawing.Size(56, 20)
		Me.TXTFTYPE.TabIndex = 32
		Me.TXTFTYPE.Text = ""
		'
		'DataGrid1
		'
		Me.DataGrid1.DataMember = ""
		Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.DataGrid1.Location = New System.Drawing.Point(8, 288)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.Size = New System.Drawing.Size(688, 272)
		Me.DataGrid1.TabIndex = 31
		'
		'CBOSTATUS
		'
		Me.CBOSTATUS.Location = New System.Drawing.Point(512, 208)
		Me.CBOSTATUS.Name = "CBOSTATUS"
		Me.CBOSTATUS.Size = New System.Drawing.Size(92, 21)
		Me.CBOSTATUS.TabIndex = 30
		'
		'TXTPST
		'
		Me.TXTPST.Location = New System.Drawing.Point(511, 181)
		Me.TXTPST.Name = "TXTPST"
		Me.TXTPST.Size = New System.Drawing.Size(40, 20)
		Me.TXTPST.TabIndex = 29
		Me.TXTPST.Text = ""
		'
		'Label15
		'
		Me.Label15.Location = New System.Drawing.Point(396, 186)
		Me.Label15.Name = "Label15"
		Me.Label15.Size = New System.Drawing.Size(100, 16)
		Me.Label15.TabIndex = 28
		Me.Label15.Text = "P_S_T Indicator"
		'
		'TXTFROW
		'
		Me.TXTFROW.Location = New System.Drawing.Point(511, 153)
		Me.TXTFROW.Name = "TXTFROW"
		Me.TXTFROW.Size = New System.Drawing.Size(65, 20)
		Me.TXTFROW.TabIndex = 27
		Me.TXTFROW.Text = ""
		'
		'Label14
		'
		Me.Label14.Location = New System.Drawing.Point(396, 157)
		Me.Label14.Name = "Label14"
		Me.Label14.Size = New System.Drawing.Size(76, 16)
		Me.Label14.TabIndex = 26
		Me.Label14.Text = "Formula Row:"
		'
		'CHKISFORMULA
		'
		Me.CHKISFORMULA.Location = New System.Drawing.Point(511, 127)
		Me.CHKISFORMULA.Name = "CHKISFORMULA"
		Me.CHKISFORMULA.Size = New System.Drawing.Size(40, 24)
		Me.CHKISFORMULA.TabIndex = 25
		'
		'Label13
		'
		Me.Label13.Location = New System.Drawing.Point(395, 133)
		Me.Label13.Name = "Label13"
		Me.Label13.Size = New System.Drawing.Size(64, 16)
		Me.Label13.TabIndex = 24
		Me.Label13.Text = "Is Formula"
		'
		'TXTNOOFDECIMAL
		'
		Me.TXTNOOFDECIMAL.Location = New System.Drawing.Point(510, 103)
		Me.TXTNOOFDECIMAL.Name = "TXTNOOFDECIMAL"
		Me.TXTNOOFDECIMAL.Size = New System.Drawing.Size(108, 20)
		Me.TXTNOOFDECIMAL.TabIndex = 23
		Me.TXTNOOFDECIMAL.Text = ""
		'
		'Label12
		'
		Me.Label12.Location = New System.Drawing.Point(395, 107)
		Me.Label12.Name = "Label12"
		Me.Label12.Size = New System.Drawing.Size(88, 16)
		Me.Label12.TabIndex = 22
		Me.Label12.Text = "No Of Decimals"
		'
		'TXTVFIELD
		'
		Me.TXTVFIELD.Location = New System.Drawing.Point(509, 74)
		Me.TXTVFIELD.Name = "TXTVFIELD"
		Me.TXTVFIELD.Size = New System.Drawing.Size(108, 20)
		Me.TXTVFIELD.TabIndex = 21
		Me.TXTVFIELD.Text = ""
		'
		'Label11
		'
		Me.Label11.Location = New System.Drawing.Point(394, 79)
		Me.Label11.Name = "Label11"
		Me.Label11.Size = New System.Drawing.Size(88, 16)
		Me.Label11.TabIndex = 20
		Me.Label11.Text = "Validation Field"
		'
		'TXTVTABLE
		'
		Me.TXTVTABLE.Location = New System.Drawing.Point(510, 43)
		Me.TXTVTABLE.Name = "TXTVTABLE"
		Me.TXTVTABLE.Size = New System.Drawing.Size(108, 20)
		Me.TXTVTABLE.TabIndex = 19
		Me.TXTVTABLE.Text = ""
		'
		'Label10
		'
		Me.Label10.Location = New System.Drawing.Point(395, 46)
		Me.Label10.Name = "Label10"
		Me.Label10.Size = New System.Drawing.Size(88, 16)
		Me.Label10.TabIndex = 18
		Me.Label10.Text = "Validation Table"
		'
		'CHKSVALIDATE
		'
		Me.CHKSVALIDATE.Location = New System.Drawing.Point(512, 11)
		Me.CHKSVALIDATE.Name = "CHKSVALIDATE"
		Me.CHKSVALIDATE.Size = New System.Drawing.Size(40, 24)
		Me.CHKSVALIDATE.TabIndex = 17
		'
		'Label9
		'
		Me.Label9.Location = New System.Drawing.Point(392, 16)
		Me.Label9.Name = "Label9"
		Me.Label9.Size = New System.Drawing.Size(88, 16)
		Me.Label9.TabIndex = 16
		Me.Label9.Text = "Should Validate:"
		'
		'Label8
		'
		Me.Label8.Location = New System.Drawing.Point(392, 208)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(68, 16)
		Me.Label8.TabIndex = 15
		Me.Label8.Text = "Status:"
		'
		'TXTDEFAULT
		'
		Me.TXTDEFAULT.Location = New System.Drawing.Point(132, 206)
		Me.TXTDEFAULT.Name = "TXTDEFAULT"
		Me.TXTDEFAULT.Size = New System.Drawing.Size(176, 20)
		Me.TXTDEFAULT.TabIndex = 14
		Me.TXTDEFAULT.Text = ""
		'
		'Label7
		'
		Me.Label7.Location = New System.Drawing.Point(20, 208)
		Me.Label7.Name = "Label7"
		Me.Label7.Size = New System.Drawing.Size(68, 16)
		Me.Label7.TabIndex = 13
		Me.Label7.Text = "Default Text:"
		'
		'CBOHDS
		'
		Me.CBOHDS.Location = New System.Drawing.Point(134, 172)
		Me.CBOHDS.Name = "CBOHDS"
		Me.CBOHDS.Size = New System.Drawing.Size(92, 21)
		Me.CBOHDS.TabIndex = 12
		'
		'Label6
		'
		Me.Label6.Location = New System.Drawing.Point(18, 176)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(120, 16)
		Me.Label6.TabIndex = 11
		Me.Label6.Text = "Header_Detail_Screen"
		'
		'TXTDESC
		'
		Me.TXTDESC.Location = New System.Drawing.Point(134, 143)
		Me.TXTDESC.Name = "TXTDESC"
		Me.TXTDESC.Size = New System.Drawing.Size(176, 20)
		Me.TXTDESC.TabIndex = 10
		Me.TXTDESC.Text = ""
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(17, 144)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(64, 16)
		Me.Label5.TabIndex = 9
		Me.Label5.Text = "Description:"
		'
		'CHKEDITABLE
		'
		Me.CHKEDITABLE.Location = New System.Drawing.Point(136, 112)
		Me.CHKEDITABLE.Name = "CHKEDITABLE"
		Me.CHKEDITABLE.Size = New System.Drawing.Size(40, 24)
		Me.CHKEDITABLE.TabIndex = 8
		'
		'CBODTYPE
		'
		Me.CBODTYPE.Location = New System.Drawing.Point(134, 81)
		Me.CBODTYPE.Name = "CBODTYPE"
		Me.CBODTYPE.Size = New System.Drawing.Size(92, 21)
		Me.CBODTYPE.TabIndex = 7
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(16, 112)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(64, 16)
		Me.Label4.TabIndex = 6
		Me.Label4.Text = "Editable:"
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(16, 80)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(64, 16)
		Me.Label3.TabIndex = 4
		Me.Label3.Text = "Data Type:"
		'
		'TXTFPOS
		'
		Me.TXTFPOS.Location = New System.Drawing.Point(134, 48)
		Me.TXTFPOS.Name = "TXTFPOS"
		Me.TXTFPOS.Size = New System.Drawing.Size(48, 20)
		Me.TXTFPOS.TabIndex = 3
		Me.TXTFPOS.Text = ""
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(16, 48)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(88, 16)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Field Position:"
		'
		'CBORPTCODE
		'
		Me.CBORPTCODE.Location = New System.Drawing.Point(135, 11)
		Me.CBORPTCODE.Name = "CBORPTCODE"
		Me.CBORPTCODE.Size = New System.Drawing.Size(96, 21)
		Me.CBORPTCODE.TabIndex = 1
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(72, 16)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Report Code"
		'
		'TabPage2
		'
		Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel1, Me.DataGrid2, Me.TXTSEQNO, Me.CHKEDIT, Me.TXTROWDESC, Me.TXTROWID, Me.TXTRPTCODE, Me.Label21, Me.Label20, Me.Label19, Me.Label18, Me.Label17})
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Size = New System.Drawing.Size(704, 558)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = " Row Mappings"
		'
		'Panel1
		'
		Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button2, Me.CMDADDNEW, Me.CMDCLEAR, Me.CMDSAVE, Me.CMDCLOSE, Me.CMDREFRESH})
		Me.Panel1.Location = New System.Drawing.Point(8, 136)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(688, 48)
		Me.Panel1.TabIndex = 11
		Me.Panel1.Tag = ""
		'
		'CMDADDNEW
		'
		Me.CMDADDNEW.Location = New System.Drawing.Point(256, 9)
		Me.CMDADDNEW.Name = "CMDADDNEW"
		Me.CMDADDNEW.Size = New System.Drawing.Size(64, 32)
		Me.CMDADDNEW.TabIndex = 9
		Me.CMDADDNEW.Text = "Add New"
		'
		'CMDCLEAR
		'
		Me.CMDCLEAR.Location = New System.Drawing.Point(174, 8)
		Me.CMDCLEAR.Name = "CMDCLEAR"
		Me.CMDCLEAR.Size = New System.Drawing.Size(64, 32)
		Me.CMDCLEAR.TabIndex = 8
		Me.CMDCLEAR.Text = "Clear"
		'
		'CMDSAVE
		'
		Me.CMDSAVE.Location = New System.Drawing.Point(92, 9)
		Me.CMDSAVE.Name = "CMDSAVE"
		Me.CMDSAVE.Size = New System.Drawing.Size(64, 32)
		Me.CMDSAVE.TabIndex = 7
		Me.CMDSAVE.Text = "Save"
		'
		'CMDCLOSE
		'
		Me.CMDCLOSE.Location = New System.Drawing.Point(612, 9)
		Me.CMDCLOSE.Name = "CMDCLOSE"
		Me.CMDCLOSE.Size = New System.Drawing.Size(64, 32)
		Me.CMDCLOSE.TabIndex = 6
		Me.CMDCLOSE.Text = "Close"
		'
		'CMDREFRESH
		'
		Me.CMDREFRESH.Location = New System.Drawing.Point(13, 8)
		Me.CMDREFRESH.Name = "CMDREFRESH"
		Me.CMDREFRESH.Size = New System.Drawing.Size(64, 32)
		Me.CMDREFRESH.TabIndex = 5
		Me.CMDREFRESH.Text = "Refresh"
		'
		'DataGrid2
		'
		Me.DataGrid2.DataMember = ""
		Me.DataGrid2.HeaderForeColor = System.Drawing.SystemColors.ControlText
		Me.DataGrid2.Location = New System.Drawing.Point(8, 192)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.Size = New System.Drawing.Size(688, 360)
		Me.DataGrid2.TabIndex = 10
		'
		'TXTSEQNO
		'
		Me.TXTSEQNO.Location = New System.Drawing.Point(111, 111)
		Me.TXTSEQNO.Name = "TXTSEQNO"
		Me.TXTSEQNO.Size = New System.Drawing.Size(64, 20)
		Me.TXTSEQNO.TabIndex = 9
		Me.TXTSEQNO.Text = ""
		'
		'CHKEDIT
		'
		Me.CHKEDIT.Location = New System.Drawing.Point(112, 90)
		Me.CHKEDIT.Name = "CHKEDIT"
		Me.CHKEDIT.Size = New System.Drawing.Size(24, 14)
		Me.CHKEDIT.TabIndex = 8
		'
		'TXTROWDESC
		'
		Me.TXTROWDESC.Location = New System.Drawing.Point(112, 64)
		Me.TXTROWDESC.Name = "TXTROWDESC"
		Me.TXTROWDESC.Size = New System.Drawing.Size(208, 20)
		Me.TXTROWDESC.TabIndex = 7
		Me.TXTROWDESC.Text = ""
		'
		'TXTROWID
		'
		Me.TXTROWID.Location = New System.Drawing.Point(112, 40)
		Me.TXTROWID.Name = "TXTROWID"
		Me.TXTROWID.Size = New System.Drawing.Size(64, 20)
		Me.TXTROWID.TabIndex = 6
		Me.TXTROWID.Text = ""
		'
		'TXTRPTCODE
		'
		Me.TXTRPTCODE.Location = New System.Drawing.Point(113, 13)
		Me.TXTRPTCODE.Name = "TXTRPTCODE"
		Me.TXTRPTCODE.Size = New System.Drawing.Size(64, 20)
		Me.TXTRPTCODE.TabIndex = 5
		Me.TXTRPTCODE.Text = ""
		'
		'Label21
		'
		Me.Label21.AutoSize = True
		Me.Label21.Location = New System.Drawing.Point(11, 114)
		Me.Label21.Name = "Label21"
		Me.Label21.Size = New System.Drawing.Size(45, 13)
		Me.Label21.TabIndex = 4
		Me.Label21.Text = "Seq No:"
		'
		'Label20
		'
		Me.Label20.AutoSize = True
		Me.Label20.Location = New System.Drawing.Point(10, 90)
		Me.Label20.Name = "Label20"
		Me.Label20.Size = New System.Drawing.Size(48, 13)
		Me.Label20.TabIndex = 3
		Me.Label20.Text = "Editable:"
		'
		'Label19
		'
		Me.Label19.AutoSize = True
		Me.Label19.Location = New System.Drawing.Point(9, 66)
		Me.Label19.Name = "Label19"
		Me.Label19.Size = New System.Drawing.Size(90, 13)
		Me.Label19.TabIndex = 2
		Me.Label19.Text = "Row Description:"
		'
		'Label18
		'
		Me.Label18.AutoSize = True
		Me.Label18.Location = New System.Drawing.Point(9, 43)
		Me.Label18.Name = "Label18"
		Me.Label18.Size = New System.Drawing.Size(44, 13)
		Me.Label18.TabIndex = 1
		Me.Label18.Text = "Row ID:"
		'
		'Label17
		'
		Me.Label17.AutoSize = True
		Me.Label17.Location = New System.Drawing.Point(8, 16)
		Me.Label17.Name = "Label17"
		Me.Label17.Size = New System.Drawing.Size(71, 13)
		Me.Label17.TabIndex = 0
		Me.Label17.Text = "Report Code:"
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(342, 10)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(64, 32)
		Me.Button2.TabIndex = 10
		Me.Button2.Text = "Delete"
		'
		'mapping
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(712, 606)
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1})
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "mapping"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Mapping"
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.GroupBox1.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TabPage2.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

End Class
