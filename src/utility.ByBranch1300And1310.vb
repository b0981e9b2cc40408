' Builds per-branch report tables from a branch list read over ODBC. PopulateTableByBranch1300
' walks every branch row outside an excluded set of bank codes, numbering them from 1, and hands
' each one to PopulateTable1300. PopulateTable1300 clears the table on serial 1, inserts the
' branch row, adds configured amounts into TOTAL_CREDIT and fills the classification columns from
' monthly provision sums. After all branches, the 1300 driver derives the non-performing,
' provision and loss columns across the table and appends a grand-total row.
' PopulateTableByBranch1310 drives PopulateTable1310 over the same branch list without that
' post-processing.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Data.Odbc
Imports System.Data.OleDb

Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.Web.Mail

Partial Module utility

    ''' <summary>
    ''' Returns no value. An error here is shown in a message box and skips the remaining steps. The
    ''' per-branch fill must finish before the column updates and the total row, because those read
    ''' every branch row in rpt.
    ''' </summary>
    Function PopulateTableByBranch1300(ByVal rpt As String, ByVal glib As String, ByVal numDigits As Integer)
        Try
            Dim sqlStr As String
            Dim strBankCode As String
            Dim strBranchCode As String
            Dim flag As Boolean = True
            ' Serial number handed to PopulateTable1300. Counting starts at 1, so the first call
            ' clears the report table.
            Dim tmpInt As Integer = 0
            Dim rowsBank As OdbcDataReader

            Dim cmd As New Odbc.OdbcCommand
            With cmd   'cmdBankBranches
                .Connection = New OdbcConnection(global_odbc_str)
                .CommandTimeout = 10000
                .Connection.Open()

                ' The %db% token is passed through processSQLString with glib before use. Rows
                ' with the listed CABBN codes are left out of the report.
                sqlStr = "select CABBN,cabrn from %db%.capf where not  CABBN in ('0100','0101','1000','2001','2002','2003')"
                sqlStr = processSQLString(sqlStr, glib)
                .CommandText = sqlStr
                rowsBank = .ExecuteReader
            End With

            With cmd
                If rowsBank.HasRows Then
                    ' The reader stays open on this connection while each PopulateTable1300 call
                    ' opens its own connections. PopulateTable1300 catches and shows its own
                    ' errors, so one failing branch does not stop the loop.
                    While rowsBank.Read
                        strBankCode = rowsBank.Item("cabbn").ToString
                        strBranchCode = rowsBank.Item("cabrn").ToString
                        tmpInt = tmpInt + 1
                        ' CABBN goes into PopulateTable1300's branchCode parameter, which filters
                        ' scab. CABRN goes into its branchName parameter, which matches the
                        ' provision table's branch column.
                        PopulateTable1300(rpt, glib, strBankCode, strBranchCode, tmpInt, numDigits)
                    End While
                End If
                .Connection.Close()
            End With

            Dim cmds As New OleDb.OleDbCommand
            With cmds
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()

                ' These three updates run in order on every row in rpt before the total row
                ' exists. TOTAL_NON_PERFORMING_CREDITS is set first so the LOSS update below can
                ' use it.
                sqlStr = "update " & rpt & " set  TOTAL_NON_PERFORMING_CREDITS = PRINCIPAL_PAYMENT_DUE_AND_UNPAID +  ACCRUED_INTEREST_UNPAID_ON_NPC"
                cmds.CommandText = sqlStr
                cmds.ExecuteNonQuery()

                ' This runs before the next statement overwrites LOSS, so it reads the LOSS
                ' written per branch. Example: SUBSTANDARD 100, DOUBTFULL 40 and LOSS 10 give 10 +
                ' 20 + 10 = 40.
                sqlStr = "update " & rpt & " set  BANKS_PROVISION = SUBSTANDARD * 0.1 +  DOUBTFULL * 0.5 + LOSS"
                cmds.CommandText = sqlStr
                cmds.ExecuteNonQuery()

                ' Example: total non-performing 200, substandard 100 and doubtful 40 give LOSS 60.
                sqlStr = "update " & rpt & " set  LOSS = TOTAL_NON_PERFORMING_CREDITS -  SUBSTANDARD -  DOUBTFULL"
                cmds.CommandText = sqlStr
                cmds.ExecuteNonQuery()

            End With

            Dim cmdTotal As New OleDb.OleDbCommand
            With cmdTotal
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()
                ' The sums are taken before the total row is inserted, so that row is not counted
                ' in itself.
                sqlStr = "select sum(TOTAL_CREDIT) as sumTOTAL_CREDIT,sum(PRINCIPAL_PAYMENT_DUE_AND_UNPAID) as sumPRINCIPAL_PAYMENT_DUE_AND_UNPAID, " & _
                         "sum(ACCRUED_INTEREST_UNPAID_ON_NPC) as sumACCRUED_INTEREST_UNPAID_ON_NPC, " & _
                         "sum(TOTAL_NON_PERFORMING_CREDITS) as sumTOTAL_NON_PERFORMING_CREDITS, sum(SUBSTANDARD) as sumSUBSTANDARD, " & _
                         "sum(DOUBTFULL) as sumDOUBTFULL, sum(LOSS) as sumLOSS, sum(BANKS_PROVISION) as sumBANKS_PROVISION " & _
                         "from " & rpt
                sqlStr = processSQLString(sqlStr, glib)
                .CommandText = sqlStr
                Dim dataReader As OleDbDataReader = .ExecuteReader
                If dataReader.HasRows Then
                    If dataReader.Read Then
                        ' The open reader keeps cmdTotal's connection busy, so the insert runs on
                        ' cmds with a fresh connection.
                        With cmds
                            .Connection = New OleDb.OleDbConnection(global_cnn_str)
                            .CommandTimeout = 10000
                            .Connection.Open()
                            ' SL_NO 'T_99999' marks the total row. The eight sums are inlined as
                            ' quoted text in the same order as the column list, and the database
                            ' converts them.
                            sqlStr = "INSERT INTO " & rpt & " (SL_NO, BRANCH_CODE, BRANCH_NAME, TOTAL_CREDIT, " & _
                                    "PRINCIPAL_PAYMENT_DUE_AND_UNPAID, ACCRUED_INTEREST_UNPAID_ON_NPC, " & _
                                    "TOTAL_NON_PERFORMING_CREDITS, SUBSTANDARD, DOUBTFULL, LOSS, BANKS_PROVISION) " & _
                                    "VALUES ( 'T_99999',' .','.','" & dataReader.Item(0) & "','" & dataReader.Item(1) & "','" & dataReader.Item(2) & _
                                    "','" & dataReader.Item(3) & "','" & dataReader.Item(4) & "','" & dataReader.Item(5) & "','" & dataReader.Item(6) & _
                                    "','" & dataReader.Item(7) & "')"
                            cmds.CommandText = sqlStr
                            cmds.ExecuteNonQuery()
                        End With
                    End If
                End If
                cmds.Connection.Close()
                .Connection.Close()
            End With
            cmd.Connection.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Fills the row of rpt for one branch, identified by SNO. branchCode limits the amount queries
    ''' through scab, and branchName matches the branch in the monthly provision table.
    ''' </summary>
    Function PopulateTable1300(ByVal rpt As String, ByVal glib As String, ByVal branchCode As String, ByVal branchName As String, ByVal SNO As Integer, ByVal numberOfZeroes As Integer)
        Dim division As Integer = 1

        Try
            Dim cmdInsert As OleDb.OleDbCommand
            Dim cmdSelect As OleDb.OleDbCommand
            Dim rowsCodes As OleDb.OleDbDataReader
            Dim tmpCmd As Odbc.OdbcCommand
            Dim tmpCon As Odbc.OdbcConnection
            Dim tmpRows As Odbc.OdbcDataReader

            Dim ColName As String
            Dim sqlStr As String
            Dim resultInt As Object
            Dim tmpAmount As Double
            Dim tmpNo As Integer
            Dim tmpSeparateAmtForTotal As Double
            Dim i As Integer
            Dim tmpStr() As String
            Dim flag As Boolean
            Dim value1, value2, value3, value4 As Object
            Dim Counter As Integer

            ' Example: numberOfZeroes 3 gives a divisor of 1000, so 1,234,567 becomes
            ' Math.Round(1234.567) = 1235. Math.Round's default banker's rounding sends exact
            ' halves to the even value. Zero or a negative count leaves the divisor at 1. Above 9
            ' the product overflows Integer, and the Catch shows that error.
            For i = 1 To numberOfZeroes
                division = division * 10
            Next

            cmdInsert = New OleDb.OleDbCommand
            With cmdInsert
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 100000
                ' With Option Strict Off the string "1" is converted for the comparison. Serial 1
                ' deletes every row, so the first branch starts the table afresh.
                If SNO = "1" Then
                    sqlStr = "delete from " & rpt
                    .CommandText = sqlStr
                    .ExecuteNonQuery()
                End If
                ' SNO is inlined as text. OleDb binds the ? markers by position, so the parameters
                ' must be added in this order: code, then name. Their names are ignored.
                sqlStr = "INSERT INTO " & rpt & " (SL_NO, BRANCH_CODE, BRANCH_NAME) VALUES ( '" + SNO.ToString() + "',?,?)"
                .CommandText = sqlStr
                .Parameters.Add("@branch_code", branchCode)
                .Parameters.Add("@branch_name", branchName)
                .ExecuteNonQuery()
                ' Cleared so the next statement binds only the rpt parameter.
                .Parameters.Clear()

                ' Config rows of type C are skipped. The seq_no order sets the order in which
                ' amounts accumulate, which matters for %total% rows.
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"
                .Parameters.Add("@rpt", rpt)
                rowsCodes = .ExecuteReader
            End With

            With cmdInsert
                If rowsCodes.HasRows Then
                    While rowsCodes.Read
                        ' Each config row gets its own connection for its update, because the open
                        ' reader holds cmdInsert's connection.
                        cmdSelect = New OleDb.OleDbCommand
                        cmdSelect.Connection = New OleDb.OleDbConnection(global_cnn_str)
                        cmdSelect.CommandTimeout = 100000
                        cmdSelect.Connection.Open()
                        tmpAmount = 0
                        flag = True

                        ' Runs once, with i = 0, so only rptcode is read and only TOTAL_CREDIT is
                        ' written.
                        For i = 0 To 0
                            tmpSeparateAmtForTotal = 0
                            Select Case i
                                Case 0
                                    ColName = "rptcode"
                                Case Else
                                    ColName = "fld" + (i - 1).ToString
                            End Select
                            ' A null rptcode skips this config row's update entirely.
                            If IsDBNull(rowsCodes.Item(ColName)) Then Continue For
                            If rowsCodes.Item(ColName) <> "%total%" Then
                                Select Case rowsCodes.Item("rpttype")
                                    Case "L"
                                        ' rptcode may hold several comma-separated codes. Each
                                        ' becomes a query through GetSelectionCrit, limited to
                                        ' this branch. Each result is scaled and rounded before
                                        ' adding, so rounding happens per code rather than on the
                                        ' sum. Example with divisor 1000: 1,400 and 1,400 give 1 +
                                        ' 1 = 2, while 2,800 at once would give 3.
                                        tmpStr = rowsCodes.Item(ColName).ToString.Split(",")
                                        For tmpNo = 0 To tmpStr.Length - 1
                                            sqlStr = GetSelectionCrit(tmpStr(tmpNo), glib)
                                            If sqlStr = "" Then
                                                resultInt = 0
                                            Else
                                                If branchCode <> "" Then
                                                    ' Single quotes in the code are doubled so it stays
                                                    ' a valid SQL literal.
                                                    sqlStr = sqlStr & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                                End If
                                                sqlStr = processSQLString(sqlStr, glib)
                                                resultInt = getAmount(sqlStr)
                                            End If
                                            ' A null amount from the query counts as zero.
                                            If IsDBNull(resultInt) Then resultInt = 0
                                            resultInt = Math.Round(resultInt / division)

                                            tmpAmount = tmpAmount + resultInt
                                            tmpSeparateAmtForTotal = tmpSeparateAmtForTotal + resultInt
                                        Next
                                    Case "F"
                                        ' Type F builds its query with GetSelectionCritDOM,
                                        ' passing the row's type. GetDOMValueCnt receives glib
                                        ' directly, and processSQLString is not applied at this
                                        ' level.
                                        tmpStr = rowsCodes.Item(ColName).ToString.Split(",")
                                        For tmpNo = 0 To tmpStr.Length - 1
                                            sqlStr = GetSelectionCritDOM(tmpStr(tmpNo), rowsCodes.Item("RPTTYPE"), glib)
                                            If sqlStr = "" Then
                                                resultInt = 0
                                            Else
                                                If branchCode <> "" Then
                                                    sqlStr = sqlStr & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                                End If
                                                resultInt = GetDOMValueCnt(sqlStr, glib, "", "", Counter)
                                                If IsDBNull(resultInt) Then resultInt = 0
                                            End If

                                            resultInt = Math.Round(resultInt / division)

                                            tmpSeparateAmtForTotal = tmpSeparateAmtForTotal + resultInt
                                            tmpAmount = tmpAmount + resultInt
                                        Next
                                End Select
                            End If

                            ' A %total% row contributes the running tmpAmount instead of querying
                            ' codes, then restarts that accumulator.
                            If rowsCodes.Item(ColName) = "%total%" Then
                                tmpSeparateAmtForTotal = tmpAmount
                                tmpAmount = 0
                            End If

                            ' SIGNCOMP "-" flips the sign before the amount is applied, so such
                            ' rows reduce TOTAL_CREDIT.
                            If rowsCodes.Item("SIGNCOMP") = "-" Then
                                tmpSeparateAmtForTotal = tmpSeparateAmtForTotal * (-1)
                            End If
                            Select Case i
                                Case 0
                                    ColName = "TOTAL_CREDIT"
                            End Select
                            ' The update adds to the existing column value on this branch's row
                            ' rather than overwriting it, so each config row accumulates into
                            ' TOTAL_CREDIT. The amount is inlined in its default string form.
                            sqlStr = "update " & rpt & " set " & ColName & " = " & ColName & " + " & tmpSeparateAmtForTotal & " where sL_NO = '" & SNO & "'"
                            With cmdSelect
                                .CommandText = sqlStr
                                .ExecuteNonQuery()
                            End With
                        Next

                        cmdSelect.Connection.Close()
                    End While
                Else
                End If
                ' The reader is closed before its connection.
                rowsCodes.Close()
                .Connection.Close()
            End With

            tmpCmd = New Odbc.OdbcCommand
            With tmpCmd
                .Connection = New Odbc.OdbcConnection(global_sql_str)
                .Connection.Open()
                .CommandTimeout = 100000

                ' This session setting makes the server read the AS_AT value bound below as
                ' day-month-year.
                sqlStr = "set dateformat dmy"
                .CommandText = sqlStr
                .ExecuteNonQuery()

                ' Both parameters are added once and reused by all four queries. Each query puts
                ' the rundate ? before the branch ?.
                .Parameters.Add("@rundate", AS_AT)
                .Parameters.Add("@branch", branchName)

                ' The S, D and L sums feed SUBSTANDARD, DOUBTFULL and LOSS. Every classification
                ' other than P is summed for the non-performing principal. NZ turns an empty sum
                ' into 0.
                sqlStr = "Select sum(balance) from tblMonthlyProvisions where classification = 'S' and rundate = ? and branch = ?"
                .CommandText = sqlStr
                value1 = NZ(.ExecuteScalar, 0)
                value1 = Math.Round(value1 / division)

                sqlStr = "Select sum(balance) from tblMonthlyProvisions where classification = 'D' and rundate = ? and branch = ?"
                .CommandText = sqlStr
                value2 = NZ(.ExecuteScalar, 0)
                value2 = Math.Round(value2 / division)

                sqlStr = "Select sum(balance) from tblMonthlyProvisions where classification = 'L' and rundate = ? and branch = ?"
                .CommandText = sqlStr
                value3 = NZ(.ExecuteScalar, 0)
                value3 = Math.Round(value3 / division)

                sqlStr = "Select sum(balance) from tblMonthlyProvisions where not classification = 'P' and rundate = ? and branch = ?"
                .CommandText = sqlStr
                value4 = NZ(.ExecuteScalar, 0)
                value4 = Math.Round(value4 / division)

                .Parameters.Clear()
            End With

            cmdSelect = New OleDb.OleDbCommand
            With cmdSelect
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .CommandTimeout = 100000
                .Connection.Open()

                ' Overwrites these columns on this branch's row. Accrued interest is fixed at 0,
                ' so the later update in PopulateTableByBranch1300 makes
                ' TOTAL_NON_PERFORMING_CREDITS equal to value4.
                sqlStr = "update " & rpt & " set PRINCIPAL_PAYMENT_DUE_AND_UNPAID = " & value4 & _
                 ", ACCRUED_INTEREST_UNPAID_ON_NPC = 0 " & _
                 ", TOTAL_NON_PERFORMING_CREDITS = " & value4 & _
                 ", SUBSTANDARD = " & value1 & _
                 ", DOUBTFULL = " & value2 & _
                 ", LOSS = " & value3 & _
                 " where sL_NO = '" & SNO & "'"
                .CommandText = sqlStr
                .ExecuteNonQuery()
            End With

            tmpCmd.Connection.Close()
            cmdSelect.Connection.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Uses the same branch query and exclusions as the 1300 driver, but hands each branch to
    ''' PopulateTable1310 and runs nothing after the loop.
    ''' </summary>
    Function PopulateTableByBranch1310(ByVal rpt As String, ByVal glib As String, ByVal numDigits As Integer)
        Try
            Dim sqlStr As String
            Dim strBankCode As String
            Dim strBranchCode As String
            Dim flag As Boolean = True
            Dim tmpInt As Integer = 0
            Dim rowsBank As OdbcDataReader

            Dim cmd As New Odbc.OdbcCommand
            With cmd   'cmdBankBranches
                .Connection = New OdbcConnection(global_odbc_str)
                .CommandTimeout = 10000
                .Connection.Open()

                sqlStr = "select CABBN,cabrn from %db%.capf where not  CABBN in ('0100','0101','1000','2001','2002','2003')"
                sqlStr = processSQLString(sqlStr, glib)
                .CommandText = sqlStr
                rowsBank = .ExecuteReader
            End With

            With cmd
                If rowsBank.HasRows Then
                    While rowsBank.Read
                        strBankCode = rowsBank.Item("cabbn").ToString
                        strBranchCode = rowsBank.Item("cabrn").ToString
                        ' tmpInt is not incremented in this loop, so every call receives 0 as its
                        ' serial.
                        PopulateTable1310(rpt, glib, strBankCode, strBranchCode, tmpInt, numDigits)
                    End While
                End If
                .Connection.Close()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

End Module
