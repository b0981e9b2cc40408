' Fills report tables from a source ledger reached over ODBC, then reconciles them against other
' reports held in the OleDb database named by global_cnn_str. Populate36x empties a report table
' and builds one grouped query per configuration row through GetSelectionCritListDesc. It writes
' one scaled, currency-converted line per account, then hands the table to
' processCrossRefBreakdowns, which sets the table's amount total to a figure from a
' cross-referenced report and records that figure as TOTAL_AMOUNT. ProcessCrossReference and
' RecalculateTotals are separate passes: one moves differences between reports, the other rolls
' detail columns up under shared codes. Option Strict Off is what lets the late-bound Object
' arithmetic and comparisons on query results compile.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.OleDb
Partial Module utility

#Region "Populate 3.6x"
    ''' <summary>
    ''' Has no Return, so callers get Nothing. Any exception stops the run with a message box, and
    ''' processCrossRefBreakdowns is then skipped.
    ''' </summary>
    Public Function Populate36x(ByVal rpt As String, ByVal glib As String, ByVal numberOfZeroes As Integer)
        Dim recordIndex As Int32
        ' ZeroVal becomes 10 raised to numberOfZeroes: 3 gives 1000. With 0 the loop does not run,
        ' ZeroVal stays 1 and amounts are not scaled.
        Dim ZeroVal As Int32 = 1

        ' rept, the converted name, is what EFASS_CONFIG is searched by, while rpt itself is the
        ' table that is cleared and filled.
        Dim rept As String = convertDBRtoMBR(rpt)
        For recordIndex = 1 To numberOfZeroes
            ZeroVal = ZeroVal * 10
        Next

        Try
            Dim cmdSrc As New Odbc.OdbcCommand
            cmdSrc.Connection = New Odbc.OdbcConnection(global_odbc_str)
            cmdSrc.CommandTimeout = 100000
            cmdSrc.Connection.Open()

            ' Two OleDb connections are needed because the first carries the open EFASS_CONFIG
            ' reader while rows are inserted through the second.
            Dim cmddst As New OleDb.OleDbCommand
            cmddst.Connection = New OleDb.OleDbConnection(global_cnn_str)
            cmddst.CommandTimeout = 100000

            cmddst.Connection.Open()

            Dim cmdupdt As New OleDb.OleDbCommand
            cmdupdt.Connection = New OleDb.OleDbConnection(global_cnn_str)
            cmdupdt.CommandTimeout = 100000

            cmdupdt.Connection.Open()

            With cmddst

                Dim strSQLSrc As String

                ' Every existing row is removed first, so each run rebuilds the table from
                ' nothing.
                strSQLSrc = "Delete from " & rpt

                .CommandText = strSQLSrc
                .ExecuteNonQuery()
            End With

            Dim datrdr1 As OleDb.OleDbDataReader

            With cmddst
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE RPT = ?"
                .Parameters.Clear()
                ' OleDb binds ? markers by position, not by the names given to Add, so every
                ' Clear-and-Add sequence in this module must follow the order of the markers.
                .Parameters.Add("@RPT", rept)
                datrdr1 = .ExecuteReader
            End With
            Dim selectionCriteria As String
            Dim updatedAmount As Double

            If datrdr1.HasRows Then

                selectionCriteria = ""
                While datrdr1.Read
                    selectionCriteria = GetSelectionCritListDesc(datrdr1.Item("rptcode").ToString(), glib)

                    ' LN keeps only ledger rows whose combined balance is negative, and LP keeps
                    ' only positive ones; any other rpttype adds no sign filter. The test applies
                    ' to each ledger row before grouping.
                    Select Case datrdr1.Item("rpttype")
                        Case "LN"
                            selectionCriteria = selectionCriteria + " and (scbal + scsuma) < 0 "
                        Case "LP"
                            selectionCriteria = selectionCriteria + " and (scbal + scsuma) > 0 "
                    End Select

                    ' Grouping by account, short name and currency lets one account return several
                    ' rows, one per currency, which the loop below adds together.
                    selectionCriteria = selectionCriteria + " group by scan, scshn, scccy "

                    Dim odbcDatReader As OdbcDataReader

                    With cmdSrc
                        .CommandText = selectionCriteria

                        odbcDatReader = .ExecuteReader
                    End With

                    Dim amount As Object
                    Dim cbnCode As String = ""
                    Dim shortName As String = ""
                    Dim sl_no As Int32
                    Dim updateQuery As String = ""
                    ' The running total and sl_no restart for every configuration row, so serial
                    ' numbers begin again at 1 for each one.
                    updatedAmount = 0
                    sl_no = 0

                    If odbcDatReader.HasRows Then

                        While odbcDatReader.Read

                            ' A new account is recognised only when scan differs from the previous
                            ' row, so rows of one account must arrive next to each other to be
                            ' summed into one line. On the first row the total is still 0, so
                            ' nothing is written.
                            If cbnCode <> odbcDatReader.Item("scan") Then
                                ' Accounts whose converted total is zero produce no line and use
                                ' no serial number.
                                If updatedAmount <> 0 Then
                                    updateQuery = "Insert into " + rpt + " (SL_NO, ITEM_DESC, amount) values(?,?,?)"
                                    sl_no = sl_no + 1

                                    With cmdupdt
                                        .Parameters.Clear()
                                        .Parameters.Add("@SL_NO", sl_no)
                                        ' shortName still holds the previous account's name here,
                                        ' because it is replaced only after this insert.
                                        .Parameters.Add("ITEM_DESC", shortName)
                                        .Parameters.Add("AMOUNT", updatedAmount)
                                        .CommandText = updateQuery
                                        .ExecuteNonQuery()
                                    End With
                                    updatedAmount = 0
                                End If

                            End If
                            cbnCode = odbcDatReader.Item("scan")
                            shortName = odbcDatReader.Item("scshn")
                            amount = 0

                            Try
                                odbcDatReader.GetString(3)
                            Catch ex As Exception

                            End Try
                            ' Column 3 is the ama sum built by GetSelectionCritListDesc. It is
                            ' read as Decimal when the first column's runtime type is Decimal, and
                            ' otherwise parsed with Val, which gives 0 for text not starting with
                            ' a number. A null leaves amount at 0.
                            If Not odbcDatReader.IsDBNull(3) Then
                                If odbcDatReader.Item(0).GetType().Name = "Decimal" Then
                                    amount = odbcDatReader.GetDecimal(3)
                                Else
                                    amount = Val(odbcDatReader.GetString(3))
                                End If
                            End If
                            If Convert.IsDBNull(amount) Then
                                amount = 0
                            End If


                            'get the balances
                            If odbcDatReader.Item("scccy") <> "NGN" Then
                                ' Non-NGN rows are multiplied by the rate getFX returns for their
                                ' currency code, while NGN rows are used as they are.
                                amount = amount * getFX(odbcDatReader.Item("scccy"))
                            End If
                            ' Each currency row is scaled and rounded before it is added. With
                            ' numberOfZeroes 3, 2500 becomes 2.5 and Math.Round gives 2, because
                            ' halves go to the even neighbour; 3500 gives 4.
                            updatedAmount = updatedAmount + Math.Round((amount / ZeroVal))
                        End While

                        ' The last account never meets a change of scan, so its total is flushed
                        ' here after the reader ends.
                        If updatedAmount <> 0 Then
                            updateQuery = "Insert into " + rpt + " (SL_NO, ITEM_DESC, amount) values(?,?,?)"
                            sl_no = sl_no + 1
                            With cmdupdt
                                .Parameters.Clear()
                                .Parameters.Add("@SL_NO", sl_no)
                                .Parameters.Add("ITEM_DESC", shortName)
                                .Parameters.Add("AMOUNT", updatedAmount)
                                .CommandText = updateQuery
                                .ExecuteNonQuery()
                            End With
                        End If
                    End If
                    odbcDatReader.Close()
                End While
            End If
            datrdr1.Close()
            cmdSrc.Connection.Close()
            cmddst.Connection.Close()
            cmdupdt.Connection.Close()
            ' Runs only once the table is complete and every connection is closed, because it
            ' reads rpt's totals and adjusts one of its rows.
            processCrossRefBreakdowns(rpt)
        Catch ex As System.Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the ledger query text for one criteria code: the base select on scpf, followed by one
    ''' parsed fragment for each term of the stored criteria. Any exception returns an empty string;
    ''' this includes a code with no efass_USPARAM row, because selectionCriteria is then Nothing
    ''' and IndexOf throws.
    ''' </summary>
    Public Function GetSelectionCritListDesc(ByVal USparam As String, ByVal gLib As String)
        Dim cmdSel As New OleDb.OleDbCommand
        cmdSel.Connection = New OleDb.OleDbConnection(global_cnn_str)
        cmdSel.CommandTimeout = 100000
        cmdSel.Connection.Open()

        Dim SQLstr As String
        Try
            Dim datRdr1 As OleDb.OleDbDataReader

            With cmdSel
                SQLstr = "Select * from efass_USPARAM where USparam = ?"
                .CommandText = SQLstr
                .Parameters.Clear()
                .Parameters.Add("@USparam", USparam)

                datRdr1 = .ExecuteReader
            End With
            Dim selectionCriteria As String
            If datRdr1.HasRows Then
                While datRdr1.Read
                    ' If several rows match, the criteria from the last row read wins.
                    selectionCriteria = datRdr1.Item("criteria")
                End While
            End If
            datRdr1.Close()
            ' ama is the fourth column, index 3, which Populate36x reads by position. The where
            ' (1=1) gives the appended fragments and the caller's added conditions an existing
            ' where clause to extend.
            SQLstr = "select scan, scshn, scccy, sum((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "
            SQLstr = processSQLString(SQLstr, gLib)

            Dim prev As Int32 = 0
            ' Criteria are split on '.', and only text ending in a '.' is parsed: "A.B." yields
            ' fragments "A" and "B", while in "A.B" the trailing "B" is dropped. A leading '.'
            ' gives index 0, which ends the loop before anything is added.
            Dim ndx As Int32 = selectionCriteria.IndexOf(".")

            While ndx > 0

                SQLstr = SQLstr + parseUSParam(selectionCriteria.Substring(prev, ndx - prev))
                prev = ndx + 1
                ndx = selectionCriteria.IndexOf(".", ndx + 1)
            End While

        Catch ex As Exception
            SQLstr = ""
        End Try

        cmdSel.Connection.Close()

        Return SQLstr
    End Function

    ''' <summary>
    ''' Applies the EFASS_CrossRef rows aimed at RPT in SEQNO order. Each row compares a source
    ''' value with a destination value, both looked up by their report's code field. Returns no
    ''' value; errors end in a message box.
    ''' </summary>
    Public Function ProcessCrossReference(ByVal RPT As String)
        Try
            Dim destRPT As String
            Dim destCBNCode As String
            Dim updCBNCode As String
            Dim action As String
            Dim holdQuery1 As String
            Dim holdCode1 As String
            Dim destCode As String

            Dim cmdSelect As New OleDb.OleDbCommand
            cmdSelect.Connection = New OleDb.OleDbConnection(global_cnn_str)

            cmdSelect.Connection.Open()

            Dim datRdr As OleDb.OleDbDataReader

            With cmdSelect
                .CommandText = "SELECT * FROM EFASS_CrossRef WHERE destRPT = ? ORDER BY SEQNO"
                .Parameters.Clear()
                .Parameters.Add("@destRPT", RPT)
                datRdr = .ExecuteReader
            End With

            Dim destCBNCodeAmount As Object
            Dim sourceCBNCodeAmount As Object
            Dim pendingAdjustment As Object
            pendingAdjustment = 0

            If datRdr.HasRows Then
                Dim cmdExec As New OleDb.OleDbCommand
                With cmdExec
                    .Connection = New OleDb.OleDbConnection(global_cnn_str)
                    .Connection.Open()
                End With

                While datRdr.Read()

                    action = datRdr("action")

                    destCBNCode = GetRptCodeField(datRdr("sourcerpt"))
                    With cmdExec
                        ' ExecuteScalar returns the first column of the first matching row. The
                        ' lookup column comes from GetRptCodeField for the source report, and the
                        ' field and table names are joined into the SQL as text.
                        holdQuery1 = "SELECT " & datRdr("sourceFld") & " FROM " & datRdr("sourceRPt") & " WHERE " & destCBNCode & " = ?"
                        .CommandText = holdQuery1
                        .Parameters.Clear()
                        .Parameters.Add("@sourceCBNCode", Convert.ToString(datRdr("sourceCBNCode")))
                        sourceCBNCodeAmount = .ExecuteScalar
                    End With

                    destCBNCode = GetRptCodeField(datRdr("destrpt"))
                    With cmdExec
                        holdQuery1 = "SELECT " & datRdr("destFld") & " FROM " & datRdr("destRPt") & " WHERE " & destCBNCode & " = ?"
                        .CommandText = holdQuery1
                        .Parameters.Clear()
                        .Parameters.Add("@destCBNCode", Convert.ToString(datRdr("destCBNCode")))
                        destCBNCodeAmount = .ExecuteScalar
                    End With

                    Dim netCrossRefBalance As Object
                    ' Example: source 500 and destination 300 give 200. The operands are Objects,
                    ' so the subtraction is resolved at run time.
                    netCrossRefBalance = sourceCBNCodeAmount - destCBNCodeAmount

                    updCBNCode = GetRptCodeField(datRdr("updrpt"))

                    Select Case datRdr("action")
                        ' U adds the difference straight into updFLD of the matching updRPT row.
                        ' When that row is the destination row, its value ends up equal to the
                        ' source's.
                        Case "U"
                            holdQuery1 = "UPDATE " & datRdr("updRPT") & " SET " & datRdr("updFLD") & " = " & datRdr("updFLD") & " + " & netCrossRefBalance & " where " & updCBNCode & " = ?"
                            cmdExec.CommandText = holdQuery1
                            cmdExec.Parameters.Clear()
                            cmdExec.Parameters.Add("@updcbncode", Convert.ToString(datRdr("updcbncode")))
                            cmdExec.ExecuteNonQuery()

                        ' S rows add their source amounts to pendingAdjustment across the whole
                        ' run, and each S row only prepares statements, overwriting those from
                        ' earlier S rows. For sources 100 and 50 with a last destination of 120,
                        ' the prepared net is 30. destRPT holds SQL text here.
                        Case "S"
                            pendingAdjustment = pendingAdjustment + sourceCBNCodeAmount
                            netCrossRefBalance = pendingAdjustment - destCBNCodeAmount

                            holdQuery1 = "UPDATE " & datRdr("updRPT") & " SET " & datRdr("updFLD") & " = " & datRdr("updFLD") & " + " & netCrossRefBalance & " where " & updCBNCode & " = ?"
                            holdCode1 = Convert.ToString(datRdr("updcbncode"))
                            updCBNCode = GetRptCodeField(datRdr("destrpt"))
                            destRPT = "UPDATE " & datRdr("destRPT") & " SET " & datRdr("destFLD") & " = " & datRdr("destFLD") & " + " & netCrossRefBalance & " where " & updCBNCode & " = ?"
                            destCode = Convert.ToString(datRdr("destcbncode"))
                    End Select


                End While

                ' action keeps the value from the last row read, so the prepared pair of updates
                ' runs once, and only when the final row is S. It applies to both the update row
                ' and the destination row.
                If action = "S" Then
                    cmdExec.CommandText = holdQuery1
                    cmdExec.Parameters.Clear()
                    cmdExec.Parameters.Add("@updcbncode", holdCode1)
                    cmdExec.ExecuteNonQuery()
                    cmdExec.CommandText = destRPT
                    cmdExec.Parameters.Clear()
                    cmdExec.Parameters.Add("@destcbncode", destCode)
                    cmdExec.ExecuteNonQuery()
                End If
                cmdExec.Connection.Close()
            End If

            datRdr.Close()
            cmdSelect.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

#End Region

#Region "Equalize detail lines"

    ''' <summary>
    ''' For every type C row in EFASS_CONFIG, each detail column of the row found by rptcode is
    ''' added to a running total. That total is written into the row found by cbncode. Returns no
    ''' value.
    ''' </summary>
    Public Function RecalculateTotals(ByVal rpt As String)
        Dim cnn As New OleDbConnection(global_cnn_str)
        Dim NoOfDetails As Int32
        Dim recordIndex As Int32
        Try

            cnn.Open()

            Dim cmdDetails As New OleDbCommand("select NoOfDetails from efass_rptset where rptcode = ?", cnn)
            cmdDetails.Parameters.Add("@rptcode", rpt)
            Dim datrdr As OleDbDataReader = cmdDetails.ExecuteReader()

            If datrdr.HasRows Then
                datrdr.Read()
                ' If rpt has no efass_rptset row, NoOfDetails stays 0 and no column is processed.
                NoOfDetails = datrdr.Item(0)
            End If
            datrdr.Close()
            cnn.Close()

            Dim rptCodeArray() As Object
            ' ReDim takes the upper bound, so each array holds NoOfDetails + 1 slots; only indexes
            ' below NoOfDetails are used.
            ReDim rptCodeArray(NoOfDetails)
            Dim rowTotalArray() As Object
            ReDim rowTotalArray(NoOfDetails)

            Dim rptCodeDesc() As String
            ReDim rptCodeDesc(NoOfDetails)

            cnn.Open()
            datrdr = execute_reader("select * from " + rpt, cnn)

            ' Column names are taken from the first NoOfDetails columns of rpt only when the table
            ' has a row. An empty table leaves the names empty, and the later queries then end in
            ' the message box.
            If datrdr.HasRows Then
                datrdr.Read()
                For recordIndex = 0 To NoOfDetails - 1
                    rptCodeDesc(recordIndex) = datrdr.GetName(recordIndex)
                Next
            End If
            datrdr.Close()
            cnn.Close()

            Dim tempSQLstr As String

            Dim mbrRpt As String = convertDBRtoMBR(rpt)
            Dim cbnFld As String = GetRptCodeField(rpt)

            Dim cmdRptCode As New OleDbCommand
            With cmdRptCode
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                ' Ordering by CBNCODE puts rows sharing a cbncode next to each other, which the
                ' running total depends on.
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE RPTType = 'C' and RPT = ? ORDER BY CBNCODE"
                .Parameters.Clear()
                .Parameters.Add("@RPT", mbrRpt)
                datrdr = .ExecuteReader
            End With

            Dim lastCBNCode As String
            lastCBNCode = ""
            If datrdr.HasRows Then
                Dim cmdSel As New OleDbCommand
                With cmdSel
                    .Connection = New OleDbConnection(global_cnn_str)
                    .Connection.Open()
                End With

                While datrdr.Read()

                    ' Columns 0 and 1 are skipped; only columns 2 to NoOfDetails - 1 are summed.
                    For recordIndex = 2 To NoOfDetails - 1
                        tempSQLstr = "Select " + rptCodeDesc(recordIndex) + " from  " + rpt + " where " + cbnFld + " = ?"

                        With cmdSel
                            .CommandText = tempSQLstr
                            .Parameters.Clear()
                            .Parameters.Add("@rptcode", Convert.ToString(datrdr.Item("rptcode")))
                            rowTotalArray(recordIndex) = .ExecuteScalar
                        End With

                        ' Example: rows (X, A) then (X, B) with column values 10 and 5 write 10
                        ' and then 15 into the X row. A new cbncode restarts from its own first
                        ' value.
                        If lastCBNCode = datrdr.Item("cbncode") Then
                            rptCodeArray(recordIndex) = rptCodeArray(recordIndex) + rowTotalArray(recordIndex)
                        Else
                            rptCodeArray(recordIndex) = rowTotalArray(recordIndex)
                        End If

                        ' The total is written after every addition, so the last write for a
                        ' cbncode holds the full sum. The value is joined into the SQL as text.
                        tempSQLstr = "Update " + rpt + " set " + rptCodeDesc(recordIndex) + " = " & rptCodeArray(recordIndex) & " where " & cbnFld & " = ?"
                        cmdSel.CommandText = tempSQLstr
                        cmdSel.Parameters.Clear()
                        cmdSel.Parameters.Add("@cbncode", Convert.ToString(datrdr.Item("cbncode")))

                        cmdSel.ExecuteNonQuery()


                    Next
                    lastCBNCode = datrdr.Item("cbncode")
                End While

                cmdSel.Connection.Close()
            End If

            datrdr.Close()

            cmdRptCode.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
            cnn.Close()
        End Try
    End Function


    ''' <summary>
    ''' Reconciles rpt using the first efass_crossref row for it whose action is R or B. The
    ''' resulting figure, signed by getSignedValue, is written into the TOTAL_AMOUNT default text of
    ''' Efass_FieldMappings. With no such row, action stays Nothing and neither branch runs.
    ''' </summary>
    Function processCrossRefBreakdowns(ByVal rpt As String)
        Try
            Dim sourceFld As Object
            Dim destFld As Object
            Dim action As Object
            Dim sourceRPT As Object
            Dim sourceCBNCode As Object
            Dim singleCBNAmount As Object
            Dim updTotal As Object

            Dim cnn As New OleDbConnection(global_cnn_str)
            cnn.Open()
            Dim cmdCrossRef As New OleDbCommand("Select sourceRPT, sourceCBNCode, sourceFld, destFld, Action from efass_crossref where destrpt = ? and ( Action = 'R' or Action = 'B')", cnn)
            cmdCrossRef.Parameters.Add("@destrpt", rpt)
            Dim datrdr As OleDbDataReader = cmdCrossRef.ExecuteReader()
            If datrdr.HasRows Then
                ' Only the first matching row is read; any others are ignored.
                datrdr.Read()
                sourceRPT = datrdr.Item(0)
                sourceCBNCode = datrdr.Item(1)
                sourceFld = datrdr.Item(2)
                destFld = datrdr.Item(3)
                action = datrdr.Item(4)
            End If

            datrdr.Close()
            cnn.Close()
            Dim tempSQLString As String

            Dim cmdSel As New OleDbCommand
            With cmdSel
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000

                .Connection.Open()
            End With

            Select Case action
                ' R needs a sourceCBNCode; without one, nothing is changed.
                Case "R"
                    If Not IsDBNull(sourceCBNCode) And Not IsNothing(sourceCBNCode) Then
                        tempSQLString = "Select sum(" & sourceFld & ") from " & sourceRPT & " where " & GetRptCodeField(sourceRPT) & " = ?"
                        With cmdSel
                            .CommandText = tempSQLString
                            .Parameters.Clear()
                            .Parameters.Add("@sourceCBNCode", Convert.ToString(sourceCBNCode))
                            singleCBNAmount = .ExecuteScalar
                        End With
                        If Convert.IsDBNull(singleCBNAmount) Then
                            singleCBNAmount = 0
                        End If
                        ' destFld is summed over every row of rpt, while the source sum covers
                        ' only rows matching sourceCBNCode.
                        tempSQLString = "Select sum(" & destFld & ") from " & rpt
                        With cmdSel
                            .CommandText = tempSQLString
                            .Parameters.Clear()
                            updTotal = .ExecuteScalar
                        End With
                        If Convert.IsDBNull(updTotal) Then
                            updTotal = 0
                        End If

                        cnn.Open()
                        datrdr = execute_reader("Select * from " + rpt, cnn)
                        If datrdr.HasRows Then
                            datrdr.Read()
                            ' The whole difference goes to the amount column of the first row
                            ' returned, so that rpt's total matches the source. A source of 1000
                            ' against a table total of 998 adds 2 to that row. With no ORDER BY,
                            ' the database decides which row comes first.
                            tempSQLString = "update " + rpt + " SET amount = amount + " & (singleCBNAmount - updTotal) & " where S_N = ?"
                            ' S_N is bound before the reader closes, because its value cannot be
                            ' read afterwards.
                            cmdSel.Parameters.Clear()
                            cmdSel.Parameters.Add("@S_N", datrdr.Item("S_N"))
                            datrdr.Close()
                            cnn.Close()
                            cmdSel.CommandText = tempSQLString
                            cmdSel.ExecuteNonQuery()
                        End If
                        ' updating total_amount
                        tempSQLString = "update Efass_FieldMappings SET defaultText = " & getSignedValue(convertDBRtoMBR(rpt), "-1", Convert.ToDouble(singleCBNAmount)) & " where reportcode = ? and description = 'TOTAL_AMOUNT'"

                        ' TOTAL_AMOUNT comes from the source sum, not from the adjusted table, and
                        ' is written even when rpt had no row to adjust.
                        cmdSel.CommandText = tempSQLString
                        cmdSel.Parameters.Clear()
                        cmdSel.Parameters.Add("@reportcode", rpt)
                        cmdSel.ExecuteNonQuery()
                    End If

                ' B sums sourceFld over the whole source report with no code filter and adjusts no
                ' row of rpt; it only records that sum as TOTAL_AMOUNT.
                Case "B"
                    tempSQLString = "Select sum(" & sourceFld & ") from " & sourceRPT

                    With cmdSel
                        .CommandText = tempSQLString
                        singleCBNAmount = .ExecuteScalar
                    End With

                    If Convert.IsDBNull(singleCBNAmount) Then
                        singleCBNAmount = 0
                    End If

                    tempSQLString = "update Efass_FieldMappings SET defaultText = " & getSignedValue(convertDBRtoMBR(rpt), "-1", Convert.ToDouble(singleCBNAmount)) & " where reportcode = ? and description = 'TOTAL_AMOUNT'"
                    cmdSel.CommandText = tempSQLString
                    cmdSel.Parameters.Clear()
                    cmdSel.Parameters.Add("@reportcode", rpt)
                    cmdSel.ExecuteNonQuery()

            End Select

            cmdSel.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

#End Region
End Module
