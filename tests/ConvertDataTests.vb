''' <summary>
''' Exercises report conversion on CONVERTDATA. A report chosen in cboname is saved from the grid to
''' a CSV under CSVUpload, converted to an XML file under XMLOutput for AS_AT, and validated against
''' its schema. Open shows a new form and selects the report, which fills its grid. XmlOf reads that
''' XML with carriage returns removed, so the checks can use vbLf alone. Other tests call
''' ConvertToXML, ResetGlobalVariables, item_validate and closefile directly, some on a CSV they
''' write themselves, and read the outcome from the files, the grids and Messages.
''' </summary>
Public Class ConvertDataTests
    Inherits TestData

    Private Function Open(ByVal rpt As String) As CONVERTDATA
        Dim f As New CONVERTDATA
        f.Show()
        f.cboname.SelectedItem = rpt
        Return f
    End Function

    Private Function XmlOf(ByVal rpt As String) As String
        Return File.ReadAllText(Path.Combine(Folder, "XMLOutput", AS_AT, rpt & ".xml")).Replace(vbCr, "")
    End Function

    <Fact>
    Public Sub Type1DownloadSaveConvertValidate()
        Dim f As CONVERTDATA = Open("MBR100")
        f.Button7.PerformClick()
        ' The download binds the whole DataSet; the user opens its table in the grid.
        f.DataGrid1.DataMember = "MBR100"
        ' Button2 both writes the CSV and converts it, as the checks after it read both files.
        f.Button2.PerformClick()
        Assert.Equal("0001,BRANCH 0001,1765000.00" & vbLf & "0002,BRANCH 0002,-275000.00" & vbLf, File.ReadAllText(Path.Combine(Folder, "CSVUpload", "MBR100.csv")).Replace(vbCr, ""))
        Assert.Contains("<DETAIL>" & vbLf & "<CODE>0001</CODE>" & vbLf & "<DESCRIPTION>BRANCH 0001</DESCRIPTION>" & vbLf & "<AMOUNT >1765000.00</AMOUNT >" & vbLf & "</DETAIL>", XmlOf("MBR100"))
        Assert.Contains("<CALLREPORT_DESC>DEPOSITS BY BRANCH</CALLREPORT_DESC>", XmlOf("MBR100"))
        f.Button4.PerformClick()
        Assert.Equal("XML File Succesfully vaildated......", Messages.Last())
        ' Text in place of an amount must make the second validation fail with the schema error.
        File.WriteAllText(Path.Combine(Folder, "XMLOutput", AS_AT, "MBR100.xml"), XmlOf("MBR100").Replace("1765000.00", "many"))
        f.Button4.PerformClick()
        Assert.StartsWith("Error during Validation of schema....", Messages.Last())
    End Sub

    <Fact>
    Public Sub ButtonsRefuseWithoutAReport()
        Dim f As New CONVERTDATA
        f.Show()
        f.Button2.PerformClick()
        f.Button4.PerformClick()
        f.cmdnext.PerformClick()
        ' Each button refuses on its own, and the three refusals are the only messages recorded.
        Assert.Equal(New String() {"Pls select a report...", "Pls select a report...", "Pls select a report..."}, Messages.ToArray())
    End Sub

    <Fact>
    Public Sub ConvertWithoutSavedFileAsksForTheSave()
        Open("MBR100")
        ' The form was opened but nothing was saved, so ConvertToXML finds no file and its first
        ' message asks for the save.
        ResetGlobalVariables("MBR100")
        ConvertToXML("MBR100")
        Assert.Equal("Pls save the required file and try again....", Messages.First())
    End Sub

    <Fact>
    Public Sub Type2ConvertKeepsTheBreakdownsThatNextWrote()
        Dim f As CONVERTDATA = Open("MBR200")
        Assert.Equal("2", f.txtscreen.Text)
        f.txtitem1.Text = "0001"
        ' Only one cell is edited per branch. Branch 0001 gets CA 1111 and keeps SA 500.00, while
        ' 0002 keeps CA 1000.00 and gets SA 750. cmdnext stores each branch before the next is
        ' typed, as the CSV check shows.
        CType(f.DataGrid1.DataSource, DataTable).Rows(0)("AMOUNT") = 1111
        f.cmdnext.PerformClick()
        f.txtitem1.Text = "0002"
        CType(f.DataGrid1.DataSource, DataTable).Rows(1)("AMOUNT") = 750
        f.cmdnext.PerformClick()
        Assert.Equal("Breakdown completed proceed with conversion...", Messages.Last())
        f.Button2.PerformClick()
        Assert.Equal("#0001," & vbLf & "CA,1111.00" & vbLf & "SA,500.00" & vbLf & "#0002," & vbLf & "CA,1000.00" & vbLf & "SA,750.00" & vbLf, File.ReadAllText(Path.Combine(Folder, "CSVUpload", "MBR200.csv")).Replace(vbCr, ""))
        Dim xml As String = XmlOf("MBR200")
        Assert.Matches("(?s)<BRANCH>0001</BRANCH>.*1111\.00.*<BRANCH>0002</BRANCH>.*750\.00", xml)
        f.Button4.PerformClick()
        Assert.Equal("XML File Succesfully vaildated......", Messages.Last())
    End Sub

    <Fact>
    Public Sub ValidationRejectsUnknownCodesAndCountsTheDecimalsTyped()
        execute_noaffected("", "update EFASS_FIELDMAPPINGS set SHOULDVALIDATE = 'Y' where REPORTCODE = 'MBR200' and DESCRIPTION = 'AMOUNT'")
        Open("MBR200")
        ' Position 1 holds a code checked against its validation table: CA is known and XX is not.
        ' With SHOULDVALIDATE on, position 2 takes "1111.00" but not "1111.5", which has one
        ' decimal typed instead of two.
        Assert.True(item_validate("MBR200", "CA", 1))
        Assert.False(item_validate("MBR200", "XX", 1))
        Assert.StartsWith("Unexpected data in input string ...", Messages.Last())
        Assert.True(item_validate("MBR200", "1111.00", 2))
        Assert.False(item_validate("MBR200", "1111.5", 2))
    End Sub

    <Fact>
    Public Sub Type2ConvertSkipsLinesBeforeTheFirstBreakdownAndRunsAgainAfterAFailedConversion()
        ResetGlobalVariables("MBR200")
        closefile()
        ' The first line comes before any "#" branch header, so the conversion must skip it and
        ' 5.00 never reaches the XML.
        File.WriteAllText(Path.Combine(Folder, "CSVUpload", "MBR200.csv"), "CA,5.00" & vbCrLf & "#0001," & vbCrLf & "CA,1111.00" & vbCrLf)
        ' With no description in the settings the conversion fails and is run again.
        Dim r As Integer = Enumerable.Range(1, 40000).First(Function(n) Trim(reports_desc(1, n)) = "MBR200")
        reports_desc(1, r) = "NONE"
        ConvertToXML("MBR200")
        reports_desc(1, r) = "MBR200"
        ConvertToXML("MBR200")
        Assert.Equal("Report successfully converted.....", Messages.Last())
        Assert.Matches("(?s)<BRANCH>0001</BRANCH>.*1111\.00", XmlOf("MBR200"))
        Assert.DoesNotContain("5.00", XmlOf("MBR200"))
    End Sub

    <Fact>
    Public Sub Type3ConvertOfAFileWithoutASummaryAsksForNone()
        ResetGlobalVariables("MBR310")
        ' The CSV has no "##SUMMARY" line, and the success message is the only one recorded, so no
        ' summary was asked for.
        File.WriteAllText(Path.Combine(Folder, "CSVUpload", "MBR310.csv"), "AGRICULTURE,4000.00" & vbCrLf & "MANUFACTURING,2500.00" & vbCrLf)
        ConvertToXML("MBR310")
        Assert.Equal("Report successfully converted.....", Messages.Single())
        Assert.Contains("2500.00", XmlOf("MBR310"))
    End Sub

    <Fact>
    Public Sub Type3ConvertAsksForTheSummaryAndAddsTheFooter()
        ' Typed supplies the summary that the save asks for. It becomes TOTAL_AMOUNT in the XML,
        ' and the CSV ends with the summary marker line.
        Typed = "6500.00"
        Dim f As CONVERTDATA = Open("MBR310")
        f.Button2.PerformClick()
        Assert.EndsWith("##SUMMARY(TOTAL_AMOUNT,)" & vbLf, File.ReadAllText(Path.Combine(Folder, "CSVUpload", "MBR310.csv")))
        Assert.Contains("<SUMMARY>" & vbLf & "<TOTAL_AMOUNT>6500.00</TOTAL_AMOUNT>" & vbLf & "</SUMMARY>" & vbLf & "</BODY>" & vbLf & "<FOOTER><PREPARED_BY>", XmlOf("MBR310"))
        f.Button4.PerformClick()
        Assert.Equal("XML File Succesfully vaildated......", Messages.Last())
    End Sub

    <Fact>
    Public Sub Type4ConvertWritesRowsThatViewXmlShows()
        Dim f As CONVERTDATA = Open("MBR410")
        f.Button2.PerformClick()
        Assert.Contains("<ROWID>20</ROWID>" & vbLf & "<DESCRIPTION>BALANCES WITH BANKS</DESCRIPTION>" & vbLf & "<VALUE >2500</VALUE >", XmlOf("MBR410"))
        f.Button4.PerformClick()
        Assert.Equal("XML File Succesfully vaildated......", Messages.Last())
        f.Button6.PerformClick()
        ' Button6 loads the XML into a DataSet whose ROW table must hold the three rows of MBR410.
        Assert.Equal(3, CType(f.DataGrid1.DataSource, DataSet).Tables("ROW").Rows.Count)
    End Sub

    <Fact>
    Public Sub ViewSampleShowsTheSampleReturn()
        Dim f As CONVERTDATA = Open("MBR100")
        ' View Sample is hidden in the designer; shown, it is clicked as a user would.
        f.Button8.Visible = True
        f.Button8.PerformClick()
        Dim shown As sample = CType(CurrentForm, sample)
        Assert.Equal(2, CType(shown.DataGrid1.DataSource, DataSet).Tables("DETAIL").Rows.Count)
    End Sub
End Class
