''' <summary>
''' Runs whole returns through frmGenerateXML and checks their XML, CSV and validation output, then
''' tests the pieces those returns draw on: core-banking selection criteria, config-table filling,
''' report error paths, date tokens and the flat-file loaders. Generate ticks the named returns,
''' presses the generate button and requires a final "Finished" message. XmlOf reads the produced
''' file with carriage returns removed, so expectations can join lines with vbLf alone. Validated
''' runs CONVERTDATA's validation button and returns the last message shown.
''' </summary>
Public Class GenerateXmlTests
    Inherits TestData

    ''' <summary>
    ''' FindString matches the first list entry that begins with each name. The form is returned so
    ''' a caller can inspect it further.
    ''' </summary>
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
        ' Each group is ticked and then selected in turn. Afterwards only the three returns
        ' Generate can fill are ticked in clbName, in list order.
        For group As Integer = 0 To f.clbrptGroup.Items.Count - 1
            f.clbrptGroup.SetItemChecked(group, True)
            f.clbrptGroup.SelectedIndex = group
        Next
        Assert.Equal(New String() {"MBR150", "MBR800", "MBR900"}, f.clbName.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString()).ToArray())
    End Sub

    <Fact>
    Public Sub GenericReturnSumsTheLedgerRoundedToThousands()
        Generate("MBR900")
        ' AMOUNT holds ledger sums expressed in thousands and rounded, and the tag keeps its
        ' trailing space exactly as the file writes it.
        Assert.Contains("<CODE>10</CODE>" & vbLf & "<DESCRIPTION>CASH</DESCRIPTION>" & vbLf & "<AMOUNT >1235</AMOUNT >", XmlOf("MBR900"))
        ' Each config line is rounded on its own: 2500.4 and 0.9996 thousand give 2500 + 1.
        Assert.Contains("<CODE>20</CODE>" & vbLf & "<DESCRIPTION>LOANS AND ADVANCES</DESCRIPTION>" & vbLf & "<AMOUNT >2501</AMOUNT >", XmlOf("MBR900"))
        ' 3736 is 1235 + 2501, the sum of the two lines above it as they already appear rounded.
        Assert.Contains("<CODE>30</CODE>" & vbLf & "<DESCRIPTION>TOTAL ASSETS</DESCRIPTION>" & vbLf & "<AMOUNT >3736</AMOUNT >", XmlOf("MBR900"))
        Assert.Equal("10,CASH,1235", File.ReadAllLines(Path.Combine(Folder, "CSVUpload", "MBR900.csv"))(0))
        ' The expected text must match the validation message character for character.
        Assert.Equal("XML File Succesfully vaildated......", Validated("MBR900"))
    End Sub

    <Fact>
    Public Sub CoreBankingReturnSumsTheStandInsAccounts()
        Generate("MBR800")
        ' The DEMAND and SAVINGS amounts, 1100 and 375, add up to the TOTAL_DEPOSITS of 1475
        ' checked next.
        Assert.Contains("<DEMAND>1100</DEMAND>" & vbLf & "<SAVINGS>375</SAVINGS>", XmlOf("MBR800"))
        Assert.Contains("<TOTAL_DEPOSITS >1475</TOTAL_DEPOSITS >", XmlOf("MBR800"))
        Assert.Equal("XML File Succesfully vaildated......", Validated("MBR800"))
    End Sub
End Class

