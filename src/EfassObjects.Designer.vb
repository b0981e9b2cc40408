Option Strict Off
Option Explicit On
Partial Class EfassObjects
#Region "Windows Form Designer generated code "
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
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EfassObjects))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button7 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtuserid = New System.Windows.Forms.TextBox
        Me.txtpassword = New System.Windows.Forms.TextBox
        Me.txtname = New System.Windows.Forms.TextBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblitem2 = New System.Windows.Forms.Label
        Me.txtitem6 = New System.Windows.Forms.TextBox
        Me.txtdatasource = New System.Windows.Forms.TextBox
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.Panel1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Button7)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.txtuserid)
        Me.Panel1.Controls.Add(Me.txtpassword)
        Me.Panel1.Controls.Add(Me.txtname)
        Me.Panel1.Controls.Add(Me.Button5)
        Me.Panel1.Controls.Add(Me.Button4)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.lblitem2)
        Me.Panel1.Controls.Add(Me.txtitem6)
        Me.Panel1.Controls.Add(Me.txtdatasource)
        Me.Panel1.Location = New System.Drawing.Point(0, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 117)
        Me.Panel1.TabIndex = 4
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(376, 86)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(72, 24)
        Me.Button7.TabIndex = 32
        Me.Button7.Text = "Close"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(7, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 19)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Object Name:"
        '
        'txtuserid
        '
        Me.txtuserid.Location = New System.Drawing.Point(632, 32)
        Me.txtuserid.Name = "txtuserid"
        Me.txtuserid.Size = New System.Drawing.Size(144, 20)
        Me.txtuserid.TabIndex = 6
        Me.txtuserid.Text = ""
        '
        'txtpassword
        '
        Me.txtpassword.Location = New System.Drawing.Point(632, 56)
        Me.txtpassword.Name = "txtpassword"
        Me.txtpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtpassword.Size = New System.Drawing.Size(144, 20)
        Me.txtpassword.TabIndex = 10
        Me.txtpassword.Text = ""
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(96, 6)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(152, 20)
        Me.txtname.TabIndex = 24
        Me.txtname.Text = ""
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(194, 84)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(80, 24)
        Me.Button5.TabIndex = 19
        Me.Button5.Text = "Modify"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(99, 83)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 18
        Me.Button4.Text = "New"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(10, 82)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 24)
        Me.Button3.TabIndex = 17
        Me.Button3.Text = "Refresh"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(287, 86)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 24)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "Delete"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(640, 83)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 24)
        Me.Button1.TabIndex = 15
        Me.Button1.Text = "Connect"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(520, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 19)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "User ID"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(523, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 19)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Password"
        Me.Label1.Visible = False
        '
        'lblitem2
        '
        Me.lblitem2.AutoSize = True
        Me.lblitem2.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblitem2.Location = New System.Drawing.Point(520, 8)
        Me.lblitem2.Name = "lblitem2"
        Me.lblitem2.Size = New System.Drawing.Size(81, 19)
        Me.lblitem2.TabIndex = 3
        Me.lblitem2.Text = "Data Source"
        Me.lblitem2.Visible = False
        '
        'txtitem6
        '
        Me.txtitem6.Location = New System.Drawing.Point(840, 21)
        Me.txtitem6.Name = "txtitem6"
        Me.txtitem6.Size = New System.Drawing.Size(69, 20)
        Me.txtitem6.TabIndex = 12
        Me.txtitem6.Text = ""
        Me.txtitem6.Visible = False
        '
        'txtdatasource
        '
        Me.txtdatasource.Location = New System.Drawing.Point(632, 8)
        Me.txtdatasource.Name = "txtdatasource"
        Me.txtdatasource.Size = New System.Drawing.Size(144, 20)
        Me.txtdatasource.TabIndex = 2
        Me.txtdatasource.Text = "connphx"
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(8, 120)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(792, 384)
        Me.DataGrid1.TabIndex = 5
        '
        'EfassObjects
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(800, 510)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EfassObjects"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Efass  Objects"
        Me.Panel1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Label7 As System.Windows.Forms.Label
	Friend WithEvents Button5 As System.Windows.Forms.Button
	Friend WithEvents Button4 As System.Windows.Forms.Button
	Friend WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents Button1 As System.Windows.Forms.Button
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents lblitem2 As System.Windows.Forms.Label
	Friend WithEvents txtitem6 As System.Windows.Forms.TextBox
	Friend WithEvents Button7 As System.Windows.Forms.Button
	Friend WithEvents txtuserid As System.Windows.Forms.TextBox
	Friend WithEvents txtpassword As System.Windows.Forms.TextBox
	Friend WithEvents txtdatasource As System.Windows.Forms.TextBox
	Friend WithEvents txtname As System.Windows.Forms.TextBox
	Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
#End Region
End Class
