''' <summary>
''' Drives the two routes that read the MBR150 workbook into the MBR150 table: CONVERTDATA's
''' download button and frmGenerateXML's generate button. Both then write MBR150.xml, where the
''' stored 3000 of code 20 appears as -3000.00. Amounts joins the table's CODE=AMOUNT pairs so that
''' both routes can be checked against one string.
''' </summary>
Public Class ExcelTests
    Inherits TestData

    Private Function Amounts() As String
        Return String.Join(",", filldataset(global_cnn_str, "select CODE, AMOUNT from MBR150 order by CODE", "t").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1)))
    End Function

    <Fact>
    Public Sub DownloadFillsTheTableAsTheWorkbookHasItAndConvertSignsOnce()
        Dim f As New CONVERTDATA
        f.Show()
        f.cboname.SelectedItem = "MBR150"
        f.Button7.PerformClick()
        ' Messages keeps each message box's text in order, so the first entry is the upload
        ' report.
        Assert.StartsWith("Uploaded ", Messages.First())
        Assert.Equal("10=12500.5,20=3000,30=800.25", Amounts())
        Assert.Equal(3, CType(f.DataGrid1.DataSource, DataTable).Rows.Count)
        f.Button2.PerformClick()
        ' The table keeps the workbook's positive 3000, so the minus is applied once, only in the
        ' XML.
        Assert.Matches("<CODE>20</CODE>\s*<DESCRIPTION>[^<]*</DESCRIPTION>\s*<AMOUNT ?>-3000.00</AMOUNT ?>", File.ReadAllText(Path.Combine(Folder, "XMLOutput", AS_AT, "MBR150.xml")))
    End Sub

    <Fact>
    Public Sub MissingSheetTakesTheErrorPath()
        ResetGlobalVariables("MBR150")
        PopulateFromExcel(Path.Combine(Folder, "xls", "MBR150.xlsx"), "MBR100")
        Assert.Equal("The workbook has no sheet MBR100.", Messages.Single())
    End Sub

    <Fact>
    Public Sub GenerateSendsAnExcelReturnToTheWorkbook()
        Dim f As New frmGenerateXML
        f.Show()
        f.clbName.SetItemChecked(f.clbName.FindString("MBR150"), True)
        f.Button1.PerformClick()
        Assert.Equal("10=12500.5,20=3000,30=800.25", Amounts())
        Assert.Matches("<CODE>20</CODE>\s*<DESCRIPTION>[^<]*</DESCRIPTION>\s*<AMOUNT ?>-3000.00</AMOUNT ?>", File.ReadAllText(Path.Combine(Folder, "XMLOutput", AS_AT, "MBR150.xml")))
        Assert.Equal("Finished", Messages.Last())
    End Sub
End Class
