Public Class GenerateXmlTests
    Inherits TestData

    Private Function Generate(ByVal ParamArray returns() As String) As frmGenerateXML
        Dim f As New frmGenerateXML
        f.Show()
        For Each rpt As String In returns
            f.clbName.SetItemChecked(f.clbName.FindString(rpt), True)
        Next
        f.Button1.PerformClick()
        Assert.Equal("Finished", Messages.Last())
        Return f
    End Function

    Private Function XmlOf(ByVal rpt As String) As String
        Return File.ReadAllText(Path.Combine(Folder, "XMLOutput", AS_AT, rpt & ".xml")).Replace(vbCr, "")
    End Function

    Private Function Validated(ByVal rpt As String) As String
        Dim f As New CONVERTDATA
        f.Show()
        f.cboname.SelectedItem = rpt
        f.Button4.PerformClick()
        Return Messages.Last()
    End Function

    <Fact>
    Public Sub TickingTheGroupsTicksOnlyTheReturnsGenerateFills()
        Dim f As New frmGenerateXML
        f.Show()
        For group As Integer = 0 To f.clbrptGroup.Items.Count - 1
            f.clbrptGroup.SetItemChecked(group, True)
            f.clbrptGroup.SelectedIndex = group
        Next
        Assert.Equal(New String() {"MBR150", "MBR800", "MBR900"}, f.clbName.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub GenericReturnSumsTheLedgerRoundedToThousands()
        Generate("MBR900")
        Assert.Contains("<CODE>10</CODE>" & vbLf & "<DESCRIPTION>CASH</DESCRIPTION>" & vbLf & "<AMOUNT >1235</AMOUNT >", XmlOf("MBR900"))
        ' Each config line is rounded on its own: 2500.4 and 0.9996 thousand give 2500 + 1.
        Assert.Contains("<CODE>20</CODE>" & vbLf & "<DESCRIPTION>LOANS AND ADVANCES</DESCRIPTION>" & vbLf & "<AMOUNT >2501</AMOUNT >", XmlOf("MBR900"))
        Assert.Contains("<CODE>30</CODE>" & vbLf & "<DESCRIPTION>TOTAL ASSETS</DESCRIPTION>" & vbLf & "<AMOUNT >3736</AMOUNT >", XmlOf("MBR900"))
        Assert.Equal("10,CASH,1235", File.ReadAllLines(Path.Combine(Folder, "CSVUpload", "MBR900.csv"))(0))
        Assert.Equal("XML File Succesfully vaildated......", Validated("MBR900"))
    End Sub

    <Fact>
    Public Sub CoreBankingReturnSumsTheStandInsAccounts()
        Generate("MBR800")
        Assert.Contains("<DEMAND>1100</DEMAND>" & vbLf & "<SAVINGS>375</SAVINGS>", XmlOf("MBR800"))
        Assert.Contains("<TOTAL_DEPOSITS >1475</TOTAL_DEPOSITS >", XmlOf("MBR800"))
        Assert.Equal("XML File Succesfully vaildated......", Validated("MBR800"))
    End Sub
End Class

Public Class CoreBankingTests
    Inherits TestData

    <Fact>
    Public Sub SelectionCriteriaSumTheStandInsAccounts()
        Assert.Equal(1100000D, getAmount(GetSelectionCrit("CURRENT", "")))
        Assert.Equal(15000D, getAmount(GetSelectionCrit("DOMICILIARY", "")))
        Assert.Equal(1475000D, getAmount(GetSelectionCrit("FIRSTSUFFIX", "")))
        Assert.Equal(1510000D, getAmount(GetSelectionCrit("ADEBAYO", "")))
    End Sub

    <Fact>
    Public Sub UnknownSelectionCodeGivesNoQuery()
        Assert.Equal("", GetSelectionCrit("NOSUCHCODE", ""))
    End Sub

    <Fact>
    Public Sub DateTokensComeFromTheReportingDate()
        Assert.Equal("select 1 from scpf where otmdt > '20261230 ' and x %lastmonthrange%".Replace("%lastmonthrange%", " between 1261001 and 1261031 "), processSQLString("select 1 from %db%.scpf where otmdt > %currentdate+30d% and x %lastmonthrange%", "kaplink"))
    End Sub
End Class

Public Class LoadDataTests
    Inherits TestData

    <Fact>
    Public Sub MarkRecordsSetsTheGlLineOfEachListedId()
        Dim lines As String = Path.Combine(Folder, "GLLINECONT.txt")
        File.WriteAllLines(lines, New String() {"2001*L20", "2002 * L21", "NOSUCHID*L99"})
        MarkRecords("*", lines)
        Dim marked As DataTable = filldataset(global_cnn_str, "select ID, LINE from efass_financials order by ID", "t").Tables(0)
        Assert.Equal("1001=|2001=L20|2002=L21", String.Join("|", marked.Rows.Cast(Of DataRow).Select(Function(r) r("ID") & "=" & r("LINE").ToString())))
    End Sub
End Class
