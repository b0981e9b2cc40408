<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class INI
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TXTAS_AT As System.Windows.Forms.TextBox
    Friend WithEvents TXTINST_CODE As System.Windows.Forms.TextBox
    Friend WithEvents TXTINST_NAME As System.Windows.Forms.TextBox
    Friend WithEvents CMDSAVE As System.Windows.Forms.Button
    Friend WithEvents CMDCLOSE As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TXTAS_AT = New System.Windows.Forms.TextBox
        Me.TXTINST_CODE = New System.Windows.Forms.TextBox
        Me.TXTINST_NAME = New System.Windows.Forms.TextBox
        Me.CMDSAVE = New System.Windows.Forms.Button
        Me.CMDCLOSE = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Reporting Date"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(120, 16)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Institution Code"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Institution Name"
        '
        'TXTAS_AT
        '
        Me.TXTAS_AT.Location = New System.Drawing.Point(144, 16)
        Me.TXTAS_AT.Name = "TXTAS_AT"
        Me.TXTAS_AT.Size = New System.Drawing.Size(120, 20)
        Me.TXTAS_AT.TabIndex = 3
        '
        'TXTINST_CODE
        '
        Me.TXTINST_CODE.Location = New System.Drawing.Point(144, 48)
        Me.TXTINST_CODE.Name = "TXTINST_CODE"
        Me.TXTINST_CODE.Size = New System.Drawing.Size(120, 20)
        Me.TXTINST_CODE.TabIndex = 4
        '
        'TXTINST_NAME
        '
        Me.TXTINST_NAME.Location = New System.Drawing.Point(144, 80)
        Me.TXTINST_NAME.Name = "TXTINST_NAME"
        Me.TXTINST_NAME.Size = New System.Drawing.Size(264, 20)
        Me.TXTINST_NAME.TabIndex = 5
        '
        'CMDSAVE
        '
        Me.CMDSAVE.Location = New System.Drawing.Point(256, 120)
        Me.CMDSAVE.Name = "CMDSAVE"
        Me.CMDSAVE.Size = New System.Drawing.Size(72, 32)
        Me.CMDSAVE.TabIndex = 6
        Me.CMDSAVE.Text = "Save"
        '
        'CMDCLOSE
        '
        Me.CMDCLOSE.Location = New System.Drawing.Point(336, 120)
        Me.CMDCLOSE.Name = "CMDCLOSE"
        Me.CMDCLOSE.Size = New System.Drawing.Size(72, 32)
        Me.CMDCLOSE.TabIndex = 7
        Me.CMDCLOSE.Text = "Close"
        '
        'INI
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(424, 168)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CMDCLOSE, Me.CMDSAVE, Me.TXTINST_NAME, Me.TXTINST_CODE, Me.TXTAS_AT, Me.Label3, Me.Label2, Me.Label1})
        Me.Name = "INI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Current Parameters"
        Me.ResumeLayout(False)

    End Sub

End Class
