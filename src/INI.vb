''' <summary>
''' Current Parameters: the reporting date, institution code and institution name. Save sets
''' AS_AT, INST_CODE and INST_NAME and writes them back into E-FASS-Interface.ini, leaving its
''' other lines as they are.
''' </summary>
Public Class INI

    Private Sub INI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TXTAS_AT.Text = AS_AT
        Me.TXTINST_CODE.Text = INST_CODE
        Me.TXTINST_NAME.Text = INST_NAME
    End Sub

    Private Sub CMDSAVE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDSAVE.Click
        Dim ini_file As String = DataSubdirectory() & "\" & "E-FASS-Interface" & ".ini"
        Dim lines() As String
        Dim n As Integer
        ' A blank field stops the save before the shared values or the file change, so the three
        ' values are only ever stored together.
        If Trim(Me.TXTAS_AT.Text) = "" Or Trim(Me.TXTINST_CODE.Text) = "" Or Trim(Me.TXTINST_NAME.Text) = "" Then
            MsgBox("Pls specify the reporting date, institution code and institution name...")
            Return
        End If
        ' The shared values are set before the file is read, so if reading or writing fails they
        ' stay changed in memory while the file keeps the old ones.
        AS_AT = Trim(Me.TXTAS_AT.Text)
        INST_CODE = Trim(Me.TXTINST_CODE.Text)
        INST_NAME = Trim(Me.TXTINST_NAME.Text)
        lines = System.IO.File.ReadAllLines(ini_file)
        For n = 0 To lines.Length - 1
            ' The key is the text before the first "=", trimmed and upper-cased, so "inst_code =
            ' X" matches. Every matching line is rewritten, and a key absent from the file is not
            ' added.
            Select Case UCase(Trim(Split(lines(n), "=")(0)))
                Case "AS_AT" : lines(n) = "AS_AT=" & AS_AT
                Case "INST_CODE" : lines(n) = "INST_CODE=" & INST_CODE
                Case "INST_NAME" : lines(n) = "INST_NAME=" & INST_NAME
            End Select
        Next
        System.IO.File.WriteAllLines(ini_file, lines)
        MsgBox(" Saved......")
    End Sub

    Private Sub CMDCLOSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()
    End Sub
End Class