''' <summary>
''' Calls the core-banking helpers directly. GetSelectionCrit builds a query from an efass_USPARAM
''' code, and getAmount returns that query's sum. The Populate routines fill EFASS_CONFIG or the
''' report tables.
''' </summary>
Public Class CoreBankingTests
    Inherits TestData

    <Fact>
    Public Sub SelectionCriteriaSumTheStandInsAccounts()
        ' These sums are in whole units; MBR800's XML shows the same 1100000 and 1475000 divided
        ' by a thousand.
        Assert.Equal(1100000D, getAmount(GetSelectionCrit("CURRENT", "")))
        Assert.Equal(15000D, getAmount(GetSelectionCrit("DOMICILIARY", "")))
        Assert.Equal(1475000D, getAmount(GetSelectionCrit("FIRSTSUFFIX", "")))
        Assert.Equal(1510000D, getAmount(GetSelectionCrit("ADEBAYO", "")))
        ' A one-character last value, and an exclusion of two ranges.
        execute_noaffected("", "insert into efass_USPARAM values ('PAIR', 'IBC 000101,9.', ''), ('NOTFIRST', 'XSX 001,001,003,009.', '')")
        Assert.Equal(1510000D, getAmount(GetSelectionCrit("PAIR", "")))
        Assert.Equal(15000D, getAmount(GetSelectionCrit("NOTFIRST", "")))
    End Sub

    <Fact>
    Public Sub UnknownSelectionCodeGivesNoQuery()
        ' All three builders give back an empty string, rather than failing, when the code has no
        ' efass_USPARAM row.
        Assert.Equal("", GetSelectionCrit("NOSUCHCODE", ""))
        Assert.Equal("", GetSelectionCritList("NOSUCHCODE", ""))
        Assert.Equal("", GetSelectionCritListDesc("NOSUCHCODE", ""))
    End Sub

    <Fact>
    Public Sub ConfigRowsFillTheirOwnColumns()
        ' The five rows are a null RPTCODE whose FLD7 holds a query, an unknown code, a selection
        ' code in FLD0, and one row each for the 400 and 1600 variants.
        execute_noaffected("", "insert into EFASS_CONFIG (SEQ_NO, RPTCODE, RPTTYPE, SIGNCOMP, CBNCODE, RPT, FLD0, FLD7) values " &
            "(1, NULL, 'S2', '+', '0', 'TEST', NULL, 'select 5'), (2, 'NOSUCHCODE', 'T', '+', '0', 'TEST', NULL, NULL), " &
            "(3, 'CURRENT', 'FN', '+', '0', 'TEST', 'CURRENT', NULL), (1, NULL, 'V', '+', '0', 'TEST400', '5', NULL), " &
            "(1, '7', 'V', '+', '0', 'TEST1600', NULL, NULL)")
        PopulateConfigTable("TEST", "kaplink")
        PopulateConfigTable400("TEST400", "kaplink")
        PopulateConfigTable1600("TEST1600", "kaplink")
        Dim amounts As DataTable = filldataset(global_cnn_str, "select RPT, RPTTYPE, RPTAMT, AMT0, AMT7 from EFASS_CONFIG where RPT like 'TEST%' order by RPT, SEQ_NO", "t").Tables(0)
        ' The columns show what each type fills. S2 puts its FLD7 query's 5 in AMT7. The unknown T
        ' code leaves zeros. FN writes the same amount to RPTAMT and AMT0. The 1600 V row takes
        ' its RPTCODE 7 as RPTAMT. The 400 V row takes FLD0's 5 as AMT0.
        Assert.Equal("TEST S2 0 0 5|TEST T 0 0 0|TEST FN -400000 -400000 0|TEST1600 V 7 0 0|TEST400 V 0 5 0",
                     String.Join("|", amounts.Rows.Cast(Of DataRow).Select(Function(row) String.Join(" ", row.ItemArray))))
        ' No message box appears, so none of the five cases, the unknown code included, is
        ' reported as an error.
        Assert.Empty(Messages)
    End Sub

    <Fact>
    Public Sub ReportRoutinesShowTheirFailures()
        ' The seven calls hit missing tables and together raise seven message boxes instead of
        ' throwing.
        Populate34x("NOSUCHTABLE", "kaplink", 3)
        Populate100x("NOSUCHTABLE", "kaplink", 3)
        Populate3x1("NOSUCHTABLE", "kaplink", 3)
        Populate36x("NOSUCHTABLE", "kaplink", 3)
        RecalculateTotals("NOSUCHTABLE")
        PopulateMBR700()
        populateMBR710(3)
        Assert.Equal(7, Messages.Count)
    End Sub

    <Fact>
    Public Sub Mbr710RatesAreZeroWhenTheAverageBalanceIsZero()
        ' The 70400 item's balance is zero, so the rates for rows 5 to 10 would have a zero
        ' divisor. The 99 placed in every PERCENT shows which rows were rewritten.
        execute_noaffected("", "create table MBR700 (ITEM_CODE TEXT, AVERAGE_OPENING_AND_CLOSING_BALANCE DOUBLE, INTEREST_PAID_PAYABLE_DURING_MONTHS DOUBLE)")
        execute_noaffected("", "insert into MBR700 values ('70400', 0, 0)")
        execute_noaffected("", "create table MBR710 (SL_NO TEXT, NAIRA DOUBLE, [PERCENT] DOUBLE)")
        For n As Integer = 1 To 10
            execute_noaffected("", "insert into MBR710 values ('" & n & "', 0, 99)")
        Next
        populateMBR710(3)
        Assert.Empty(Messages)
        Assert.Equal(0, filldataset(global_cnn_str, "select * from MBR710 where [PERCENT] <> 0 and SL_NO in ('5', '6', '7', '8', '9', '10')", "t").Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub DateTokensComeFromTheReportingDate()
        ' processSQLString drops the %db%. prefix and quotes the date thirty days after the
        ' reporting date in place of %currentdate+30d%. It also turns %lastmonthrange% into a
        ' between clause.
        Assert.Equal("select 1 from scpf where otmdt > '20261230 ' and x %lastmonthrange%".Replace("%lastmonthrange%", " between 1261001 and 1261031 "), processSQLString("select 1 from %db%.scpf where otmdt > %currentdate+30d% and x %lastmonthrange%", "kaplink"))
    End Sub
End Class

''' <summary>
''' Feeds small text files to the loaders and reads back what they stored in efass_financials and
''' efass_USPARAM.
''' </summary>
Public Class LoadDataTests
    Inherits TestData

    <Fact>
    Public Sub MarkRecordsSetsTheGlLineOfEachListedId()
        Dim lines As String = Path.Combine(Folder, "GLLINECONT.txt")
        ' Spaces around the separator are trimmed, an ID with no matching row is passed over, and
        ' row 1001, which is not listed, keeps an empty LINE.
        File.WriteAllLines(lines, New String() {"2001*L20", "2002 * L21", "NOSUCHID*L99"})
        MarkRecords("*", lines)
        Dim marked As DataTable = filldataset(global_cnn_str, "select ID, LINE from efass_financials order by ID", "t").Tables(0)
        Assert.Equal("1001=|2001=L20|2002=L21", String.Join("|", marked.Rows.Cast(Of DataRow).Select(Function(r) r("ID") & "=" & r("LINE").ToString())))
    End Sub

    <Fact>
    Public Sub LoadersSkipBlankAndShortLines()
        Dim params As String = Path.Combine(Folder, "USPARAM.txt")
        ' Each parameter spans a heading line and an indented criteria line, and the empty line
        ' between the two parameters adds nothing.
        File.WriteAllLines(params, New String() {"CUR  T          Current accounts", "        I05 CA.", "", "SAV  T          Savings accounts", "        I05 SA."})
        loadUSParam(params)
        Assert.Equal("CUR I05 CA.|SAV I05 SA.", String.Join("|", filldataset(global_cnn_str, "select USPARAM, CRITERIA from efass_USPARAM order by USPARAM", "t").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString().Trim() & " " & r(1).ToString().Trim())))
        Dim ledger As String = Path.Combine(Folder, "GLPL.txt")
        ' The amount sits in a 20-character field after column 102. The first line ends before
        ' that field and is dropped, and the stored code gains the GL prefix.
        File.WriteAllLines(ledger, New String() {"1001  CASH IN VAULT, A LINE THAT STOPS BEFORE ITS AMOUNT FIELD", "1002  CASH IN ATM".PadRight(102) & "1234.5".PadLeft(20)})
        loadGlobusData(ledger, "GL", True)
        Assert.Equal("GL1002 1234.5", String.Join("|", filldataset(global_cnn_str, "select LEDGERCODE, AMT from efass_financials", "t").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString().Trim() & " " & r(1).ToString())))
        ' The amounts 500 and 250 sum to 750, so the earlier 1234.5 row no longer counts and the
        ' empty line adds no row.
        File.WriteAllLines(ledger, New String() {"1*A*B*1001*CASH*T*x*x*x*x*x*500", "", "2*A*B*1002*ATM*T*x*x*x*x*x*250"})
        loadGlobusData("*", ledger, True, TypeOfData.GLPL)
        Assert.Equal(750.0, filldataset(global_cnn_str, "select sum(AMT) from efass_financials", "t").Tables(0).Rows(0)(0))
        Assert.Empty(Messages)
    End Sub
End Class
