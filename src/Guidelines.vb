''' <summary>
''' Shows Guidelines.txt, the guide to this program's use, read-only.
''' </summary>
Public Class Guidelines

    Private Sub Guidelines_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Checks for the file first, so a missing guide shows the expected path in a message
        ' instead of ReadAllText throwing, and the form still opens.
        If System.IO.File.Exists(DataSubdirectory() & "\Guidelines.txt") Then
            Me.TXTGUIDELINES.Text = System.IO.File.ReadAllText(DataSubdirectory() & "\Guidelines.txt")
        Else
            MsgBox("Missing guidelines file " & DataSubdirectory() & "\Guidelines.txt")
        End If
    End Sub

    Private Sub CMDCLOSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()
    End Sub
End Class
