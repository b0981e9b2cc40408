<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Guidelines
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
    Friend WithEvents TXTGUIDELINES As System.Windows.Forms.TextBox
    Friend WithEvents CMDCLOSE As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TXTGUIDELINES = New System.Windows.Forms.TextBox
        Me.CMDCLOSE = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'TXTGUIDELINES
        '
        Me.TXTGUIDELINES.Location = New System.Drawing.Point(8, 8)
        Me.TXTGUIDELINES.Name = "TXTGUIDELINES"
        Me.TXTGUIDELINES.Size = New System.Drawing.Size(560, 344)
        Me.TXTGUIDELINES.TabIndex = 0
        Me.TXTGUIDELINES.Multiline = True
        Me.TXTGUIDELINES.ReadOnly = True
        Me.TXTGUIDELINES.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'CMDCLOSE
        '
        Me.CMDCLOSE.Location = New System.Drawing.Point(496, 360)
        Me.CMDCLOSE.Name = "CMDCLOSE"
        Me.CMDCLOSE.Size = New System.Drawing.Size(72, 32)
        Me.CMDCLOSE.TabIndex = 1
        Me.CMDCLOSE.Text = "Close"
        '
        'Guidelines
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 400)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CMDCLOSE, Me.TXTGUIDELINES})
        Me.Name = "Guidelines"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Guidelines"
        Me.ResumeLayout(False)

    End Sub

End Class
