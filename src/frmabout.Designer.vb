<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmabout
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
    Friend WithEvents LBLTITLE As System.Windows.Forms.Label
    Friend WithEvents LBLVERSION As System.Windows.Forms.Label
    Friend WithEvents CMDOK As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LBLTITLE = New System.Windows.Forms.Label
        Me.LBLVERSION = New System.Windows.Forms.Label
        Me.CMDOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LBLTITLE
        '
        Me.LBLTITLE.Location = New System.Drawing.Point(16, 16)
        Me.LBLTITLE.Name = "LBLTITLE"
        Me.LBLTITLE.Size = New System.Drawing.Size(296, 20)
        Me.LBLTITLE.TabIndex = 0
        '
        'LBLVERSION
        '
        Me.LBLVERSION.Location = New System.Drawing.Point(16, 48)
        Me.LBLVERSION.Name = "LBLVERSION"
        Me.LBLVERSION.Size = New System.Drawing.Size(296, 20)
        Me.LBLVERSION.TabIndex = 1
        '
        'CMDOK
        '
        Me.CMDOK.Location = New System.Drawing.Point(240, 88)
        Me.CMDOK.Name = "CMDOK"
        Me.CMDOK.Size = New System.Drawing.Size(72, 32)
        Me.CMDOK.TabIndex = 2
        Me.CMDOK.Text = "OK"
        '
        'frmabout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 136)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CMDOK, Me.LBLVERSION, Me.LBLTITLE})
        Me.Name = "frmabout"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About"
        Me.ResumeLayout(False)

    End Sub

End Class
