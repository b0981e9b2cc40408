Public Class ConvertDataTests
    Inherits TestData

    Private Function Open(ByVal rpt As String) As CONVERTDATA
        Dim f As New CONVERTDATA
        f.Show()
        f.cboname.SelectedItem = rpt
        Return f
    End Function

    Private Function XmlOf(ByVal rpt As String) As String
        Return File.ReadAllText(Path.Combine(Folder, "XMLOutput", AS_AT, rpt & ".xml"))
    End Function

    <Fact>
    Public Sub Type1DownloadSaveConvertValidate()
        Dim f As CONVERTDATA = Open("MBR100")
        f.Button7.PerformClick()
        f.DataGrid1.DataMember = "MBR100"
        f.Button2.PerformClick()
        File.AppendAllText("/tmp/dbg.txt", vbLf & String.Join(" / ", Messages))
        File.AppendAllText("/tmp/dbg.txt", vbLf & File.ReadAllText(Path.Combine(Folder, "CSVUpload", "MBR100.csv")))
        File.AppendAllText("/tmp/dbg.txt", vbLf & XmlOf("MBR100"))
        f.Button4.PerformClick()
        File.AppendAllText("/tmp/dbg.txt", vbLf & String.Join(" / ", Messages))
    End Sub
End Class
Public Class ConvertDataTests2
    Inherits TestData

    <Fact>
    Public Sub Others()
        Typed = "6500.00"
        For Each rpt As String In New String() {"MBR310", "MBR410"}
            Dim f As New CONVERTDATA
            f.Show()
            f.cboname.SelectedItem = rpt
            File.AppendAllText("/tmp/dbg.txt", vbLf & "selected " & rpt)
            f.Button2.PerformClick()
            File.AppendAllText("/tmp/dbg.txt", vbLf & rpt & ": " & String.Join(" / ", Messages))
            File.AppendAllText("/tmp/dbg.txt", vbLf & File.ReadAllText(Path.Combine(Folder, "CSVUpload", rpt & ".csv")))
            File.AppendAllText("/tmp/dbg.txt", vbLf & File.ReadAllText(Path.Combine(Folder, "XMLOutput", AS_AT, rpt & ".xml")))
            Messages.Clear()
            f.Close()
        Next
    End Sub
End Class
