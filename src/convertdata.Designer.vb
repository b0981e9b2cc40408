Partial Class CONVERTDATA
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
    Friend WithEvents cboname As System.Windows.Forms.ComboBox
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtdatabase As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtpassword As System.Windows.Forms.TextBox
    Friend WithEvents txtuserid As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtdatasource As System.Windows.Forms.TextBox
    Friend WithEvents lblscreen1 As System.Windows.Forms.Label
    Friend WithEvents cmdnext As System.Windows.Forms.Button
    Friend WithEvents lblscreen As System.Windows.Forms.Label
    Friend WithEvents txtscreen As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents lblitem1 As System.Windows.Forms.Label
    Friend WithEvents txtitem1 As System.Windows.Forms.TextBox
    Friend WithEvents lblitem2 As System.Windows.Forms.Label
    Friend WithEvents txtitem2 As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents lblitem3 As System.Windows.Forms.Label
    Friend WithEvents txtitem3 As System.Windows.Forms.TextBox
    Friend WithEvents txtitem4 As System.Windows.Forms.TextBox
    Friend WithEvents lblitem4 As System.Windows.Forms.Label
    Friend WithEvents txtitem5 As System.Windows.Forms.TextBox
    Friend WithEvents lblitem5 As System.Windows.Forms.Label
    Friend WithEvents txtitem6 As System.Windows.Forms.TextBox
    Friend WithEvents lblitem6 As System.Windows.Forms.Label
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents lblcurrent As System.Windows.Forms.Label
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CONVERTDATA))
        Me.cboname = New System.Windows.Forms.ComboBox()
        Me.lblname = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.txtitem6 = New System.Windows.Forms.TextBox()
        Me.lblitem6 = New System.Windows.Forms.Label()
        Me.txtitem5 = New System.Windows.Forms.TextBox()
        Me.lblitem5 = New System.Windows.Forms.Label()
        Me.txtitem4 = New System.Windows.Forms.TextBox()
        Me.lblitem4 = New System.Windows.Forms.Label()
        Me.txtitem3 = New System.Windows.Forms.TextBox()
        Me.lblitem3 = New System.Windows.Forms.Label()
        Me.txtitem2 = New System.Windows.Forms.TextBox()
        Me.lblitem2 = New System.Windows.Forms.Label()
        Me.txtitem1 = New System.Windows.Forms.TextBox()
        Me.lblitem1 = New System.Windows.Forms.Label()
        Me.lblscreen1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.cmdnext = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtdatabase = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtpassword = New System.Windows.Forms.TextBox()
        Me.txtuserid = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtdatasource = New System.Windows.Forms.TextBox()
        Me.lblscreen = New System.Windows.Forms.Label()
        Me.txtscreen = New System.Windows.Forms.TextBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.lblcurrent = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboname
        '
        Me.cboname.Location = New System.Drawing.Point(72, 8)
        Me.cboname.Name = "cboname"
        Me.cboname.Size = New System.Drawing.Size(104, 21)
        Me.cboname.TabIndex = 0
        '
        'lblname
        '
        Me.lblname.Location = New System.Drawing.Point(176, 8)
        Me.lblname.Name = "lblname"
        Me.lblname.Size = New System.Drawing.Size(704, 16)
        Me.lblname.TabIndex = 1
        Me.lblname.Text = "-"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.txtitem6)
        Me.Panel1.Controls.Add(Me.lblitem6)
        Me.Panel1.Controls.Add(Me.txtitem5)
        Me.Panel1.Controls.Add(Me.lblitem5)
        Me.Panel1.Controls.Add(Me.txtitem4)
        Me.Panel1.Controls.Add(Me.lblitem4)
        Me.Panel1.Controls.Add(Me.txtitem3)
        Me.Panel1.Controls.Add(Me.lblitem3)
        Me.Panel1.Controls.Add(Me.txtitem2)
        Me.Panel1.Controls.Add(Me.lblitem2)
        Me.Panel1.Controls.Add(Me.txtitem1)
        Me.Panel1.Controls.Add(Me.lblitem1)
        Me.Panel1.Controls.Add(Me.lblscreen1)
        Me.Panel1.Location = New System.Drawing.Point(8, 64)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(920, 88)
        Me.Panel1.TabIndex = 2
        '
        'txtitem6
        '
        Me.txtitem6.Location = New System.Drawing.Point(792, 56)
        Me.txtitem6.Name = "txtitem6"
        Me.txtitem6.Size = New System.Drawing.Size(112, 20)
        Me.txtitem6.TabIndex = 12
        Me.txtitem6.Text = ""
        Me.txtitem6.Visible = False
        '
        'lblitem6
        '
        Me.lblitem6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem6.Location = New System.Drawing.Point(617, 58)
        Me.lblitem6.Name = "lblitem6"
        Me.lblitem6.Size = New System.Drawing.Size(160, 16)
        Me.lblitem6.TabIndex = 11
        Me.lblitem6.Text = "Item6"
        Me.lblitem6.Visible = False
        '
        'txtitem5
        '
        Me.txtitem5.Location = New System.Drawing.Point(488, 56)
        Me.txtitem5.Name = "txtitem5"
        Me.txtitem5.Size = New System.Drawing.Size(104, 20)
        Me.txtitem5.TabIndex = 10
        Me.txtitem5.Text = ""
        Me.txtitem5.Visible = False
        '
        'lblitem5
        '
        Me.lblitem5.AllowDrop = True
        Me.lblitem5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem5.Location = New System.Drawing.Point(312, 58)
        Me.lblitem5.Name = "lblitem5"
        Me.lblitem5.Size = New System.Drawing.Size(160, 16)
        Me.lblitem5.TabIndex = 9
        Me.lblitem5.Text = "Item5"
        Me.lblitem5.Visible = False
        '
        'txtitem4
        '
        Me.txtitem4.Location = New System.Drawing.Point(173, 58)
        Me.txtitem4.Name = "txtitem4"
        Me.txtitem4.Size = New System.Drawing.Size(126, 20)
        Me.txtitem4.TabIndex = 8
        Me.txtitem4.Text = ""
        Me.txtitem4.Visible = False
        '
        'lblitem4
        '
        Me.lblitem4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem4.Location = New System.Drawing.Point(8, 64)
        Me.lblitem4.Name = "lblitem4"
        Me.lblitem4.Size = New System.Drawing.Size(160, 16)
        Me.lblitem4.TabIndex = 7
        Me.lblitem4.Text = "Item4"
        Me.lblitem4.Visible = False
        '
        'txtitem3
        '
        Me.txtitem3.Location = New System.Drawing.Point(792, 16)
        Me.txtitem3.Name = "txtitem3"
        Me.txtitem3.Size = New System.Drawing.Size(112, 20)
        Me.txtitem3.TabIndex = 6
        Me.txtitem3.Text = ""
        Me.txtitem3.Visible = False
        '
        'lblitem3
        '
        Me.lblitem3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem3.Location = New System.Drawing.Point(616, 24)
        Me.lblitem3.Name = "lblitem3"
        Me.lblitem3.Size = New System.Drawing.Size(168, 16)
        Me.lblitem3.TabIndex = 5
        Me.lblitem3.Text = "Item3"
        Me.lblitem3.Visible = False
        '
        'txtitem2
        '
        Me.txtitem2.Location = New System.Drawing.Point(488, 18)
        Me.txtitem2.Name = "txtitem2"
        Me.txtitem2.Size = New System.Drawing.Size(104, 20)
        Me.txtitem2.TabIndex = 4
        Me.txtitem2.Text = ""
        Me.txtitem2.Visible = False
        '
        'lblitem2
        '
        Me.lblitem2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem2.Location = New System.Drawing.Point(312, 24)
        Me.lblitem2.Name = "lblitem2"
        Me.lblitem2.Size = New System.Drawing.Size(152, 16)
        Me.lblitem2.TabIndex = 3
        Me.lblitem2.Text = "Item2"
        Me.lblitem2.Visible = False
        '
        'txtitem1
        '
        Me.txtitem1.Location = New System.Drawing.Point(176, 20)
        Me.txtitem1.Name = "txtitem1"
        Me.txtitem1.Size = New System.Drawing.Size(120, 20)
        Me.txtitem1.TabIndex = 2
        Me.txtitem1.Text = ""
        Me.txtitem1.Visible = False
        '
        'lblitem1
        '
        Me.lblitem1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem1.Location = New System.Drawing.Point(8, 26)
        Me.lblitem1.Name = "lblitem1"
        Me.lblitem1.Size = New System.Drawing.Size(160, 22)
        Me.lblitem1.TabIndex = 1
        Me.lblitem1.Text = "Item1"
        Me.lblitem1.Visible = False
        '
        'lblscreen1
        '
        Me.lblscreen1.Location = New System.Drawing.Point(6, 5)
        Me.lblscreen1.Name = "lblscreen1"
        Me.lblscreen1.Size = New System.Drawing.Size(904, 8)
        Me.lblscreen1.TabIndex = 0
        Me.lblscreen1.Text = "-"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 559)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 32)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Save"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(488, 559)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 32)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Convert"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(832, 559)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "Close"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(576, 559)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 32)
        Me.Button4.TabIndex = 7
        Me.Button4.Text = "Validate"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(413, 559)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(80, 32)
        Me.Button5.TabIndex = 8
        Me.Button5.Text = "Save History"
        Me.Button5.Visible = False
        '
        'cmdnext
        '
        Me.cmdnext.BackColor = System.Drawing.Color.Gainsboro
        Me.cmdnext.Location = New System.Drawing.Point(755, 560)
        Me.cmdnext.Name = "cmdnext"
        Me.cmdnext.Size = New System.Drawing.Size(72, 32)
        Me.cmdnext.TabIndex = 9
        Me.cmdnext.Text = ">>Next"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.GroupBox1.Controls.Add(Me.txtdatabase)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtpassword)
        Me.GroupBox1.Controls.Add(Me.txtuserid)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtdatasource)
        Me.GroupBox1.Location = New System.Drawing.Point(312, 24)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(632, 32)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ext. Source"
        '
        'txtdatabase
        '
        Me.txtdatabase.Location = New System.Drawing.Point(238, 8)
        Me.txtdatabase.Name = "txtdatabase"
        Me.txtdatabase.Size = New System.Drawing.Size(96, 20)
        Me.txtdatabase.TabIndex = 7
        Me.txtdatabase.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(177, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Tag = ""
        Me.Label4.Text = "Database:"
        '
        'txtpassword
        '
        Me.txtpassword.Location = New System.Drawing.Point(522, 7)
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.Size = New System.Drawing.Size(88, 20)
        Me.txtpassword.TabIndex = 5
        Me.txtpassword.Text = ""
        '
        'txtuserid
        '
        Me.txtuserid.Location = New System.Drawing.Point(382, 8)
        Me.txtuserid.Name = "txtuserid"
        Me.txtuserid.Size = New System.Drawing.Size(78, 20)
        Me.txtuserid.TabIndex = 4
        Me.txtuserid.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Tag = ""
        Me.Label3.Text = "DataSource:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(463, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Tag = ""
        Me.Label2.Text = "Password:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(336, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = ""
        Me.Label1.Text = "UserID:"
        '
        'txtdatasource
        '
        Me.txtdatasource.Location = New System.Drawing.Point(76, 8)
        Me.txtdatasource.Name = "txtdatasource"
        Me.txtdatasource.Size = New System.Drawing.Size(97, 20)
        Me.txtdatasource.TabIndex = 0
        Me.txtdatasource.Text = ""
        '
        'lblscreen
        '
        Me.lblscreen.Location = New System.Drawing.Point(8, 36)
        Me.lblscreen.Name = "lblscreen"
        Me.lblscreen.Size = New System.Drawing.Size(112, 16)
        Me.lblscreen.TabIndex = 11
        Me.lblscreen.Text = "No Of BreakDown :"
        '
        'txtscreen
        '
        Me.txtscreen.Location = New System.Drawing.Point(150, 33)
        Me.txtscreen.Name = "txtscreen"
        Me.txtscreen.Size = New System.Drawing.Size(88, 20)
        Me.txtscreen.TabIndex = 12
        Me.txtscreen.Text = ""
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(8, 152)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(920, 400)
        Me.DataGrid1.TabIndex = 13
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(665, 560)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(80, 32)
        Me.Button6.TabIndex = 14
        Me.Button6.Text = "View XML"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(88, 559)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(72, 32)
        Me.Button7.TabIndex = 15
        Me.Button7.Text = "Download"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(340, 559)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(72, 32)
        Me.Button9.TabIndex = 17
        Me.Button9.Text = "Insert Row"
        Me.Button9.Visible = False
        '
        'lblcurrent
        '
        Me.lblcurrent.Location = New System.Drawing.Point(248, 32)
        Me.lblcurrent.Name = "lblcurrent"
        Me.lblcurrent.Size = New System.Drawing.Size(40, 24)
        Me.lblcurrent.TabIndex = 18
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(168, 560)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(80, 32)
        Me.Button8.TabIndex = 16
        Me.Button8.Text = "View Sample"
        Me.Button8.Visible = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 16)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Report:"
        '
        'CONVERTDATA
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(928, 598)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblcurrent)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.txtscreen)
        Me.Controls.Add(Me.lblscreen)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdnext)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblname)
        Me.Controls.Add(Me.cboname)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CONVERTDATA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Data Conversion Screen"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
