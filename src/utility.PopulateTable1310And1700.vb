' Builds two report tables from monthly provision data. The data is read from a SQL source through
' ODBC and the rows are written to a second database through OleDb. Each function clears its
' target table and copies one row per grouped account, with amounts divided by a power of ten. It
' then appends a totals row marked T_99999, computed by summing what it has just written.
' PopulateTable1310 works per branch and can be called repeatedly with the same SNO variable so
' several branches build up in one table, while PopulateTable1700 fills a single table of at most
' 50 accounts. Option Strict Off is what lets the code divide, round and trim reader values typed
' as Object through late binding.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.Odbc

Partial Module utility

    ''' <summary>
    ''' Writes one row per account and classification for a single branch into rpt, then recomputes
    ''' each row's provision and adds a branch totals row. SNO is both the running serial number and
    ''' the reset flag. Passed as 0, it makes the first insert clear the whole table. On return it
    ''' holds the next free serial, so a caller looping over branches keeps all of them in one
    ''' table. Errors end the call, but rows already written stay and SNO reflects them.
    ''' </summary>
    Public Function PopulateTable1310(ByVal rpt As String, ByVal glib As String, ByVal branchCode As String, ByVal branchName As String, ByRef SNO As Integer, ByVal numberOfZeroes As Integer)
        Dim z As Boolean
        Dim divisor As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim cmd1 As Odbc.OdbcCommand

        Dim rsCmd1 As Odbc.OdbcDataReader

        Dim cmd5 As OleDb.OleDbCommand
        Dim rsCmd5 As OleDb.OleDbDataReader
        Dim strSQL As String
        ' Declared without a type, these become Object under Option Strict Off and hold whatever
        ' Math.Round returns for the row's classification.
        Dim lossAmt
        Dim doubtfulAmt
        Dim substandardAmt

        Try
            z = False
            ' divisor is 10 to the power numberOfZeroes. Example: numberOfZeroes = 3 gives 1000,
            ' so a balance of 1,234,567 is written as Math.Round(1234.567) = 1235. With 0 the loop
            ' does not run, divisor stays 1 and amounts pass through unchanged.
            divisor = 1
            For j = 1 To numberOfZeroes
                divisor = divisor * 10
            Next j
            cmd1 = New Odbc.OdbcCommand
            With cmd1
                .Connection() = New Odbc.OdbcConnection(global_sql_str)
                .Connection.Open()
                .CommandTimeout = 100000
                ' Sets the session's date order to day/month/year on the same connection the query
                ' then uses, so a rundate supplied as text is parsed day-first; a query on a
                ' different connection would not see this setting.
                strSQL = "set dateformat dmy"
                .CommandText = strSQL
                .ExecuteNonQuery()
                ' Grouping by scan and Classification means an account whose rows carry two
                ' classifications produces two output rows. Rows classified 'P' are excluded.
                ' originalLimit and required are multiplied by -1 to flip their sign. sum(balance)
                ' is returned three times, as balance, prin and nonPerf, and accrued interest is
                ' fixed at 0.
                strSQL = "SELECT SCAN, '0000' AS borrowerCode, min(accountName) as cust, min(facilityType) as typeOfAC, " & _
                    "sum(originalLimit)  * -1 as originalLimit, max(dategranted) as dategranted, " & _
                    "max(originalExpiry) as originalExpiry, sum(balance) as balance, sum(balance) as prin, 0 as AccInt, " & _
                    "sum(balance) as nonPerf, max(lastcreditDate) as lastcreditDate, sum(required) * -1 as provision, " & _
                    "min(Classification) as Classification " & _
                    "from tblMonthlyProvisions" & _
                " where (not classification = 'P')" & _
                    " and rundate = ?" & _
                    " and branch = ? group by scan, Classification order by scan"
                .CommandText = strSQL
                ' ODBC binds ? placeholders by position, so these must be added in the order
                ' rundate then branch; the parameter names are not matched against the SQL.
                .Parameters.Add("@rundate", AS_AT)
                .Parameters.Add("@branchname", branchName)
                rsCmd1 = .ExecuteReader
            End With
            ' z records whether the branch had any rows. Without rows nothing is inserted and the
            ' totals step is skipped, so an empty branch leaves no totals row and SNO is
            ' unchanged.
            If rsCmd1.HasRows Then
                z = True
                Do While rsCmd1.Read
                    substandardAmt = 0
                    doubtfulAmt = 0
                    lossAmt = 0
                    ' Only one of substandardAmt, doubtfulAmt and lossAmt is set per row. A
                    ' classification other than S, D or L leaves all three at zero, and a NULL
                    ' classification throws on Trim.
                    Select Case rsCmd1.Item("Classification").Trim
                        Case "S"
                            ' Math.Round with no mode argument rounds halves to the even
                            ' neighbour, so 2.5 becomes 2 and 3.5 becomes 4; the second Round
                            ' leaves the already rounded value unchanged.
                            substandardAmt = Math.Round(rsCmd1.Item("balance") / divisor)
                            substandardAmt = Math.Round(substandardAmt)
                        Case "D"
                            doubtfulAmt = Math.Round(rsCmd1.Item("balance") / divisor)
                            doubtfulAmt = Math.Round(doubtfulAmt)
                        Case "L"
                            lossAmt = Math.Round(rsCmd1.Item("balance") / divisor)
                            lossAmt = Math.Round(lossAmt)
                    End Select
                    cmd = New OleDb.OleDbCommand
                    With cmd
                        ' Each row opens and closes its own OleDb connection to the target
                        ' database while the ODBC reader stays open on the source.
                        .Connection = New OleDb.OleDbConnection(global_cnn_str)
                        .Connection.Open()
                        .CommandTimeout = 100000
                        ' Only the first row of the first call in a sequence sees SNO = 0, so the
                        ' table is emptied once and later branches append to it.
                        If SNO = 0 Then
                            strSQL = "delete from " & rpt
                            .CommandText = (strSQL)
                            .ExecuteNonQuery()
                            SNO = 1
                        End If
                        ' Nineteen positional placeholders. The Parameters.Add calls below must
                        ' stay in exactly this column order, because OleDb binds by position and
                        ' ignores the names.
                        strSQL = "INSERT INTO " & rpt & " (SL_NO, ACC_NO, CRMS_BORROWERS_CODE_NO, " & _
                                    " NAME_OF_CUSTOMER_OR_ACCOUNT_TITLE, TYPE_OF_ACCOUNT, DATE_FACILITY_GRANTED," & _
                                    " LIMIT_OF_FACILITY_AUTHORISATION, ORIGINAL_EXPIRY_DATE," & _
                                    " BALANCE_ON_ACCOUNT_AS_AT_QUARTER_ENDED, PRINCIPAL_REPAYMENT_UNPAID_TO_DATE," & _
                                    " ACCRUED_INTEREST_UNPAID_TO_DATE, TOTAL_NON_PERFORMING_CREDITS," & _
                                    " DATE_OF_LAST_LODGEMENT_OR_CREDIT_OPERATION, BRANCHS_PROVISION, SUBSTANDARD," & _
                                    "DOUBTFULL, LOSS, BRANCHCODE, BRANCHNAME) VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                        .CommandText = strSQL
                        .Parameters.Add("@SL_NO", SNO.ToString)
                        .Parameters.Add("@ACC_NO", rsCmd1.Item("scan"))
                        .Parameters.Add("@CRMS_BORROWERS_CODE_NO", rsCmd1.Item("borrowerCode"))
                        .Parameters.Add("@NAME_OF_CUSTOMER_OR_ACCOUNT_TITLE", rsCmd1.Item("cust"))
                        .Parameters.Add("@TYPE_OF_ACCOUNT", rsCmd1.Item("typeOfAC"))
                        .Parameters.Add("@DATE_FACILITY_GRANTED", rsCmd1.Item("dategranted"))
                        .Parameters.Add("@LIMIT_OF_FACILITY_AUTHORISATION", Math.Round(rsCmd1.Item("originalLimit") / divisor))
                        .Parameters.Add("@ORIGINAL_EXPIRY_DATE", rsCmd1.Item("originalExpiry"))
                        .Parameters.Add("@BALANCE_ON_ACCOUNT_AS_AT_QUARTER_ENDED", Math.Round(rsCmd1.Item("balance") / divisor))
                        .Parameters.Add("@PRINCIPAL_REPAYMENT_UNPAID_TO_DATE", Math.Round(rsCmd1.Item("prin") / divisor))
                        .Parameters.Add("@ACCRUED_INTEREST_UNPAID_TO_DATE", Math.Round(rsCmd1.Item("AccInt") / divisor))
                        .Parameters.Add("@TOTAL_NON_PERFORMING_CREDITS", Math.Round(rsCmd1.Item("nonPerf") / divisor))
                        .Parameters.Add("@DATE_OF_LAST_LODGEMENT_OR_CREDIT_OPERATION", rsCmd1.Item("lastcreditDate"))
                        ' This scaled provision is overwritten by the UPDATE after the loop, so
                        ' the value stored here does not survive the call.
                        .Parameters.Add("@BRANCHS_PROVISION", Math.Round(rsCmd1.Item("provision") / divisor))
                        .Parameters.Add("@SUBSTANDARD", substandardAmt)
                        .Parameters.Add("@DOUBTFULL", doubtfulAmt)
                        .Parameters.Add("@LOSS", lossAmt)
                        .Parameters.Add("@BRANCHCODE", branchCode)
                        .Parameters.Add("@BRANCHNAME", branchName)
                        .ExecuteNonQuery()
                        .Parameters.Clear()
                        .Connection.Close()
                    End With
                    ' The serial advances only after an insert succeeds; the totals row written
                    ' later does not consume a number.
                    SNO = SNO + 1
                Loop
            Else
                z = False
            End If

            rsCmd1.Close()
            cmd1.Connection.Close()
            cmd1.Parameters.Clear()
            If z Then
                cmd5 = New OleDb.OleDbCommand
                With cmd5
                    .Connection = New OleDb.OleDbConnection(global_cnn_str)
                    .Connection.Open()
                    .CommandTimeout = 100000
                    ' Recomputes provision for every row of this branch as 10% of substandard, 50%
                    ' of doubtful and all of loss. Example: SUBSTANDARD 1000, DOUBTFULL 400, LOSS
                    ' 50 gives 100 + 200 + 50 = 350. It runs before this call's totals row is
                    ' inserted, so the totals carry the recomputed figures and that totals row is
                    ' not itself recalculated.
                    strSQL = "UPDATE " & rpt & " Set BRANCHS_PROVISION = SUBSTANDARD * 0.1 + DOUBTFULL * 0.5 + LOSS  where branchcode = ?"
                    .CommandText = (strSQL)
                    .Parameters.Add("@branchcode", branchCode)
                    .ExecuteNonQuery()
                    ' The branchcode parameter added for the UPDATE is still attached to cmd5, so
                    ' it also binds to this query's ?. Clearing the parameters between the two
                    ' statements would leave the placeholder unbound. Aggregates without GROUP BY
                    ' return exactly one row, so the loop below runs once.
                    strSQL = "select sum(BALANCE_ON_ACCOUNT_AS_AT_QUARTER_ENDED), sum(PRINCIPAL_REPAYMENT_UNPAID_TO_DATE)," & _
                    " sum(ACCRUED_INTEREST_UNPAID_TO_DATE), sum(TOTAL_NON_PERFORMING_CREDITS), sum(BRANCHS_PROVISION), sum(SUBSTANDARD),sum(DOUBTFULL), sum(LOSS) from " & rpt & " where branchcode = ?"
                    .CommandText = strSQL
                    rsCmd5 = .ExecuteReader
                End With
                If rsCmd5.HasRows Then
                    Do While rsCmd5.Read
                        Dim bv, pr, ai, nonP, pr1, sbs, dbt, lss As Double
                        ' Sums over no matching rows come back as NULL, so each is read through NZ
                        ' with 0 as the default before being bound as a Double.
                        bv = NZ(rsCmd5.Item(0), 0)
                        pr = NZ(rsCmd5.Item(1), 0)
                        ai = NZ(rsCmd5.Item(2), 0)
                        nonP = NZ(rsCmd5.Item(3), 0)
                        pr1 = NZ(rsCmd5.Item(4), 0)
                        sbs = NZ(rsCmd5.Item(5), 0)
                        dbt = NZ(rsCmd5.Item(6), 0)
                        lss = NZ(rsCmd5.Item(7), 0)
                        cmd = New OleDb.OleDbCommand
                        With cmd
                            .Connection = New OleDb.OleDbConnection(global_cnn_str)
                            .Connection.Open()
                            .CommandTimeout = 100000
                            If SNO = 0 Then
                                strSQL = "delete from " & rpt
                                .CommandText = (strSQL)
                                .ExecuteNonQuery()
                                SNO = 1
                            End If
                            strSQL = "INSERT INTO " & rpt & " (SL_NO, ACC_NO, CRMS_BORROWERS_CODE_NO, " & _
                                       " NAME_OF_CUSTOMER_OR_ACCOUNT_TITLE, TYPE_OF_ACCOUNT, DATE_FACILITY_GRANTED," & _
                                       " LIMIT_OF_FACILITY_AUTHORISATION, ORIGINAL_EXPIRY_DATE, BALANCE_ON_ACCOUNT_AS_AT_QUARTER_ENDED," & _
                                       " PRINCIPAL_REPAYMENT_UNPAID_TO_DATE, ACCRUED_INTEREST_UNPAID_TO_DATE," & _
                                       " TOTAL_NON_PERFORMING_CREDITS, DATE_OF_LAST_LODGEMENT_OR_CREDIT_OPERATION, BRANCHS_PROVISION," & _
                                       " SUBSTANDARD,DOUBTFULL, LOSS, BRANCHCODE, BRANCHNAME)" & _
                                       " VALUES (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                            .CommandText = (strSQL)
                            ' The totals row is marked by the fixed serial T_99999 instead of a
                            ' number. It uses AS_AT for every date column and 0 for the
                            ' descriptive columns, and one is written per branch call.
                            .Parameters.Add("@SL_NO", "T_99999")
                            .Parameters.Add("@ACC_NO", "0")
                            .Parameters.Add("@CRMS_BORROWERS_CODE_NO", "0")
                            .Parameters.Add("@NAME_OF_CUSTOMER_OR_ACCOUNT_TITLE", "0")
                            .Parameters.Add("@TYPE_OF_ACCOUNT", "0")
                            .Parameters.Add("@DATE_FACILITY_GRANTED", AS_AT)
                            .Parameters.Add("@LIMIT_OF_FACILITY_AUTHORISATION", "0")
                            .Parameters.Add("@ORIGINAL_EXPIRY_DATE", AS_AT)
                            .Parameters.Add("@BALANCE_ON_ACCOUNT_AS_AT_QUARTER_ENDED", bv)
                            .Parameters.Add("@PRINCIPAL_REPAYMENT_UNPAID_TO_DATE", pr)
                            .Parameters.Add("@ACCRUED_INTEREST_UNPAID_TO_DATE", ai)
                            .Parameters.Add("@TOTAL_NON_PERFORMING_CREDITS", nonP)
                            .Parameters.Add("@DATE_OF_LAST_LODGEMENT_OR_CREDIT_OPERATION", AS_AT)
                            .Parameters.Add("@BRANCHS_PROVISION", pr1)
                            .Parameters.Add("@SUBSTANDARD", sbs)
                            .Parameters.Add("@DOUBTFULL", dbt)
                            .Parameters.Add("@LOSS", lss)
                            .Parameters.Add("@BRANCHCODE", branchCode)
                            .Parameters.Add("@BRANCHNAME", branchName)


                            .ExecuteNonQuery()
                            .Parameters.Clear()
                            .Connection.Close()
                        End With
                    Loop
                Else

                End If
                rsCmd5.Close()
                cmd5.Connection.Close()
                cmd5.Parameters.Clear()
            End If
        Catch ex As Exception
            ' Failures are shown to the user and swallowed. The function has no return statement,
            ' so callers get Nothing whether or not it succeeded.
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills rpt with the run date's accounts, one row per scan in ascending order of summed
    ''' balance, and stops after 50 rows. It then appends a totals row. Unlike PopulateTable1310, it
    ''' has no branch filter and clears the table on its first insert using the local counter i,
    ''' which starts at 0.
    ''' </summary>
    Public Function PopulateTable1700(ByVal rpt As String, ByVal glib As String, ByVal numberOfZeroes As Integer, ByVal noOfRec As Integer)
        Dim z As Boolean
        Dim divisor As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim cmd1 As Odbc.OdbcCommand

        Dim rsCmd1 As Odbc.OdbcDataReader

        Dim cmd5 As OleDb.OleDbCommand
        Dim rsCmd5 As OleDb.OleDbDataReader
        Dim strSQL As String
        Dim i As Integer
        Dim TotalC, TDeriv, TInvest, TConting, TExpo As Double

        Try
            z = False
            divisor = 1
            For j = 1 To numberOfZeroes
                divisor = divisor * 10
            Next j
            cmd1 = New Odbc.OdbcCommand
            With cmd1
                .Connection() = New Odbc.OdbcConnection(global_sql_str)
                .Connection.Open()
                .CommandTimeout = 100000
                strSQL = "set dateformat dmy"
                .CommandText = strSQL
                .ExecuteNonQuery()
                ' Grouping only by scan gives one row per account across all branches.
                ' Classification is selected but not read below. The ascending order on balance
                ' decides which accounts fall within the 50-row limit.
                strSQL = "SELECT '0000' AS borrowerCode, '0000' as rcNo,  min(accountName) as cust, min(cbnsector) as cbnsector, sum(balance) as balance, min(Classification) as Classification from tblMonthlyProvisions where rundate = ?" & _
                    " group by scan order by balance asc"
                .CommandText = strSQL
                .Parameters.Add("@rundate", AS_AT)
                rsCmd1 = .ExecuteReader
            End With
            If rsCmd1.HasRows Then
                z = True
                Do While rsCmd1.Read
                    cmd = New OleDb.OleDbCommand
                    With cmd
                        .Connection = New OleDb.OleDbConnection(global_cnn_str)
                        .Connection.Open()
                        .CommandTimeout = 100000
                        ' i is 0 only before the first insert, so the table is emptied exactly
                        ' once and the first row gets serial 1.
                        If i = 0 Then
                            strSQL = "delete from " & rpt
                            .CommandText = (strSQL)
                            .ExecuteNonQuery()
                            i = 1
                        End If
                        strSQL = "INSERT INTO " & rpt & " (SL_NO, NAME, SECTOR, " & _
                                    " CRMS_BORROWERS_NO, RC_BR_SR_NO, TOTAL, CLASSIFIED_AS_NPA, DEBT_INSTRUMENTS, INVESTMENTS," & _
                                    " CONTINGENT_LIABILITIES_20_PERCENT_OF_VALUE, TOTAL_EXPOSURE ) VALUES (?,?,?,?,?,?,?,?,?,?,?)"
                        .CommandText = strSQL
                        .Parameters.Add("@SL_NO", i.ToString)
                        .Parameters.Add("@NAME", rsCmd1.Item("cust"))
                        .Parameters.Add("@SECTOR", rsCmd1.Item("cbnsector"))
                        .Parameters.Add("@CRMS_BORROWERS_NO", rsCmd1.Item("borrowerCode"))
                        .Parameters.Add("@RC_BR_SR_NO", rsCmd1.Item("rcNo"))
                        ' TOTAL and TOTAL_EXPOSURE receive the same scaled balance, while the NPA,
                        ' debt, investment and contingent columns are written as 0.
                        .Parameters.Add("@TOTAL", Math.Round(rsCmd1.Item("balance") / divisor))
                        .Parameters.Add("@CLASSIFIED_AS_NPA", "0")
                        .Parameters.Add("@DEBT_INSTRUMENTS", "0")
                        .Parameters.Add("@INVESTMENTS", "0")
                        .Parameters.Add("@CONTINGENT_LIABILITIES_20_PERCENT_OF_VALUE", "0")
                        .Parameters.Add("@TOTAL_EXPOSURE", Math.Round(rsCmd1.Item("balance") / divisor))
                        .ExecuteNonQuery()
                        .Parameters.Clear()
                        .Connection.Close()
                    End With
                    i = i + 1
                    ' After the 50th insert i is 51, so at most 50 accounts are written. The
                    ' totals block then finds i non-zero and does not clear the table.
                    If i > 50 Then
                        Exit Do
                    End If
                Loop
            Else
                z = False
            End If

            rsCmd1.Close()
            cmd1.Connection.Close()
            cmd1.Parameters.Clear()
            If z Then
                cmd5 = New OleDb.OleDbCommand
                With cmd5
                    .Connection = New OleDb.OleDbConnection(global_cnn_str)
                    .Connection.Open()
                    .CommandTimeout = 100000
                    ' Sums the whole table with no filter. Because the table was emptied at the
                    ' first insert, this covers only the rows just written, so the debt,
                    ' investment and contingent sums come out as 0 and the two totals match.
                    strSQL = "select sum(TOTAL), sum(TOTAL_EXPOSURE), sum(DEBT_INSTRUMENTS), " & _
                    " sum(INVESTMENTS), sum(CONTINGENT_LIABILITIES_20_PERCENT_OF_VALUE) from " & rpt
                    .CommandText = strSQL
                    rsCmd5 = .ExecuteReader
                End With
                If rsCmd5.HasRows Then
                    Do While rsCmd5.Read
                        TotalC = NZ(rsCmd5.Item(0), 0)
                        TExpo = NZ(rsCmd5.Item(1), 0)
                        TDeriv = NZ(rsCmd5.Item(2), 0)
                        TInvest = NZ(rsCmd5.Item(3), 0)
                        TConting = NZ(rsCmd5.Item(4), 0)
                        cmd = New OleDb.OleDbCommand
                        With cmd
                            .Connection = New OleDb.OleDbConnection(global_cnn_str)
                            .Connection.Open()
                            .CommandTimeout = 100000
                            If i = 0 Then
                                strSQL = "delete from " & rpt
                                .CommandText = (strSQL)
                                .ExecuteNonQuery()
                            End If
                            i = 1
                            strSQL = "INSERT INTO " & rpt & " (SL_NO, NAME, SECTOR, " & _
                                        " CRMS_BORROWERS_NO, RC_BR_SR_NO, TOTAL, CLASSIFIED_AS_NPA, DEBT_INSTRUMENTS, INVESTMENTS," & _
                                        " CONTINGENT_LIABILITIES_20_PERCENT_OF_VALUE, TOTAL_EXPOSURE ) VALUES (?,?,?,?,?,?,?,?,?,?,?)"
                            .CommandText = strSQL
                            .Parameters.Add("@SL_NO", "T_99999")
                            .Parameters.Add("@NAME", "0")
                            .Parameters.Add("@SECTOR", "0")
                            .Parameters.Add("@CRMS_BORROWERS_NO", "0")
                            .Parameters.Add("@RC_BR_SR_NO", "0")
                            .Parameters.Add("@TOTAL", TotalC)
                            .Parameters.Add("@CLASSIFIED_AS_NPA", "0")
                            .Parameters.Add("@DEBT_INSTRUMENTS", TDeriv)
                            .Parameters.Add("@INVESTMENTS", TInvest)
                            .Parameters.Add("@CONTINGENT_LIABILITIES_20_PERCENT_OF_VALUE", TConting)
                            .Parameters.Add("@TOTAL_EXPOSURE", TExpo)

                            .ExecuteNonQuery()
                            .Parameters.Clear()
                            .Connection.Close()
                        End With
                    Loop
                Else

                End If
                rsCmd5.Close()
                cmd5.Connection.Close()
                cmd5.Parameters.Clear()
            End If
        Catch ex As Exception
            ' As in PopulateTable1310, the error is only displayed. Rows inserted before the
            ' failure remain in rpt, possibly without a totals row.
            MessageBox.Show(ex.Message)
        End Try
    End Function
End Module
