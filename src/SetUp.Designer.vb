Imports System.Data.OleDb
Partial Public Class SetUp
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblsetid As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtnoofdetails As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtnoofheaders As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TXTSQLQUERY As System.Windows.Forms.TextBox
    Friend WithEvents TXTCODE As System.Windows.Forms.TextBox
    Friend WithEvents TXTRPTDESC As System.Windows.Forms.TextBox
    Friend WithEvents TXTSCHEMA As System.Windows.Forms.TextBox
    Friend WithEvents TXTRSB As System.Windows.Forms.TextBox
    Friend WithEvents TXTMO As System.Windows.Forms.TextBox
    Friend WithEvents TXTEXTSOURCE As System.Windows.Forms.TextBox
    Friend WithEvents TXTDATASOURCE As System.Windows.Forms.TextBox
    Friend WithEvents TXTDATABASE As System.Windows.Forms.TextBox
    Friend WithEvents TXTUSERID As System.Windows.Forms.TextBox
    Friend WithEvents TXTPASSWORD As System.Windows.Forms.TextBox
    Friend WithEvents TXTRPTTYPE As System.Windows.Forms.TextBox
    Friend WithEvents CBOSETID As System.Windows.Forms.ComboBox
    Friend WithEvents TXTPROMPTHEADER As System.Windows.Forms.TextBox
    Friend WithEvents TXTSCREEN1 As System.Windows.Forms.TextBox
    Friend WithEvents TXTSCREEN2 As System.Windows.Forms.TextBox
    Friend WithEvents TXTROWMAJOR As System.Windows.Forms.TextBox
    Friend WithEvents TXTPRYTABLE As System.Windows.Forms.TextBox
    Friend WithEvents TXTSECTABLE As System.Windows.Forms.TextBox
    Friend WithEvents TXTTERTABLE As System.Windows.Forms.TextBox
    Friend WithEvents TXTHISTTABLE As System.Windows.Forms.TextBox
    Friend WithEvents TXTPRYPTR As System.Windows.Forms.TextBox
    Friend WithEvents TXTSECPTR As System.Windows.Forms.TextBox
    Friend WithEvents TXTTERPTR As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SetUp))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TXTSQLQUERY = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TXTCODE = New System.Windows.Forms.TextBox()
        Me.TXTRPTDESC = New System.Windows.Forms.TextBox()
        Me.TXTSCHEMA = New System.Windows.Forms.TextBox()
        Me.TXTRSB = New System.Windows.Forms.TextBox()
        Me.TXTMO = New System.Windows.Forms.TextBox()
        Me.TXTEXTSOURCE = New System.Windows.Forms.TextBox()
        Me.TXTDATASOURCE = New System.Windows.Forms.TextBox()
        Me.TXTDATABASE = New System.Windows.Forms.TextBox()
        Me.TXTUSERID = New System.Windows.Forms.TextBox()
        Me.TXTPASSWORD = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TXTRPTTYPE = New System.Windows.Forms.TextBox()
        Me.CBOSETID = New System.Windows.Forms.ComboBox()
        Me.lblsetid = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtnoofdetails = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtnoofheaders = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TXTPROMPTHEADER = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TXTSCREEN1 = New System.Windows.Forms.TextBox()
        Me.TXTSCREEN2 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TXTROWMAJOR = New System.Windows.Forms.TextBox()
        Me.TXTPRYTABLE = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TXTSECTABLE = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TXTTERTABLE = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TXTHISTTABLE = New System.Windows.Forms.TextBox()
        Me.TXTPRYPTR = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TXTSECPTR = New System.Windows.Forms.TextBox()
        Me.TXTTERPTR = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.Button5, Me.Button4, Me.Button3, Me.Button2, Me.Button1})
        Me.GroupBox1.Location = New System.Drawing.Point(0, 296)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(816, 56)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Control"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(296, 16)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(72, 32)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "Add New"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(208, 16)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 32)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "Clear"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(736, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 32)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "Close"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(104, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 32)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Save"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 32)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Refresh"
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(0, 360)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(816, 304)
        Me.DataGrid1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Report Code:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Report Desc:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Schema"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 85)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(27, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "RSB"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(11, 111)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "MO"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 136)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "SetID"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(384, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "External Source:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(384, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 13)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "DataSource"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(384, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(39, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "UserID"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(384, 96)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(54, 13)
        Me.Label11.TabIndex = 13
        Me.Label11.Text = "Password"
        '
        'TXTSQLQUERY
        '
        Me.TXTSQLQUERY.Location = New System.Drawing.Point(480, 120)
        Me.TXTSQLQUERY.Multiline = True
        Me.TXTSQLQUERY.Name = "TXTSQLQUERY"
        Me.TXTSQLQUERY.Size = New System.Drawing.Size(304, 48)
        Me.TXTSQLQUERY.TabIndex = 14
        Me.TXTSQLQUERY.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(384, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "SQL Query"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(384, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Database"
        '
        'TXTCODE
        '
        Me.TXTCODE.Location = New System.Drawing.Point(91, 6)
        Me.TXTCODE.Name = "TXTCODE"
        Me.TXTCODE.Size = New System.Drawing.Size(80, 20)
        Me.TXTCODE.TabIndex = 17
        Me.TXTCODE.Text = ""
        '
        'TXTRPTDESC
        '
        Me.TXTRPTDESC.Location = New System.Drawing.Point(91, 32)
        Me.TXTRPTDESC.Name = "TXTRPTDESC"
        Me.TXTRPTDESC.Size = New System.Drawing.Size(264, 20)
        Me.TXTRPTDESC.TabIndex = 18
        Me.TXTRPTDESC.Text = ""
        '
        'TXTSCHEMA
        '
        Me.TXTSCHEMA.Location = New System.Drawing.Point(90, 56)
        Me.TXTSCHEMA.Name = "TXTSCHEMA"
        Me.TXTSCHEMA.Size = New System.Drawing.Size(184, 20)
        Me.TXTSCHEMA.TabIndex = 19
        Me.TXTSCHEMA.Text = ""
        '
        'TXTRSB
        '
        Me.TXTRSB.Location = New System.Drawing.Point(90, 80)
        Me.TXTRSB.Name = "TXTRSB"
        Me.TXTRSB.Size = New System.Drawing.Size(40, 20)
        Me.TXTRSB.TabIndex = 20
        Me.TXTRSB.Text = ""
        '
        'TXTMO
        '
        Me.TXTMO.Location = New System.Drawing.Point(92, 104)
        Me.TXTMO.Name = "TXTMO"
        Me.TXTMO.Size = New System.Drawing.Size(40, 20)
        Me.TXTMO.TabIndex = 21
        Me.TXTMO.Text = ""
        '
        'TXTEXTSOURCE
        '
        Me.TXTEXTSOURCE.Location = New System.Drawing.Point(480, 0)
        Me.TXTEXTSOURCE.Name = "TXTEXTSOURCE"
        Me.TXTEXTSOURCE.Size = New System.Drawing.Size(120, 20)
        Me.TXTEXTSOURCE.TabIndex = 23
        Me.TXTEXTSOURCE.Text = ""
        '
        'TXTDATASOURCE
        '
        Me.TXTDATASOURCE.Location = New System.Drawing.Point(480, 24)
        Me.TXTDATASOURCE.Name = "TXTDATASOURCE"
        Me.TXTDATASOURCE.Size = New System.Drawing.Size(120, 20)
        Me.TXTDATASOURCE.TabIndex = 24
        Me.TXTDATASOURCE.Text = ""
        '
        'TXTDATABASE
        '
        Me.TXTDATABASE.Location = New System.Drawing.Point(480, 48)
        Me.TXTDATABASE.Name = "TXTDATABASE"
        Me.TXTDATABASE.Size = New System.Drawing.Size(120, 20)
        Me.TXTDATABASE.TabIndex = 25
        Me.TXTDATABASE.Text = ""
        '
        'TXTUSERID
        '
        Me.TXTUSERID.Location = New System.Drawing.Point(480, 72)
        Me.TXTUSERID.Name = "TXTUSERID"
        Me.TXTUSERID.Size = New System.Drawing.Size(120, 20)
        Me.TXTUSERID.TabIndex = 26
        Me.TXTUSERID.Text = ""
        '
        'TXTPASSWORD
        '
        Me.TXTPASSWORD.Location = New System.Drawing.Point(480, 96)
        Me.TXTPASSWORD.Name = "TXTPASSWORD"
        Me.TXTPASSWORD.Size = New System.Drawing.Size(120, 20)
        Me.TXTPASSWORD.TabIndex = 27
        Me.TXTPASSWORD.Text = ""
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 160)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(70, 13)
        Me.Label13.TabIndex = 28
        Me.Label13.Text = "Report Type:"
        '
        'TXTRPTTYPE
        '
        Me.TXTRPTTYPE.Location = New System.Drawing.Point(90, 160)
        Me.TXTRPTTYPE.Name = "TXTRPTTYPE"
        Me.TXTRPTTYPE.Size = New System.Drawing.Size(120, 20)
        Me.TXTRPTTYPE.TabIndex = 29
        Me.TXTRPTTYPE.Text = ""
        '
        'CBOSETID
        '
        Me.CBOSETID.Location = New System.Drawing.Point(90, 131)
        Me.CBOSETID.Name = "CBOSETID"
        Me.CBOSETID.Size = New System.Drawing.Size(112, 21)
        Me.CBOSETID.TabIndex = 30
        '
        'lblsetid
        '
        Me.lblsetid.AutoSize = True
        Me.lblsetid.Location = New System.Drawing.Point(208, 136)
        Me.lblsetid.Name = "lblsetid"
        Me.lblsetid.Size = New System.Drawing.Size(8, 13)
        Me.lblsetid.TabIndex = 31
        Me.lblsetid.Text = "-"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(7, 191)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(65, 16)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "NoOfDetails"
        '
        'txtnoofdetails
        '
        Me.txtnoofdetails.Location = New System.Drawing.Point(89, 185)
        Me.txtnoofdetails.Name = "txtnoofdetails"
        Me.txtnoofdetails.Size = New System.Drawing.Size(56, 20)
        Me.txtnoofdetails.TabIndex = 33
        Me.txtnoofdetails.Text = ""
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(6, 212)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(74, 16)
        Me.Label15.TabIndex = 34
        Me.Label15.Text = "NoOfHeaders"
        '
        'txtnoofheaders
        '
        Me.txtnoofheaders.Location = New System.Drawing.Point(89, 209)
        Me.txtnoofheaders.Name = "txtnoofheaders"
        Me.txtnoofheaders.Size = New System.Drawing.Size(56, 20)
        Me.txtnoofheaders.TabIndex = 35
        Me.txtnoofheaders.Text = ""
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(160, 208)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 16)
        Me.Label16.TabIndex = 36
        Me.Label16.Text = "NoOfPromptHeader"
        '
        'TXTPROMPTHEADER
        '
        Me.TXTPROMPTHEADER.Location = New System.Drawing.Point(291, 205)
        Me.TXTPROMPTHEADER.Name = "TXTPROMPTHEADER"
        Me.TXTPROMPTHEADER.Size = New System.Drawing.Size(56, 20)
        Me.TXTPROMPTHEADER.TabIndex = 37
        Me.TXTPROMPTHEADER.Text = ""
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(6, 257)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(56, 16)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Screen 1"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(6, 278)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(54, 16)
        Me.Label18.TabIndex = 39
        Me.Label18.Text = "Screen 2"
        '
        'TXTSCREEN1
        '
        Me.TXTSCREEN1.Location = New System.Drawing.Point(88, 257)
        Me.TXTSCREEN1.Name = "TXTSCREEN1"
        Me.TXTSCREEN1.Size = New System.Drawing.Size(264, 20)
        Me.TXTSCREEN1.TabIndex = 40
        Me.TXTSCREEN1.Text = ""
        '
        'TXTSCREEN2
        '
        Me.TXTSCREEN2.Location = New System.Drawing.Point(88, 278)
        Me.TXTSCREEN2.Name = "TXTSCREEN2"
        Me.TXTSCREEN2.Size = New System.Drawing.Size(264, 20)
        Me.TXTSCREEN2.TabIndex = 41
        Me.TXTSCREEN2.Text = ""
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 238)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(82, 13)
        Me.Label19.TabIndex = 42
        Me.Label19.Text = "NoOfRowMajor"
        '
        'TXTROWMAJOR
        '
        Me.TXTROWMAJOR.Location = New System.Drawing.Point(88, 232)
        Me.TXTROWMAJOR.Name = "TXTROWMAJOR"
        Me.TXTROWMAJOR.Size = New System.Drawing.Size(56, 20)
        Me.TXTROWMAJOR.TabIndex = 43
        Me.TXTROWMAJOR.Text = ""
        '
        'TXTPRYTABLE
        '
        Me.TXTPRYTABLE.Location = New System.Drawing.Point(479, 191)
        Me.TXTPRYTABLE.Name = "TXTPRYTABLE"
        Me.TXTPRYTABLE.Size = New System.Drawing.Size(120, 20)
        Me.TXTPRYTABLE.TabIndex = 45
        Me.TXTPRYTABLE.Text = ""
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(383, 222)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(90, 13)
        Me.Label21.TabIndex = 46
        Me.Label21.Text = "Secondary Table"
        '
        'TXTSECTABLE
        '
        Me.TXTSECTABLE.Location = New System.Drawing.Point(478, 218)
        Me.TXTSECTABLE.Name = "TXTSECTABLE"
        Me.TXTSECTABLE.Size = New System.Drawing.Size(120, 20)
        Me.TXTSECTABLE.TabIndex = 47
        Me.TXTSECTABLE.Text = ""
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(384, 272)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(80, 16)
        Me.Label22.TabIndex = 48
        Me.Label22.Text = "History Table"
        '
        'TXTTERTABLE
        '
        Me.TXTTERTABLE.Location = New System.Drawing.Point(479, 242)
        Me.TXTTERTABLE.Name = "TXTTERTABLE"
        Me.TXTTERTABLE.Size = New System.Drawing.Size(120, 20)
        Me.TXTTERTABLE.TabIndex = 49
        Me.TXTTERTABLE.Text = ""
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(385, 194)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(75, 13)
        Me.Label20.TabIndex = 44
        Me.Label20.Text = "Primary Table"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(384, 245)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(80, 16)
        Me.Label23.TabIndex = 50
        Me.Label23.Text = "Tertiary Table"
        '
        'TXTHISTTABLE
        '
        Me.TXTHISTTABLE.Location = New System.Drawing.Point(479, 269)
        Me.TXTHISTTABLE.Name = "TXTHISTTABLE"
        Me.TXTHISTTABLE.Size = New System.Drawing.Size(120, 20)
        Me.TXTHISTTABLE.TabIndex = 51
        Me.TXTHISTTABLE.Text = ""
        '
        'TXTPRYPTR
        '
        Me.TXTPRYPTR.Location = New System.Drawing.Point(612, 189)
        Me.TXTPRYPTR.Name = "TXTPRYPTR"
        Me.TXTPRYPTR.Size = New System.Drawing.Size(160, 20)
        Me.TXTPRYPTR.TabIndex = 52
        Me.TXTPRYPTR.Text = ""
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(616, 172)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(152, 16)
        Me.Label24.TabIndex = 53
        Me.Label24.Text = "Parameter Pointer"
        '
        'TXTSECPTR
        '
        Me.TXTSECPTR.Location = New System.Drawing.Point(611, 216)
        Me.TXTSECPTR.Name = "TXTSECPTR"
        Me.TXTSECPTR.Size = New System.Drawing.Size(160, 20)
        Me.TXTSECPTR.TabIndex = 54
        Me.TXTSECPTR.Text = ""
        '
        'TXTTERPTR
        '
        Me.TXTTERPTR.Location = New System.Drawing.Point(611, 240)
        Me.TXTTERPTR.Name = "TXTTERPTR"
        Me.TXTTERPTR.Size = New System.Drawing.Size(160, 20)
        Me.TXTTERPTR.TabIndex = 55
        Me.TXTTERPTR.Text = ""
        '
        'SetUp
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(816, 670)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TXTTERPTR, Me.TXTSECPTR, Me.Label24, Me.TXTPRYPTR, Me.TXTHISTTABLE, Me.Label23, Me.TXTTERTABLE, Me.Label22, Me.TXTSECTABLE, Me.Label21, Me.TXTPRYTABLE, Me.Label20, Me.TXTROWMAJOR, Me.Label19, Me.TXTSCREEN2, Me.TXTSCREEN1, Me.Label18, Me.Label17, Me.TXTPROMPTHEADER, Me.Label16, Me.txtnoofheaders, Me.Label15, Me.txtnoofdetails, Me.Label14, Me.lblsetid, Me.CBOSETID, Me.TXTRPTTYPE, Me.Label13, Me.TXTPASSWORD, Me.TXTUSERID, Me.TXTDATABASE, Me.TXTDATASOURCE, Me.TXTEXTSOURCE, Me.TXTMO, Me.TXTRSB, Me.TXTSCHEMA, Me.TXTRPTDESC, Me.TXTCODE, Me.Label12, Me.Label4, Me.TXTSQLQUERY, Me.Label11, Me.Label10, Me.Label9, Me.Label8, Me.Label7, Me.Label6, Me.Label5, Me.Label3, Me.Label2, Me.Label1, Me.DataGrid1, Me.GroupBox1})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SetUp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Reports Administration"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
