Option Strict Off
Option Explicit On

Imports CrystalDecisions
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared


Imports System.Reflection
Partial Module utility



    ''' <summary>
    ''' Loads a fixed-width text report into efass_financials, one row per ledger line. A line
    ''' counts as a ledger line only when it is longer than 121 characters and does not begin with
    ''' one of the header, title or dashed-rule prefixes tested below. From each such line it takes
    ''' the first four characters as the code, 36 characters from position 6 as the description, and
    ''' 20 characters from position 102 as the amount.
    ''' </summary>
    Public Function loadGlobusData(ByVal filename As String, ByVal ContentType As String, ByVal resetTable As Boolean) As Object

        Dim oledb_cmd As New OleDb.OleDbCommand
        Dim id_str As String
        Dim amt As Object
        Dim desc As String
        Dim sql_str As String
        Try
            Dim upload As Boolean

            oledb_cmd.Connection = New OleDb.OleDbConnection(global_cnn_str)
            ' CommandTimeout is in seconds, so 100000 lets a long delete or insert run for more
            ' than a day before it times out.
            oledb_cmd.CommandTimeout = 100000
            oledb_cmd.Connection.Open()


            ' With resetTable set, every existing row is removed, so the file replaces earlier
            ' data; without it, the rows of this file are added to whatever is already there.
            If resetTable Then
                With oledb_cmd
                    sql_str = "DELETE * FROM  efass_Financials"
                    .CommandText = sql_str
                    .ExecuteNonQuery()

                End With
            End If

            Dim line As String

            ' The file is opened as VB file number 1. The other loaders and MarkRecords use the
            ' same number, so none of these can run while another still has the file open.
            FileOpen(1, filename, OpenMode.Input)

            Do While Not EOF(1)
                line = LineInput(1)
                Debug.WriteLine(line)
                ' upload is cleared on every line, so a skipped line never inserts the values left
                ' over from the previous ledger line.
                upload = False
                ' The length test keeps Substring(102, 20) in range, because that field ends at
                ' index 121 and so needs at least 122 characters.
                If line.Length > 121 And Not line.StartsWith("LINE") And Not line.StartsWith("  RE000010") And Not line.StartsWith("  AREA NAME") And _
                Not line.StartsWith("        TO:") And Not line.StartsWith("----") Then
                    ' The content type is prefixed to the four-character code. For example,
                    ' ContentType "B" and a line starting "1234" give "B1234", and the insert
                    ' below stores it as "B1234 " with a trailing space.
                    id_str = ContentType & line.Substring(0, 4)
                    desc = line.Substring(6, 36)
                    ' This conversion sits outside the inner Try. A non-numeric amount field
                    ' therefore ends the whole load in the outer Catch, and rows inserted before
                    ' it stay in the table.
                    amt = Convert.ToDouble(line.Substring(102, 20))
                    upload = True
                End If
                Debug.WriteLine(line + " : " + sql_str)
                If upload Then
                    ' A failed insert only shows its message, and reading carries on with the next
                    ' line.
                    Try
                        With oledb_cmd
                            sql_str = "Insert into  efass_financials (ledgercode, ledgerdesc, amt) values (?, ?, ?) "
                            .CommandText = sql_str
                            .Parameters.Clear()
                            .Parameters.Add("@ledgercode", id_str & " ")
                            .Parameters.Add("@ledgerdesc", desc.Replace("'", " "))
                            .Parameters.Add("@amt", amt)
                            .ExecuteNonQuery()
                        End With
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                End If

            Loop

            oledb_cmd.Connection.Close()
            FileClose(1)

        Catch ex As Exception
            ' On any failure the file and the connection are both closed here, because the normal
            ' close above is skipped.
            MsgBox(ex.Message)
            FileClose(1)
            oledb_cmd.Connection.Close()
        End Try
    End Function


    ''' <summary>
    ''' Computes the amounts of every non-'C' EFASS_CONFIG line of rpt. For each line it builds a
    ''' main query for rptAmt and up to eight field queries or values for AMT0 to AMT7, then runs
    ''' them. It keeps the results non-negative or non-positive as the type's sign requires, negates
    ''' them when signcomp is "-", and writes each one back by S_N. GetTotals(rpt) runs afterwards.
    ''' </summary>
    Public Function PopulateConfigTableGlobus(ByVal rpt As String, ByVal glib As String)

        Dim fldnm As String
        Dim amt As Object
        Dim updateFld_list As String
        Dim temp_str1 As String
        Dim f_amt_total As Double
        Dim wrk_str As String
        Dim i, max As Integer
        Dim read_cmd As OleDb.OleDbDataReader
        Dim data_cmd, update_cmd As OleDb.OleDbCommand
        Dim fld_str(10) As String
        Dim rpt_cd, sign As String
        Dim signed_amt As Double
        Dim cbs_branch As Long

        amt = 0

        Try

            ' Updates go through their own connection because data_cmd's connection stays busy
            ' with the open reader for the whole loop.
            update_cmd = New OleDb.OleDbCommand
            update_cmd.Connection = New OleDb.OleDbConnection(global_cnn_str)
            update_cmd.CommandTimeout = 10000
            update_cmd.Connection.Open()

            data_cmd = New OleDb.OleDbCommand
            With data_cmd
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 10000



                ''clear the amounts in the EFASS_CONFIG table
                updateFld_list = "update EFASS_CONFIG SET  rptAMT = 0, CBNAMT = 0"
                ' Builds one statement that zeroes rptAMT, CBNAMT and AMT0 through AMT7 on every
                ' line of rpt, including the 'C' lines, which this function never fills in.
                For i = 0 To 7
                    updateFld_list = updateFld_list & ", AMT" & i.ToString.Trim & " = 0"
                Next
                updateFld_list = updateFld_list & " WHERE RPT = ?"
                ' The @RPT parameter stays on data_cmd, so the SELECT below reuses it for its own
                ' single placeholder.
                .Parameters.Add("@RPT", If(rpt, ""))

                .CommandText = updateFld_list
                .ExecuteNonQuery()

                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"
                read_cmd = .ExecuteReader
            End With


            If read_cmd.HasRows Then
                Do While read_cmd.Read
                    ' max is the number of field slots filled for the line, and sign is taken from
                    ' a trailing "+" or "-" on RPTTYPE. For example, "L+" gives sign "+" and the
                    ' type still matches the L case.
                    max = 1
                    sign = ""

                    If read_cmd("RPTTYPE").ToString.EndsWith("+") Then
                        sign = "+"
                    End If

                    If read_cmd("RPTTYPE").ToString.EndsWith("-") Then
                        sign = "-"
                    End If
                    ' Each type fills wrk_str with the main query or value and fld_str(0..max-1)
                    ' with the field queries or values. Each field column that is empty or null
                    ' becomes "", which later stores 0.
                    Select Case read_cmd("RPTTYPE")
                        Case "L", "L+", "L-"

                            ' For L lines, the main slot sums the amounts of the ledger code held
                            ' in rptcode, and each field slot sums the ledger code held in its fld
                            ' column.
                            wrk_str = "Select sum(amt) from efass_financials where LEDGERCODE= '" & read_cmd("rptcode") & "'"
                            max = 8
                            For i = 0 To max - 1
                                If IsDBNull(read_cmd("fld" & i.ToString.Trim)) Then
                                    fld_str(i) = ""
                                Else
                                    If read_cmd("fld" & i.ToString.Trim).ToString.Trim = "" Then
                                        fld_str(i) = ""
                                    Else
                                        fld_str(i) = "Select sum(amt) from efass_financials where LEDGERCODE= '" & read_cmd("fld" & i.ToString.Trim).ToString.Trim & "'"
                                    End If
                                End If

                            Next

                        Case "LC"
                            ' For LC lines, rpt_cd holds a sum filtered on LINE (which MarkRecords
                            ' sets). Each field column holds an extra condition that is passed
                            ' through processSQLString and joined to rpt_cd with AND further down.
                            rpt_cd = "Select sum(amt) from efass_financials where LINE= '" & read_cmd("rptcode") & "'"
                            max = 8
                            For i = 0 To max - 1
                                If IsDBNull(read_cmd("fld" & i.ToString.Trim)) Then
                                    fld_str(i) = ""
                                Else
                                    If read_cmd("fld" & i.ToString.Trim).ToString.Trim = "" Then
                                        fld_str(i) = ""
                                    Else
                                        fld_str(i) = read_cmd("fld" & i.ToString.Trim).ToString.Trim
                                        fld_str(i) = processSQLString(fld_str(i), glib)
                                    End If

                                End If

                            Next

                        Case "A"

                            rpt_cd = read_cmd("rptcode")
                            ' rptcode is cut at fixed positions and needs at least 15 characters.
                            ' For example, "0001-000123-001" gives scab '0001', scan '000123' and
                            ' scas '001'. The %db% placeholder is handed to processSQLString
                            ' together with glib.
                            temp_str1 = "Select sum((scbal + scsuma)/100) from %db%.scpf where scab = '" & rpt_cd.Substring(0, 4) & _
                                   "' and scan = '" & rpt_cd.Substring(5, 6) & _
                                   "' and scas = '" & rpt_cd.Substring(12, 3) & "'"
                            wrk_str = processSQLString(temp_str1, glib)
                            max = 0
                        Case "V"

                            ' For V lines, the values are used as they are, not queried. Each
                            ' field slot whose column is non-null gets the rptcode value itself,
                            ' and each null one gets "0".
                            If IsDBNull(read_cmd("rptcode")) Then
                                rpt_cd = "0"
                            Else
                                rpt_cd = read_cmd("rptcode")
                            End If

                            wrk_str = rpt_cd
                            max = 8
                            For i = 0 To max - 1
                                fldnm = "FLD" & CStr(i)

                                If IsDBNull(read_cmd("fld" & i.ToString.Trim)) Then
                                    fld_str(i) = "0"
                                Else
                                    fld_str(i) = rpt_cd

                                End If
                            Next i
                        Case "M"
                            ' For M lines, the query reads column fld1 from the table named by
                            ' rptcode, on the row whose key field (from GetRptCodeField) equals
                            ' fld0. Every table except MBR330 has the value multiplied by 1000.
                            If read_cmd("rptcode") = "MBR330" Then
                                wrk_str = "Select " & read_cmd("fld1") & " from " & read_cmd("rptcode") & " where " & GetRptCodeField(read_cmd("rptcode")) & " = '" & read_cmd("fld0") & "'"
                            Else
                                wrk_str = "Select " & read_cmd("fld1") & " * 1000 from " & read_cmd("rptcode") & " where " & GetRptCodeField(read_cmd("rptcode")) & " = '" & read_cmd("fld0") & "'"
                            End If

                            max = 0
                        Case "S"

                            ' For S lines, rptcode and each fld column already hold SQL text, and
                            ' each is passed through processSQLString with glib.
                            If IsDBNull(read_cmd("rptcode")) Then
                                wrk_str = ""
                            Else
                                wrk_str = read_cmd("rptcode")
                                wrk_str = processSQLString(wrk_str, glib)
                            End If
                            max = 8

                            For i = 0 To max - 1

                                If IsDBNull(read_cmd("fld" & i.ToString.Trim)) Then
                                    fld_str(i) = ""
                                Else
                                    fld_str(i) = read_cmd("fld" & i.ToString.Trim)
                                    fld_str(i) = processSQLString(fld_str(i), glib)
                                End If
                            Next
                    End Select

                    ' f_amt_total adds up the slots of this line in the order rptAmt, AMT0, AMT1
                    ' and so on. A slot holding "%total%" receives the sum of the slots before it.
                    f_amt_total = 0

                    ' Slot 0 writes rptAmt from wrk_str, and slot i (1 to max) writes AMT(i-1)
                    ' from fld_str(i-1). For example, max = 8 runs nine slots, rptAmt and AMT0 to
                    ' AMT7.
                    For i = 0 To max
                        Select Case i
                            Case 1 To 9
                                wrk_str = fld_str(i - 1)
                                fldnm = "Amt" & (i - 1).ToString.Trim
                            Case Else
                                fldnm = "rptAmt"
                        End Select
                        ' For LC lines, slot i reads fld_str(i) instead. As a result rptAmt is
                        ' filtered by fld0, AMT0 by fld1, and so on.
                        If read_cmd("rpttype") = "LC" Then
                            wrk_str = fld_str(i)
                        End If

                        Select Case read_cmd("rpttype")

                            Case "V"


                                temp_str1 = wrk_str
                                ' For V lines, the text is converted to a number by late binding.
                                ' For example, rptAmt "100", AMT0 "50" and AMT1 "%total%" store
                                ' 100, 50 and 150.
                                Select Case temp_str1
                                    Case ""
                                        amt = 0
                                    Case "%total%"
                                        amt = f_amt_total
                                    Case Else
                                        amt = wrk_str
                                        f_amt_total = f_amt_total + amt
                                End Select
                            Case Else
                                temp_str1 = wrk_str
                                Select Case temp_str1
                                    Case ""
                                        amt = 0
                                    Case "%total%"
                                        amt = f_amt_total

                                    Case Else
                                        If read_cmd("rpttype") = "LC" Then
                                            ' Joins the LINE filter with the slot's own condition,
                                            ' so the sum covers only rows that match both.
                                            wrk_str = rpt_cd & " AND " & fld_str(i)
                                        End If

                                        With update_cmd
                                            .CommandText = wrk_str
                                            amt = .ExecuteScalar
                                            ' A SUM over no matching rows returns DBNull, which is
                                            ' stored as 0.
                                            If IsDBNull(amt) Then amt = 0
                                        End With
                                        ' The running total is taken before the sign rule below.
                                        ' For example, an "L+" slot of -20 adds -20 to the total
                                        ' but stores 0.
                                        f_amt_total = f_amt_total + amt
                                End Select
                        End Select

                        temp_str1 = sign
                        ' A "+" type keeps only positive amounts and a "-" type keeps only
                        ' negative ones; any other amount is set to 0. For example, "L-" with 500
                        ' stores 0.
                        Select Case temp_str1
                            Case "+"
                                If amt < 0 Then amt = 0
                            Case "-"
                                If amt > 0 Then amt = 0
                            Case Else
                                ''don't set
                        End Select
                        With update_cmd
                            signed_amt = amt
                            ' signcomp "-" negates only the value written to the slot column.
                            ' CBNAMT receives the un-negated amount.
                            If read_cmd("signcomp") = "-" Then
                                signed_amt = Convert.ToDouble(amt) * -1
                            End If

                            ' Only lines whose CBNCODE lies in 96710 to 96750 have the written
                            ' value rounded to 2 decimals.
                            If Val(read_cmd("CBNCODE")) <> 0 Then
                                cbs_branch = Convert.ToInt64(read_cmd("CBNCODE"))
                                Select Case cbs_branch
                                    Case 96710 To 96750
                                        signed_amt = Math.Round(signed_amt, 2)
                                End Select
                            End If

                            ' CBNAMT is overwritten by every slot, so after the loop it holds the
                            ' amount of the line's last slot.
                            wrk_str = "update efass_config SET " & fldnm & " = " & signed_amt & ", CBNAMT = " & amt & " where S_N = " & read_cmd("S_N")

                            .CommandText = wrk_str
                            .ExecuteNonQuery()
                        End With

                    Next i

                Loop

            End If

            read_cmd.Close()

            data_cmd.Connection.Close()
            update_cmd.Connection.Close()


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' GetTotals runs even when the loop above ended in an exception.
        GetTotals(rpt)
    End Function

    ''' <summary>
    ''' Replaces the rows of the table named rpt with the rows of the worksheet named rpt. It reads
    ''' from row 2 down until the first column of a row is empty. Each row supplies mx columns from
    ''' the sheet, and every remaining table column is filled with its zero-based position.
    ''' </summary>
    Public Function PopulateFromExcel(ByVal xlFile As String, ByVal rpt As String)
        Dim values_str As String
        Dim fld_str, value_str As String
        Dim col, curr_row, cols, mx As Integer
        Dim cnn As OleDb.OleDbConnection
        Dim insertCmd As OleDb.OleDbCommand
        Dim oledb_dtr As OleDb.OleDbDataReader
        Dim sql_str As String
        Try
            ' ResetGlobalVariables(rpt) runs first, so the global read in the Type2 test below is
            ' in place before mx is computed.
            Call ResetGlobalVariables(rpt)

            Dim xlApp As Excel.Application = New Excel.ApplicationClass
            Dim xbk As Excel.Workbook
            Dim sheet As Excel.Worksheet
            xbk = xlApp.Workbooks.Open(xlFile)

            ' The worksheet must carry the same name as the report code.
            sheet = xbk.Sheets(rpt)

            CType(sheet, Excel._Worksheet).Activate()


            insertCmd = New OleDb.OleDbCommand

            ' cols is the table's column count. getFldCount returns 0 when the table cannot be
            ' read.
            cols = getFldCount(rpt.Trim)
            With insertCmd


                cnn = New OleDb.OleDbConnection(global_cnn_str)
                cnn.Open()
                ' mx is the number of detail columns read from the sheet. A Type2 report adds
                ' noOfExtraFields to it, and a report missing from efass_rptset gives 0 sheet
                ' columns.
                oledb_dtr = execute_reader("select * from efass_rptset where rptcode = '" & Trim(rpt).Replace("'", "''") & "'", cnn)
                If oledb_dtr.HasRows Then
                    oledb_dtr.Read()
                    mx = oledb_dtr.Item("noOfDetails")
                    If M_RPTSET_RPT_TYPE = "Type2" Then
                        mx = mx + oledb_dtr.Item("noOfExtraFields")
                    End If
                Else
                    mx = 0
                    MsgBox(rpt & " Could not retrieve the number of details. ", MsgBoxStyle.ApplicationModal + MsgBoxStyle.OkOnly, rpt)
                End If

                oledb_dtr.Close()
                cnn.Close()

                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                ' Every existing row of the report table is deleted before the import, so the
                ' sheet replaces its contents.
                sql_str = "delete FROM " & QuoteTableName(rpt)
                .CommandText = sql_str
                .ExecuteNonQuery()
            End With
            ' Row 1 is skipped as the header row.
            curr_row = 2

            col = 1
            ' In VB, comparing with Nothing is also true for an empty string or a numeric 0. A
            ' first column holding 0 therefore ends the import just as an empty cell does.
            While sheet.Cells.Item(curr_row, col).value <> Nothing

                ' Module1.i is a shared module counter used as the loop variable. Column col moves
                ' in step with it, so sheet column n feeds table column n.
                For Module1.i = 1 To mx

                    value_str = value_str & "?,"

                    fld_str = "@" & CStr(col)

                    ' An empty, "" or 0 cell is passed as a single space.
                    If sheet.Cells(curr_row, col).value = Nothing Then
                        values_str = " "
                    Else
                        values_str = CType(sheet.Cells(curr_row, col).value(), String)
                    End If

                    ' For numeric columns, Val keeps only the leading number, and the text is
                    ' formatted to 0 or 2 decimals. For example, "12.3" with 2 decimal places
                    ' gives "12.30".
                    If (get_datatype(Trim(rpt), Module1.i) = "N") Then
                        Try
                            If get_decimalpos(Trim(rpt), Module1.i) = 0 Then
                                values_str = Format(Val(values_str), "###############0")
                            End If
                            If get_decimalpos(Trim(rpt), Module1.i) = 2 Then
                                values_str = Format(Val(values_str), "###################0.00")
                            End If


                        Catch ex As Exception
                            MsgBox("Unexpected data - numeric value expected at position " & Module1.i.ToString & " val = " & values_str)
                        End Try

                    End If

                    ' OleDb binds "?" placeholders by position, so the order of Add calls decides
                    ' the target column; the names are not used for matching.
                    insertCmd.Parameters.Add(fld_str, values_str)
                    col = col + 1
                Next
                Debug.WriteLine("")

                col = 1
                curr_row = curr_row + 1

                ' Fills the table columns that come after the sheet columns. For example, mx = 3
                ' and cols = 5 add the values 3 and 4 as parameters @4 and @5.
                For Module1.i = mx To cols - 1
                    value_str = value_str & "?,"

                    fld_str = "@" & CStr(Module1.i + 1)

                    insertCmd.Parameters.Add(fld_str, Module1.i)
                Next

                With insertCmd
                    ' Removes the trailing comma left by the "?," pieces.
                    value_str = value_str.Substring(0, value_str.Length - 1)
                    sql_str = "insert into " & QuoteTableName(rpt) & " values(" & value_str & ")"
                    .CommandText = sql_str
                    .ExecuteNonQuery()
                    ' Clearing the parameters after each insert lets the next row start again at
                    ' the first placeholder.
                    .Parameters.Clear()
                End With

                value_str = ""

            End While

            xbk.Close()
            xlApp.Quit()
            insertCmd.Connection.Close()


            xlApp = Nothing
            MsgBox("Uploaded " + xlFile + " : " + rpt)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Function


    ''' <summary>
    ''' Counts the columns of the table named rpt by opening a reader on it. The result is 0 if the
    ''' connection or query fails before the count is read.
    ''' </summary>
    Function getFldCount(ByVal rpt As String) As Integer

        Dim cmd As New OleDb.OleDbCommand
        Dim dtr As OleDb.OleDbDataReader
        Dim sql_str As String

        getFldCount = 0
        Try
            With cmd
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()

                sql_str = "SELECT * FROM " & QuoteTableName(rpt)
                .CommandText = sql_str
                dtr = .ExecuteReader
                getFldCount = dtr.FieldCount
                dtr.Close()
                .Connection.Close()
            End With

            Return getFldCount
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Wraps a trimmed table name in square brackets, for example " RPT01 " becomes "[RPT01]". A
    ''' null, blank name, or one containing a bracket or NUL character, raises ArgumentException
    ''' instead.
    ''' </summary>
    Private Function QuoteTableName(ByVal name As String) As String
        Dim tableName As String = If(name, "").Trim
        If tableName.Length = 0 OrElse tableName.IndexOfAny(New Char() {"["c, "]"c, ChrW(0)}) >= 0 Then
            Throw New ArgumentException("Invalid report table name: " & tableName)
        End If
        Return "[" & tableName & "]"
    End Function

    ''' <summary>
    ''' Chooses the column layout used by the delimited overload of loadGlobusData.
    ''' </summary>
    Public Enum TypeOfData
        ACCOUNT
        GLPL
    End Enum
    ''' <summary>
    ''' Loads a delimited file into efass_financials, one row per line. Lines are mapped either as
    ''' account records (22 fields) or as GL/PL records (12 fields), according to typeOfDt.
    ''' </summary>
    Public Function loadGlobusData(ByVal delimeter As String, ByVal filename As String, ByVal ResetTable As Boolean, ByVal typeOfDt As TypeOfData)
        ''Read delimited data

        Dim oledb_cmd As New OleDb.OleDbCommand

        Dim sql_str As String
        Dim items(10) As String
        Dim line As String
        Try


            oledb_cmd.Connection = New OleDb.OleDbConnection(global_cnn_str)
            oledb_cmd.CommandTimeout = 100000
            oledb_cmd.Connection.Open()


            ' As in the fixed-width loader, a reset empties the table first; otherwise the rows
            ' are appended.
            If ResetTable Then
                With oledb_cmd
                    sql_str = "DELETE * FROM  efass_Financials"
                    .CommandText = sql_str
                    .ExecuteNonQuery()

                End With
            End If

            FileOpen(1, filename, OpenMode.Input)


            Do While Not EOF(1)
                line = LineInput(1)
                Debug.WriteLine(line)
                items = line.Split(delimeter)
                ' A blank or short line has fewer fields than its type reads and is skipped.
                If items.Length < IIf(typeOfDt = TypeOfData.ACCOUNT, 22, 12) Then Continue Do

                With oledb_cmd
                    Select Case typeOfDt
                        ' ACCOUNT lines store field 0 as both LEDGERCODE and ID, and field 12 as
                        ' both LEDGERDESC and custName. Fields 1 to 21 fill the remaining columns
                        ' in order.
                        Case TypeOfData.ACCOUNT
                            sql_str = "Insert into  efass_financials (LEDGERCODE, ID, LEDGERDESC, coyCode, coyMne, contractType, contractID, custNo, category, AMT, sector, industry, valueDate, expiryDate, custName, ccy, exRate, AccOff, DateOpened, AccStatus, Prin, intRate, title, address) values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                            .Parameters.Clear()
                            .Parameters.Add("@LEDGERCODE", items(0))
                            .Parameters.Add("@ID", items(0))
                            .Parameters.Add("@LEDGERDESC", items(12))
                            .Parameters.Add("@coyCode", items(1))
                            .Parameters.Add("@coyMne", items(2))
                            .Parameters.Add("@contractType", items(3))
                            .Parameters.Add("@contractID", items(4))
                            .Parameters.Add("@custNo", items(5))
                            .Parameters.Add("@category", items(6))
                            ' Val turns non-numeric text into 0 rather than raising an error, so
                            ' bad amounts load as 0.
                            .Parameters.Add("@AMT", Val(items(7)))
                            .Parameters.Add("@sector", items(8))
                            .Parameters.Add("@industry", items(9))
                            .Parameters.Add("@valueDate", items(10))
                            .Parameters.Add("@expiryDate", items(11))
                            .Parameters.Add("@custName", items(12))
                            .Parameters.Add("@ccy", items(13))
                            .Parameters.Add("@exRate", Val(items(14)))
                            .Parameters.Add("@AccOff", items(15))
                            .Parameters.Add("@DateOpened", items(16))
                            .Parameters.Add("@AccStatus", items(17))
                            .Parameters.Add("@Prin", Val(items(18)))
                            .Parameters.Add("@intRate", Val(items(19)))
                            .Parameters.Add("@title", items(20))
                            .Parameters.Add("@address", items(21))

                        ' GLPL lines take LEDGERCODE and contractID from field 3, ID from field 0,
                        ' and AMT from field 11. The account-only columns are filled with blanks
                        ' and exRate with "0".
                        Case TypeOfData.GLPL
                            sql_str = "Insert into  efass_financials (LEDGERCODE, ID, LEDGERDESC, coyCode, coyMne, contractType, contractID, custNo, category, AMT, sector, industry, valueDate, expiryDate, custName, ccy, exRate) values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                            .Parameters.Clear()
                            .Parameters.Add("@LEDGERCODE", items(3))
                            .Parameters.Add("@ID", items(0))
                            .Parameters.Add("@LEDGERDESC", items(4))
                            .Parameters.Add("@coyCode", items(1))
                            .Parameters.Add("@coyMne", items(2))
                            .Parameters.Add("@contractType", items(5))
                            .Parameters.Add("@contractID", items(3))
                            .Parameters.Add("@custNo", "")
                            .Parameters.Add("@category", "")
                            .Parameters.Add("@AMT", Val(items(11)))
                            .Parameters.Add("@sector", "")
                            .Parameters.Add("@industry", "")
                            .Parameters.Add("@valueDate", "")
                            .Parameters.Add("@expiryDate", "")
                            .Parameters.Add("@custName", "")
                            .Parameters.Add("@ccy", "")
                            .Parameters.Add("@exRate", "0")


                    End Select

                    .CommandText = sql_str
                    ' Any insert failure is not caught per line; it jumps to the outer Catch and
                    ' stops the load, keeping the rows already inserted.
                    .ExecuteNonQuery()

                End With
            Loop

            oledb_cmd.Connection.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            ' Finally closes file number 1 whether the load ended normally or not.
            FileClose(1)
        End Try
    End Function




    ''' <summary>
    ''' True when the efass_rptset row of rpt has an external source (EXTSOURCE "Y"). reporttype
    ''' then holds its DATASOURCE (for example EXCEL) and data_source its DATABASE (the file).
    ''' </summary>
    Public Function GetDataSource(ByVal rpt As String, ByRef reporttype As String, ByRef data_source As String, ByRef library As String, ByRef file As String, ByRef member As String) As Boolean
        ' library, file and member are never assigned. When the result is False, reporttype and
        ' data_source also keep the values the caller passed in.
        Dim cnn As New OleDb.OleDbConnection(global_cnn_str)
        Dim dtr As OleDb.OleDbDataReader
        Dim cmd As New OleDb.OleDbCommand("select * from efass_rptset where rptcode = ?", cnn)
        GetDataSource = False
        cnn.Open()
        cmd.Parameters.Add("@rptcode", Trim(rpt))
        dtr = cmd.ExecuteReader()
        If dtr.Read() Then
            ' Appending "" turns a DBNull column into an empty string before the trim and compare.
            If Trim(dtr.Item("EXTSOURCE") & "") = "Y" Then
                reporttype = Trim(dtr.Item("DATASOURCE") & "")
                data_source = Trim(dtr.Item("DATABASE") & "")
                GetDataSource = True
            End If
        End If
        dtr.Close()
        cnn.Close()
    End Function

    ''' <summary>
    ''' Fills the table of rpt again from EFASS_CONFIG, as PopulateTable does, once
    ''' RoundupConfigEntries has rounded the config lines. Every number column of the table is
    ''' then rounded to digits places.
    ''' </summary>
    Public Function PopulateTableRounded(ByVal rpt As String, ByVal digits As Integer)
        Dim cnn As New OleDb.OleDbConnection(global_cnn_str)
        Dim dtr As OleDb.OleDbDataReader
        Dim col As Integer
        Dim sql_str As String = ""
        Dim cmd As New OleDb.OleDbCommand("", cnn)
        ' PopulateTable(rpt) runs before the rounding, so the rounding applies to the freshly
        ' filled values.
        PopulateTable(rpt)
        cnn.Open()
        dtr = execute_reader("select * from " & QuoteTableName(rpt), cnn)
        For col = 0 To dtr.FieldCount - 1
            ' Only Double and Decimal columns are rounded. Columns of any other type, including
            ' Single and integer columns, are left as they are.
            If dtr.GetFieldType(col) Is GetType(Double) Or dtr.GetFieldType(col) Is GetType(Decimal) Then
                sql_str = sql_str & ", [" & dtr.GetName(col) & "] = round([" & dtr.GetName(col) & "], ?)"
                ' A separate @digits parameter is added for each rounded column, because each
                ' round(..., ?) has its own positional placeholder. For example, columns A and B
                ' give "[A] = round([A], ?), [B] = round([B], ?)" with two parameters.
                cmd.Parameters.Add("@digits", digits)
            End If
        Next
        dtr.Close()
        If sql_str <> "" Then
            ' Substring(2) removes the leading ", " of the first assignment.
            cmd.CommandText = "update " & QuoteTableName(rpt) & " set " & sql_str.Substring(2)
            cmd.ExecuteNonQuery()
        End If
        cnn.Close()
    End Function

    ''' <summary>
    ''' Reads the delimited GL-line file, each line "ID" & delimeter & "LINE", and sets LINE on
    ''' the efass_financials rows of that ID, which the LC lines of PopulateConfigTableGlobus sum.
    ''' </summary>
    Public Function MarkRecords(ByVal delimeter As String, ByVal filename As String)
        Dim oledb_cmd As New OleDb.OleDbCommand
        Dim items() As String
        Dim line As String
        Try
            oledb_cmd.Connection = New OleDb.OleDbConnection(global_cnn_str)
            oledb_cmd.Connection.Open()
            ' The command text is set once; only the two parameters change from line to line,
            ' added in the same order as the placeholders, LINE then ID.
            oledb_cmd.CommandText = "update efass_financials set LINE = ? where ID = ?"

            FileOpen(1, filename, OpenMode.Input)
            Do While Not EOF(1)
                line = LineInput(1)
                items = line.Split(delimeter)
                ' Lines with fewer than two fields are skipped, and any field after the second is
                ' ignored. An ID with no matching row updates nothing.
                If items.Length > 1 Then
                    oledb_cmd.Parameters.Clear()
                    oledb_cmd.Parameters.Add("@LINE", items(1).Trim)
                    oledb_cmd.Parameters.Add("@ID", items(0).Trim)
                    oledb_cmd.ExecuteNonQuery()
                End If
            Loop
            oledb_cmd.Connection.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            FileClose(1)
        End Try
    End Function

End Module
