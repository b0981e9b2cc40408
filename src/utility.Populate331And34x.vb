' Builds report tables in the OLE DB database from rows read over ODBC, and converts amounts
' between currencies using the Efass_ExchangeRates table. Populate331 and Populate34x each empty
' the target table, find the report's rptcode in EFASS_CONFIG under the name from convertDBRtoMBR,
' run a source query over ODBC, and write one row per run of equal scan values, so the query must
' return rows of one scan next to each other. Populate34x takes its query from
' GetSelectionCritList, which builds a grouped sum query from criteria stored in efass_USPARAM.
' getFXDetails and getFXDetailsGlobus map numeric code ranges to a currency, fetch its rate, and
' carry a running USD total through ByRef arguments across calls.
Option Strict Off
Option Explicit On 
Imports System
Imports System.Diagnostics
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Microsoft.VisualBasic

Partial Module utility

    ''' <summary>
    ''' Rebuilds table rpt with one row per scan, holding bank and country, then updates that row
    ''' with per-currency sums and a converted total. No value is returned. Any exception is shown
    ''' and ends the run, and rows written so far remain.
    ''' </summary>
    Function Populate331(ByVal rpt As String, ByVal glib As String)

        ' Stays Nothing when EFASS_CONFIG has no row for the report, and is then handed to
        ' processSQLString as it is.
        Dim rptcode As String
        Dim sql_str As String
        Dim mbr As String

        'the pattern in this report is as follows: SC, totals group by scccy
        'loop for each change of scan, if scn <> current scan
        'write record

        mbr = convertDBRtoMBR(rpt)

        ' a reads the source rows over ODBC and b writes the report table over OLE DB; the CN_
        ' variables are only aliases for these two commands.
        Dim a As OdbcCommand
        Dim CN_ODBC As OdbcCommand

        a = New OdbcCommand
        a.Connection = New OdbcConnection(global_odbc_str)
        a.CommandTimeout = 100000

        a.Connection.Open()

        Dim b As OleDbCommand
        Dim CN_OLEDB As OleDbCommand


        b = New OleDbCommand
        b.Connection = New OleDbConnection(global_cnn_str)
        b.CommandTimeout = 100000

        Dim rs_oledb As OleDbDataReader
        Dim rs_odbc As OdbcDataReader

        b.Connection.Open()


        Try
            CN_OLEDB = b
            Dim whereStr As String
            Dim i As Integer

            ' Running sums of the raw column-3 amounts for the current scan, one per currency;
            ' they are not converted, while fxAllTotals holds the converted sum.
            Dim nairaTotalUSD As Double
            Dim nairaTotalGBP As Double
            Dim nairaTotalEUR As Double
            Dim nairaTotalFRF As Double
            Dim nairaTotalCHF As Double
            Dim nairaTotalCFA As Double
            Dim nairaTotalJPY As Double
            Dim nairaTotalOTHERS As Double
            Dim fxAllTotals As Double

            ' Each string holds a "COLUMN = value," fragment that is rebuilt on every row from the
            ' running sum, so only the latest sum for the scan reaches the UPDATE.
            Dim fxUSDStr, fxGBPStr, fxEURStr, fxFRFStr As String
            Dim fxCHFStr, fxCFAStr, fxJPYStr, fxOthersStr As String
            Dim scanHold, ccyHold, bankHold As String


            'select main details, loop thru and write
            CN_OLEDB.CommandText = "SELECT rptcode FROM EFASS_CONFIG WHERE RPT = ?"
            ' If(mbr, "") binds an empty string when convertDBRtoMBR returns Nothing, instead of a
            ' missing value.
            CN_OLEDB.Parameters.AddWithValue("@RPT", If(mbr, ""))
            rs_oledb = CN_OLEDB.ExecuteReader

            If rs_oledb.HasRows Then
                If rs_oledb.Read() Then
                    rptcode = rs_oledb("rptcode")
                End If
            End If

            rs_oledb.Close()
            ' b is reused for the DELETE, INSERT and UPDATE statements, so its parameters are
            ' cleared here; a leftover value would otherwise be bound to the next statement's
            ' placeholders.
            CN_OLEDB.Parameters.Clear()

            'delete all records of the report

            CN_OLEDB = b
            sql_str = "Delete from " & rpt
            CN_OLEDB.CommandText = sql_str
            CN_OLEDB.ExecuteNonQuery()

            ' prepare critera sql

            CN_ODBC = a
            ' The source query is whatever processSQLString returns for this rptcode and library;
            ' the loop below reads the columns scan, scccy, scshn and the amount at ordinal 3 from
            ' it.
            CN_ODBC.CommandText = processSQLString(rptcode, gLib)

            rs_odbc = CN_ODBC.ExecuteReader

            'read thru rs_odbc and write out scccy totals for each instruction
            If rs_odbc.HasRows() Then
                ' sql_str doubles as a flag: it stays empty until the first scan has built its
                ' UPDATE prefix, which lets the check below skip the flush on the first row.
                scanHold = ""
                bankHold = ""
                ccyHold = ""
                sql_str = ""
                fxAllTotals = 0

                'loop thru
                i = 0
                Do While rs_odbc.Read
                    ' A change of scan closes the previous group. For rows with scans A, A, B, the
                    ' first B row runs the UPDATE for A and then inserts the row for B.
                    If scanHold <> rs_odbc("scan") Then
                        If sql_str <> "" Then
                            'this is not first record
                            'write last record here
                            If nairaTotalUSD <> 0 Then
                                sql_str = sql_str & fxUSDStr
                            End If
                            If nairaTotalGBP <> 0 Then
                                sql_str = sql_str & fxGBPStr
                            End If
                            If nairaTotalEUR <> 0 Then
                                sql_str = sql_str & fxEURStr
                            End If
                            If nairaTotalFRF <> 0 Then
                                sql_str = sql_str & fxFRFStr
                            End If
                            If nairaTotalCFA <> 0 Then
                                sql_str = sql_str & fxCFAStr
                            End If
                            If nairaTotalCHF <> 0 Then
                                sql_str = sql_str & fxCHFStr
                            End If
                            If nairaTotalJPY <> 0 Then
                                sql_str = sql_str & fxJPYStr
                            End If

                            If nairaTotalOTHERS <> 0 Then
                                sql_str = sql_str & fxOthersStr
                            End If

                            sql_str = sql_str & "Total = " & fxAllTotals.ToString & " "
                            CN_OLEDB = b
                            CN_OLEDB.CommandText = sql_str & whereStr
                            CN_OLEDB.ExecuteNonQuery()

                        End If


                        'write the basic details
                        i = i + 1
                        fxUSDStr = ""
                        fxGBPStr = ""
                        fxEURStr = ""
                        fxFRFStr = ""
                        fxCHFStr = ""
                        fxCFAStr = ""
                        fxJPYStr = ""

                        fxOthersStr = ""

                        nairaTotalUSD = 0
                        nairaTotalGBP = 0
                        nairaTotalEUR = 0
                        nairaTotalFRF = 0
                        nairaTotalCHF = 0
                        nairaTotalCFA = 0
                        nairaTotalJPY = 0

                        nairaTotalOTHERS = 0

                        fxAllTotals = 0

                        ' OLE DB binds ? placeholders by position, so the two AddWithValue calls
                        ' must stay in this order: bank receives scshn and country receives scan.
                        sql_str = "Insert into " & rpt & " (sl_no, bank, country) values(" & i.ToString & ", ?, ?)"
                        CN_OLEDB = b
                        CN_OLEDB.CommandText = sql_str
                        CN_OLEDB.Parameters.AddWithValue("@bank", rs_odbc("scshn").ToString)
                        CN_OLEDB.Parameters.AddWithValue("@country", rs_odbc("scan").ToString)
                        CN_OLEDB.ExecuteNonQuery()
                        CN_OLEDB.Parameters.Clear()

                        'build common where string
                        sql_str = "Update " & rpt & " set "
                        ' whereStr is fixed together with the UPDATE prefix, so the flush at the
                        ' next change of scan targets this scan's sl_no.
                        whereStr = " where sl_no = '" & i.ToString & "'"
                    End If
                    System.Diagnostics.Debug.WriteLine(rs_odbc("scan") & " " & rs_odbc("scccy") & " " & rs_odbc("scshn") & " " & rs_odbc.GetString(3))
                    ' The converted total adds the getFX factor for the row's currency times the
                    ' amount read as a string and parsed by CDbl; with a factor of 2 and an amount
                    ' of "150" it grows by 300.
                    fxAllTotals = fxAllTotals + getFX(rs_odbc("scccy")) * CDbl(rs_odbc.GetString(3))
                    ' Currency codes match exactly under the default binary comparison, so any
                    ' code not listed, including lower case or blank, is summed into OTHERS.
                    Select Case rs_odbc("scccy")
                        Case "USD"
                            ' With Option Strict Off, rs_odbc(3) is the same amount column as
                            ' GetString(3) above and is added through late binding.
                            nairaTotalUSD = (nairaTotalUSD + rs_odbc(3))
                            fxUSDStr = "US_DOLLAR = " & nairaTotalUSD & ","
                        Case "GBP"
                            nairaTotalGBP = (nairaTotalGBP + rs_odbc(3))
                            fxGBPStr = "POUND_STERLING = " & nairaTotalGBP & ","
                        Case "EUR"
                            nairaTotalEUR = (nairaTotalEUR + rs_odbc(3))
                            fxEURStr = "EURO = " & nairaTotalEUR & ","
                        Case "FRF"
                            nairaTotalFRF = (nairaTotalFRF + rs_odbc(3))
                            fxFRFStr = "FRENCH_FRANCS = " & nairaTotalFRF & ","
                        Case "CHF"
                            nairaTotalCHF = (nairaTotalCHF + rs_odbc(3))
                            fxCHFStr = "SWISS_FRANCS = " & nairaTotalCHF & ","
                        Case "CFA"
                            nairaTotalCFA = (nairaTotalCFA + rs_odbc(3))
                            fxCFAStr = "CFA = " & nairaTotalCFA & ","
                        Case "JPY"
                            nairaTotalJPY = (nairaTotalJPY + rs_odbc(3))
                            fxJPYStr = "JAPANESE_YEN = " & nairaTotalJPY & ","
                        Case Else
                            nairaTotalOTHERS = (nairaTotalOTHERS + rs_odbc(3))
                            fxOthersStr = "OTHERS = " & nairaTotalOTHERS & ","
                    End Select

                    ' Updated only after the row is processed, so the next row is compared against
                    ' this row's scan.
                    scanHold = rs_odbc("scan")
                    ccyHold = rs_odbc("scccy")
                    bankHold = rs_odbc("scshn")

                Loop

                rs_odbc.Close()

                'write the last record here

                If sql_str <> "" Then
                    'this is not first record
                    'write last record here
                    If nairaTotalUSD <> 0 Then
                        ' This flush handles the final scan, which the change check in the loop
                        ' never reaches; it builds the same fragments as the flush inside the
                        ' loop.
                        sql_str = sql_str & fxUSDStr
                    End If
                    If nairaTotalGBP <> 0 Then
                        sql_str = sql_str & fxGBPStr
                    End If
                    If nairaTotalEUR <> 0 Then
                        sql_str = sql_str & fxEURStr
                    End If
                    If nairaTotalFRF <> 0 Then
                        sql_str = sql_str & fxFRFStr
                    End If
                    If nairaTotalCFA <> 0 Then
                        sql_str = sql_str & fxCFAStr
                    End If
                    If nairaTotalCHF <> 0 Then
                        sql_str = sql_str & fxCHFStr
                    End If
                    If nairaTotalJPY <> 0 Then
                        sql_str = sql_str & fxJPYStr
                    End If

                    If nairaTotalOTHERS <> 0 Then
                        sql_str = sql_str & fxOthersStr
                    End If

                    ' No trailing space here; the space before the WHERE clause is added on the
                    ' next line instead.
                    sql_str = sql_str & "Total = " & fxAllTotals.ToString
                    CN_OLEDB = b
                    CN_OLEDB.CommandText = sql_str & " " & whereStr
                    CN_OLEDB.ExecuteNonQuery()
                End If
            End If

            b.Connection.Close()
            a.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Maps the code to a currency by range. Codes must parse as Int64 or Convert.ToInt64 throws,
    ''' and an unmatched code looks up "xxx", so rate stays 0 unless a row exists for it. fx is
    ''' taken as input and converted to Naira.
    ''' </summary>
    Function getFXDetails(ByVal code As String, ByRef fx As Double, ByRef Naira As Double, ByRef totalUSD As Double) As Double
        Dim c As String
        Select Case Convert.ToInt64(code)
            Case 96010 To 96060
                c = "USD"
            Case 96110 To 96160
                c = "GBP"
            Case 96210 To 96260
                c = "EUR"
            Case 96310 To 96360
                c = "CHF"
            Case 96410 To 96460
                c = "FRF"
            Case 96510 To 96560
                c = "CFA"
            Case 96610 To 96660
                c = "JPY"
            Case 96710 To 96750
                c = "USD"

            ' For these two codes fx is replaced by totalUSD, so they report the USD amount
            ' accumulated by earlier calls that shared the same totalUSD variable.
            Case 96760, 96770
                c = "USD"
                fx = totalUSD

            Case Else
                c = "xxx"
        End Select

        ' Stays 0 when no rate row is found or the rate is null.
        Dim rate As Double = 0

        Dim b As OleDbCommand
        Dim CN_OLEDB As OleDbCommand


        b = New OleDbCommand
        CN_OLEDB = b
        CN_OLEDB.Connection = New OleDbConnection(global_cnn_str)
        CN_OLEDB.CommandTimeout = 1000

        CN_OLEDB.Connection.Open()

        Dim rs_sql As OleDbDataReader

        ' c comes only from the Select Case above, never from the caller, so the literal is one of
        ' the fixed codes or "xxx".
        CN_OLEDB.CommandText = "Select rate from Efass_ExchangeRates where CurrencyCode = '" & c & "'"
        rs_sql = CN_OLEDB.ExecuteReader
        If rs_sql.HasRows Then
            If rs_sql.Read() Then

                If Convert.IsDBNull(rs_sql("rate")) Then
                    rate = 0
                Else
                    rate = CDbl(rs_sql("rate"))
                End If
            End If
        End If
        rs_sql.Close()

        ' For example, fx 10 at rate 400 gives Naira 4000.
        Naira = fx * rate

        Select Case Convert.ToInt64(code)
            ' Only these codes add their own fx into the running total that 96760 and 96770 later
            ' read.
            Case 96050, 96750
                totalUSD = totalUSD + fx
            ' 96770 clears fx and rounds Naira to the nearest thousand: 123456 becomes 123.456,
            ' then 123, then 123000. Math.Round uses banker's rounding by default, so 2500 becomes
            ' 2000.
            Case 96770
                fx = 0
                Naira = Math.Round(Naira / 1000) * 1000

            ' These codes convert the currency's Naira amount back into USD at the USD rate and
            ' add it to the total; at a USD rate of 400, Naira 8000 gives fx 20. rate then holds
            ' the USD rate, which is also what the function returns.
            Case 96160, 96260, 96360, 96460, 96560, 96660
                CN_OLEDB.CommandText = "Select rate from Efass_ExchangeRates where CurrencyCode = 'USD'"
                rs_sql = CN_OLEDB.ExecuteReader
                If rs_sql.HasRows Then
                    If rs_sql.Read() Then
                        If Convert.IsDBNull(rs_sql("rate")) Then
                            rate = 0
                        Else
                            rate = CDbl(rs_sql("rate"))
                        End If
                    End If
                End If
                rs_sql.Close()
                fx = Naira / rate
                totalUSD = totalUSD + fx
        End Select
        b.Connection.Close()

        ' Returns the last rate read, so the caller gets both the rate and the ByRef results.
        Return rate
    End Function

    ''' <summary>
    ''' Same code-to-currency mapping as getFXDetails but in the other direction: Naira is the input
    ''' and fx is derived from it. The parameter order also differs (Naira comes before fx), so
    ''' moving a call between the two functions means reordering its arguments.
    ''' </summary>
    Function getFXDetailsGlobus(ByVal code As String, ByRef Naira As Double, ByRef fx As Double, ByRef totalUSD As Double) As Double
        Dim c As String
        Select Case Convert.ToInt64(code)
            Case 96010 To 96060
                c = "USD"
            Case 96110 To 96160
                c = "GBP"
            Case 96210 To 96260
                c = "EUR"
            Case 96310 To 96360
                c = "CHF"
            Case 96410 To 96460
                c = "FRF"
            Case 96510 To 96560
                c = "CFA"
            Case 96610 To 96660
                c = "JPY"
            Case 96710 To 96750
                c = "USD"
            Case 96760, 96770
                c = "USD"
                fx = totalUSD

            Case Else
                c = "xxx"
        End Select

        Dim rate As Double = 0

        Dim b As OleDbCommand
        Dim CN_OLEDB As OleDbCommand


        b = New OleDbCommand
        CN_OLEDB = b
        CN_OLEDB.Connection = New OleDbConnection(global_cnn_str)
        CN_OLEDB.CommandTimeout = 1000

        CN_OLEDB.Connection.Open()

        Dim rs_sql As OleDbDataReader

        CN_OLEDB.CommandText = "Select rate from Efass_ExchangeRates where CurrencyCode = '" & c & "'"
        rs_sql = CN_OLEDB.ExecuteReader
        If rs_sql.HasRows Then
            If rs_sql.Read() Then

                If Convert.IsDBNull(rs_sql("rate")) Then
                    rate = 0
                Else
                    rate = CDbl(rs_sql("rate"))
                End If
            End If
        End If
        rs_sql.Close()

        ' A missing or null rate gives fx 0 instead of dividing by zero.
        If rate = 0 Then
            fx = 0
        Else
            fx = Naira / rate
        End If



        Select Case Convert.ToInt64(code)
            Case 96050, 96750
                totalUSD = totalUSD + fx
            Case 96770
                fx = 0
                ' Here Naira is rounded in place, so the caller's ByRef variable changes too.
                Naira = Math.Round(Naira / 1000) * 1000

            ' Subtotal codes convert Naira into USD at the USD rate, overwrite fx with the result
            ' and add it to totalUSD, as in getFXDetails.
            Case 96160, 96260, 96360, 96460, 96560, 96660
                CN_OLEDB.CommandText = "Select rate from Efass_ExchangeRates where CurrencyCode = 'USD'"
                rs_sql = CN_OLEDB.ExecuteReader
                If rs_sql.HasRows Then
                    If rs_sql.Read() Then
                        If Convert.IsDBNull(rs_sql("rate")) Then
                            rate = 0
                        Else
                            rate = CDbl(rs_sql("rate"))
                        End If
                    End If
                End If
                rs_sql.Close()
                fx = Naira / rate
                totalUSD = totalUSD + fx
        End Select
        b.Connection.Close()

        Return rate
    End Function

    ''' <summary>
    ''' The query text is returned as an Object, since the function has no As clause; the base
    ''' query's %db% placeholder is passed to processSQLString together with gLib.
    ''' </summary>
    Function GetSelectionCritList(ByVal USparam As String, ByVal gLib As String)

        ' returns full WHERE string for current rptcode(USparam) selection
        ' processes rptcode - get record for given rptcode from config table

        Dim sql_str As String
        Dim crit As String
        Dim period As Integer
        Dim nextPeriod As Integer

        Dim a As New OleDbCommand
        Dim CN_OLEDB As OleDbCommand


        CN_OLEDB = a
        CN_OLEDB.Connection = New OleDbConnection(global_cnn_str)
        CN_OLEDB.CommandTimeout = 100000

        CN_OLEDB.Connection.Open()

        Dim rs_sql As OleDbDataReader

        Try
            ' get selection criteria
            CN_OLEDB = a
            sql_str = "Select * from efass_USPARAM where USparam = ?"
            CN_OLEDB.CommandText = sql_str
            CN_OLEDB.Parameters.AddWithValue("@USparam", If(USparam, ""))
            rs_sql = CN_OLEDB.ExecuteReader

            If rs_sql.HasRows Then
                ' If several rows share the USparam, the criteria of the last row read is used.
                While rs_sql.Read()
                    crit = rs_sql("criteria")
                End While
            End If
            rs_sql.Close()

            'now build the string based on criteria format 
            sql_str = "select scan, sum((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "
            sql_str = processSQLString(sql_str, gLib)

            period = 0
            ' crit is cut at each period, and every segment before a period is passed to
            ' parseUSParam and appended. For "A.B.C" the segments are "A" and "B"; text after the
            ' last period is never parsed, and a leading period stops the loop at once.
            nextPeriod = crit.IndexOf(".")
            While nextPeriod > 0
                'parse string from one past period location to next period location is param + value of nextPeriod - (value of period + 1) is length

                sql_str = sql_str & parseUSParam(crit.Substring(period, (nextPeriod - period)))

                period = nextPeriod + 1
                nextPeriod = crit.IndexOf(".", nextPeriod + 1)
            End While
        Catch ex As Exception
            sql_str = ""
        End Try

        ' This runs after the Try on both the success path and the failure path, so the connection
        ' is closed either way.
        a.Connection.Close()

        ' When no row matched, crit is Nothing and IndexOf throws after the base query is built.
        ' No query is then returned, as GetSelectionCrit does for an unknown code.
        Return If(sql_str = "", "", sql_str & " group by scan")
    End Function

    ''' <summary>
    ''' limitvalue is 10 to the power numberOfZeroes, e.g. 3 gives 1000; a value of 0 or less leaves
    ''' it at 1, so amounts are not scaled.
    ''' </summary>
    Function Populate34x(ByVal rpt As String, ByVal glib As String, ByVal numberOfZeroes As Integer)
        Dim rptcode As String
        Dim repositoryAMO As Object
        Dim jj, limitvalue As Integer
        Dim mbr As String

        mbr = convertDBRtoMBR(rpt)

        limitvalue = 1
        For jj = 1 To numberOfZeroes
            limitvalue = limitvalue * 10
        Next


        Try
            Dim a As New OdbcCommand
            Dim CN_ODBC As OdbcCommand


            CN_ODBC = a
            a.Connection = New OdbcConnection(global_odbc_str)
            a.CommandTimeout = 100000

            a.Connection.Open()

            Dim b As New OleDbCommand
            Dim CN_OLEDB As OleDbCommand

            CN_OLEDB = b
            b.Connection = New OleDbConnection(global_cnn_str)
            b.CommandTimeout = 100000

            ' c is a separate connection so inserts can run while the EFASS_CONFIG reader on b is
            ' still open.
            Dim c As New OleDbCommand
            Dim CN_TRGT As OleDbCommand

            CN_TRGT = c
            c.Connection = New OleDbConnection(global_cnn_str)
            c.CommandTimeout = 100000


            Dim rs_sql As OleDbDataReader
            Dim rs_Entity As OdbcDataReader

            b.Connection.Open()
            c.Connection.Open()

            Dim regularUpdate As String
            'select main details, loop thru and write
            CN_OLEDB = b
            CN_OLEDB.CommandText = "Delete from " & rpt
            CN_OLEDB.ExecuteNonQuery()

            ' get instruction code
            CN_OLEDB = b
            CN_OLEDB.CommandText = "SELECT rptcode FROM EFASS_CONFIG WHERE RPT = ?"
            CN_OLEDB.Parameters.AddWithValue("@RPT", If(mbr, ""))
            rs_sql = CN_OLEDB.ExecuteReader


            If rs_sql.HasRows Then
                rptcode = ""
                ' Every EFASS_CONFIG row for the report runs its own query, and all of them insert
                ' into the same table; iii restarts at 1 for each query.
                While rs_sql.Read()

                    ' rptcode is reused to hold the SQL text. An empty string from
                    ' GetSelectionCritList makes ExecuteReader throw, and the exception ends the
                    ' run at the Catch below.
                    rptcode = GetSelectionCritList(rs_sql("rptcode").ToString, glib)
                    CN_ODBC = a
                    CN_ODBC.CommandText = rptcode
                    rs_Entity = CN_ODBC.ExecuteReader

                    If rs_Entity.HasRows Then
                        Dim breakdownAMO As Double
                        Dim previousScan As String

                        previousScan = ""
                        regularUpdate = ""
                        breakdownAMO = 0

                        Dim iii As Integer = 1

                        While rs_Entity.Read()

                            If previousScan <> rs_Entity("scan") Then
                                ' A group whose sum is zero writes no row and does not advance
                                ' iii.
                                If breakdownAMO <> 0 Then
                                    'grab instruction number where scan code = scan code

                                    Dim instrumentCode As String
                                    Dim instrumentDesc As String

                                    ' GetInstDetails returns the instrument code and fills
                                    ' instrumentDesc through its second argument.
                                    instrumentCode = GetInstDetails(previousScan, instrumentDesc, glib)

                                    Dim firstValue As String = instrumentCode
                                    Dim secondValue As String = instrumentDesc
                                    ' The target columns depend on the report. The range case
                                    ' compares strings, so "MBR365" falls inside it; for those
                                    ' reports the first column gets the running number iii and the
                                    ' description gets the instrument code.
                                    Select Case mbr
                                        Case "MBR346" 'EftSummaryHeader
                                            regularUpdate = "Insert into " & rpt & " (dh_code, dh_name, amount) values(?, ?, ?)"
                                        Case "MBR347" 'EftSummaryLineItem
                                            regularUpdate = "Insert into " & rpt & " (dh_code, dh_name, amount) values(?, ?, ?)"
                                        Case "MBR360" 'InwardSummaryTT
                                            regularUpdate = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount) values(?, ?, ?)"
                                        Case "MBR361" To "MBR368" 'FxCurrency, TrfClaims
                                            regularUpdate = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount) values(?, ?, ?)"
                                            firstValue = iii.ToString
                                            secondValue = instrumentCode
                                        Case Else
                                            regularUpdate = "Insert into " & rpt & " (inst_code, inst_name, amount) values(?, ?, ?)"
                                    End Select
                                    iii = iii + 1

                                    CN_TRGT = c
                                    CN_TRGT.CommandText = regularUpdate
                                    ' c is reused for every insert, so the old parameters are
                                    ' removed before the three positional values are bound.
                                    CN_TRGT.Parameters.Clear()
                                    CN_TRGT.Parameters.AddWithValue("@first", If(firstValue, ""))
                                    CN_TRGT.Parameters.AddWithValue("@second", If(secondValue, ""))
                                    CN_TRGT.Parameters.AddWithValue("@amount", breakdownAMO)
                                    CN_TRGT.ExecuteNonQuery()

                                    breakdownAMO = 0
                                End If
                            End If
                            previousScan = rs_Entity("scan")
                            repositoryAMO = 0

                            Try
                                rs_Entity.GetString(1)
                            Catch exRead As Exception
                            End Try

                            ' A null amount counts as 0. A Decimal value is used as it is;
                            ' anything else goes through Val on its string form, so "12.5abc"
                            ' gives 12.5 and non-numeric text gives 0.
                            If Not Convert.IsDBNull(rs_Entity(1)) Then
                                If rs_Entity("ama").GetType().Name = "Decimal" Then
                                    repositoryAMO = rs_Entity(1)
                                Else
                                    repositoryAMO = Val(rs_Entity.GetString(1))
                                End If
                            End If
                            ' Each row is scaled and rounded before it is summed. With limitvalue
                            ' 1000, two rows of 1400 give 1 + 1 = 2, whereas rounding the sum of
                            ' 2800 would give 3.
                            breakdownAMO = breakdownAMO + Math.Round(repositoryAMO / limitvalue)
                        End While
                        ' Writes the final scan's group, which the change check in the loop never
                        ' flushes.
                        If breakdownAMO <> 0 Then
                            'grab instruction number where scan code = scan code

                            Dim instrumentCode As String
                            Dim instrumentDesc As String

                            instrumentCode = GetInstDetails(previousScan, instrumentDesc, glib)

                            Dim firstValue As String = instrumentCode
                            Dim secondValue As String = instrumentDesc
                            Select Case mbr
                                Case "MBR346" 'EftSummaryHeader
                                    regularUpdate = "Insert into " & rpt & " (dh_code, dh_name, amount) values(?, ?, ?)"
                                Case "MBR347" 'EftSummaryLineItem
                                    regularUpdate = "Insert into " & rpt & " (dh_code, dh_name, amount) values(?, ?, ?)"
                                Case "MBR360" 'InwardSummaryTT
                                    regularUpdate = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount) values(?, ?, ?)"
                                Case "MBR361" To "MBR368" 'FxCurrency, TrfClaims
                                    regularUpdate = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount) values(?, ?, ?)"
                                    firstValue = iii.ToString
                                    secondValue = instrumentCode
                                Case Else
                                    regularUpdate = "Insert into " & rpt & " (inst_code, inst_name, amount) values(?, ?, ?)"
                            End Select

                            CN_TRGT = c
                            CN_TRGT.CommandText = regularUpdate
                            CN_TRGT.Parameters.Clear()
                            CN_TRGT.Parameters.AddWithValue("@first", If(firstValue, ""))
                            CN_TRGT.Parameters.AddWithValue("@second", If(secondValue, ""))
                            CN_TRGT.Parameters.AddWithValue("@amount", breakdownAMO)
                            CN_TRGT.ExecuteNonQuery()
                            breakdownAMO = 0
                        End If
                    End If
                    rs_Entity.Close()
                End While
            End If

            rs_sql.Close()
            a.Connection.Close()
            b.Connection.Close()
            c.Connection.Close()

            ' Called with the report name only after all three connections are closed, and skipped
            ' when any earlier step throws.
            processCrossRefBreakdowns(rpt)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

End Module
