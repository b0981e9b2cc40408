Partial Public Class frmGenerateXML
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
    Friend WithEvents clbName As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clbrptGroup As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkLoadParameters As System.Windows.Forms.CheckBox
    Friend WithEvents txtRoundUp As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.clbName = New System.Windows.Forms.CheckedListBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.clbrptGroup = New System.Windows.Forms.CheckedListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkLoadParameters = New System.Windows.Forms.CheckBox
        Me.txtRoundUp = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'clbName
        '
        Me.clbName.CheckOnClick = True
        Me.clbName.Location = New System.Drawing.Point(16, 128)
        Me.clbName.MultiColumn = True
        Me.clbName.Name = "clbName"
        Me.clbName.ScrollAlwaysVisible = True
        Me.clbName.Size = New System.Drawing.Size(472, 139)
        Me.clbName.TabIndex = 1
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(192, 272)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Generate"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(576, 160)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(64, 20)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Text = "kfillev"
        Me.TextBox1.Visible = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 312)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Size = New System.Drawing.Size(520, 22)
        Me.StatusBar1.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(504, 160)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Library:"
        Me.Label1.Visible = False
        '
        'clbrptGroup
        '
        Me.clbrptGroup.CheckOnClick = True
        Me.clbrptGroup.Location = New System.Drawing.Point(16, 40)
        Me.clbrptGroup.Name = "clbrptGroup"
        Me.clbrptGroup.Size = New System.Drawing.Size(472, 64)
        Me.clbrptGroup.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Report Groups"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(24, 112)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Reports"
        '
        'chkLoadParameters
        '
        Me.chkLoadParameters.Location = New System.Drawing.Point(504, 96)
        Me.chkLoadParameters.Name = "chkLoadParameters"
        Me.chkLoadParameters.Size = New System.Drawing.Size(136, 24)
        Me.chkLoadParameters.TabIndex = 10
        Me.chkLoadParameters.Text = "Load Data"
        Me.chkLoadParameters.Visible = False
        '
        'txtRoundUp
        '
        Me.txtRoundUp.Location = New System.Drawing.Point(608, 128)
        Me.txtRoundUp.Name = "txtRoundUp"
        Me.txtRoundUp.Size = New System.Drawing.Size(24, 20)
        Me.txtRoundUp.TabIndex = 11
        Me.txtRoundUp.Text = "3"
        Me.txtRoundUp.Visible = False
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(504, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 24)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Round Up Digits"
        Me.Label4.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(504, 232)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.TabIndex = 13
        Me.Button2.Text = "CrossRef"
        Me.Button2.Visible = False
        '
        'frmGenerateXML
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(520, 334)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtRoundUp)
        Me.Controls.Add(Me.chkLoadParameters)
        Me.Controls.Add(Me.clbrptGroup)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StatusBar1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.clbName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Location = New System.Drawing.Point(8, 64)
        Me.Name = "frmGenerateXML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmGenerateXML"
        Me.ResumeLayout(False)

    End Sub

End Class
