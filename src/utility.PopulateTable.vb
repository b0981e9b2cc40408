' Fills a report table by summing matching amounts from efass_CONFIG for each of its rows and
' writing those sums back into the row. PopulateTable reads the rows of the table named by rpt
' through one connection. For each row it runs sum queries and updates through a second
' connection. The report code mapped from rpt picks which efass_CONFIG columns are summed and
' which target columns receive them. SetQueryParameters rebinds the positional ? markers before
' each statement on the shared update command. Most branches build one comma-separated SET list
' per row, and the MBR311/MBR321 branch also rewrites a running total shared by all rows with the
' same cbncode.
Imports System.Data.OleDb

Partial Module utility

    ''' <summary>
    ''' rpt is used directly as the table name in every SELECT and UPDATE built here. Its mapped
    ''' code (Convert_rpt) is both the Select Case key and the rpt value matched in efass_CONFIG.
    ''' The function never assigns a return value, so callers get nothing back. Any database error
    ''' is reported in a message box and not rethrown.
    ''' </summary>
    Function PopulateTable(ByVal rpt As String)
        ' Untyped on purpose of the flow: it holds whatever ExecuteScalar returns (a numeric sum
        ' or DBNull), and is later inlined into SQL text through its string form.
        Dim value
        Dim param As String
        ' fx receives the rate returned by getFXDetailsGlobus, and fx1 is written to the *_fx
        ' columns in the MBR330 branch. fx2 and fx3 are only handed to that call.
        Dim fx, fx1, fx2, fx3 As Double
        ' Reader over the report table. It stays open for the whole loop, which is why the updates
        ' need a connection of their own.
        Dim dr As OleDbDataReader

        ' cmdSelect is only ever an alias for cmdUpdate. Setting it to Nothing drops that
        ' reference, but the single underlying command and its connection stay in use until the
        ' loop ends.
        Dim cmdUpdate, cmdSelect As OleDbCommand
        Dim cmdString As String
        ' The mapped report code that selects the branch below and is passed as the rpt parameter
        ' to efass_CONFIG. For example, a table whose code maps to "MBR400" takes the seven-column
        ' ageing branch.
        Dim Convert_rpt As String = convertDBRtoMBR(rpt)
        ' The key column of the report table, looked up from the raw table name. Each row's value
        ' in this column is the CBNcode matched in efass_CONFIG and the WHERE key of the row's
        ' update.
        Dim flds As String = GetRptCodeField(rpt)

        ' Everything below, including opening both connections, is inside one Try. A failure at
        ' any row stops the remaining rows, and the rows already updated keep their new values.
        Try
            Dim cmd As New System.Data.OleDb.OleDbCommand
            ' The reading connection is opened separately from the update connection, because an
            ' OleDb connection cannot run other commands while a data reader is open on it.
            cmd.Connection = New System.Data.OleDb.OleDbConnection(global_cnn_str)
            cmd.Connection.Open()
            ' Rows are read in key order. The key column for ORDER BY comes from the mapped code,
            ' while flds comes from the raw table name.
            cmdString = "SELECT * FROM " & rpt & " ORDER BY " & GetRptCodeField(Convert_rpt)
            cmd.CommandText = cmdString
            ' The reader is forward-only, so each row's values (key, code, cbncode) must be read
            ' from dr while that row is current, which the branches do inline.
            dr = cmd.ExecuteReader

            ' With no rows the second connection is never opened, and the function just closes the
            ' reader and its connection.
            If dr.HasRows Then

                cmdUpdate = New System.Data.OleDb.OleDbCommand
                ' Second connection for all sum queries and updates. A single command object is
                ' reused for every statement, so its text and parameters are replaced before each
                ' execution.
                cmdUpdate.Connection = New System.Data.OleDb.OleDbConnection(global_cnn_str)
                cmdUpdate.Connection.Open()

                ' One iteration per report row. Every branch issues at least one sum query and one
                ' update for that row.
                Do While (dr.Read())

                    ' Any mapped code not listed falls to Case Else, which writes a single amount
                    ' column.
                    Select Case Convert_rpt

                        ' Two-part foreign-exchange branch. The rptamt sum feeds the asset
                        ' columns, then the amt0 sum feeds the liability columns, each after a
                        ' call to getFXDetailsGlobus with the row's code.
                        Case "MBR330"

                            cmdSelect = cmdUpdate
                            ' The ? markers bind by position: first the row's key value as
                            ' CBNcode, then the mapped report code as rpt.
                            cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                            ' SUM returns one row even when nothing matches, so the result is
                            ' DBNull rather than Nothing in that case. The next check turns it
                            ' into 0.
                            value = cmdSelect.ExecuteScalar
                            ' Without this, a row with no matching config entries would put an
                            ' empty value into the SQL text below and make the UPDATE invalid.
                            If Convert.IsDBNull(value) Then
                                value = 0
                            End If
                            cmdSelect = Nothing

                            ' getFXDetailsGlobus gets the row's code column, the summed amount,
                            ' fx1 and fx2. After the call, its return value, fx1 and value are
                            ' what get written.
                            cmdSelect = cmdUpdate

                            'Compute fx rate and linked naira value
                            fx = getFXDetailsGlobus(dr("code").ToString, value, fx1, fx2)

                            ' The numbers are inlined as text through their string form, and only
                            ' the row key is a bound parameter. This update also stores the
                            ' returned rate in EXCHANGE_RATES, which the liability update below
                            ' does not touch.
                            cmdString = "update " & rpt & " SET ASSET_fx = " & fx1 & ", EXCHANGE_RATES = " & fx & ", ASSET_Naira = " & value & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            cmdSelect = Nothing

                            cmdSelect = cmdUpdate
                            ' Same query as above, but summing amt0. The liability side of the
                            ' same row therefore comes from a different efass_CONFIG column.
                            cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                            value = cmdSelect.ExecuteScalar
                            If Convert.IsDBNull(value) Then
                                value = 0
                            End If
                            cmdSelect = Nothing
                            cmdSelect = cmdUpdate

                            'Compute fx rate and linked naira value
                            fx = getFXDetailsGlobus(dr("code").ToString, value, fx1, fx3)

                            ' The liability update writes only LIAB_fx and LIAB_Naira. The rate
                            ' returned by this second getFXDetailsGlobus call is held in fx but
                            ' not stored.
                            cmdString = "update " & rpt & " SET LIAB_fx = " & fx1 & ", LIAB_Naira = " & value & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            cmdSelect = Nothing


                        ' The loop runs only for i = 0, so this branch issues one sum query
                        ' (rptamt) and writes one column, NAIRA. Cases 1 to 6 are never reached.
                        Case "MBR335"
                            i = 0
                            ' Loop shape shared with the other list branches: each pass sets the
                            ' query for position i, appends "COLUMN = ", runs the sum, then
                            ' appends the value and a comma.
                            Do While (i <= 0)
                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        ' param is shared across rows and branches. It must be
                                        ' empty here, which the reset after each branch's update
                                        ' ensures.
                                        param += " NAIRA = "
                                    Case 1
                                    Case 2
                                    Case 3
                                    Case 4
                                    Case 5
                                    Case 6
                                End Select
                                ' Every pass reuses the one command. SetQueryParameters clears the
                                ' previous parameters, so the two ? markers always get exactly two
                                ' values.
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                ' After the single pass param reads like " NAIRA = 0,". The
                                ' trailing comma is removed before the update.
                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            ' Drops the last comma so the SET list is valid. This assumes at least
                            ' one pass ran, which the i <= bound guarantees.
                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            ' The SET list carries literal values, and only the row key is bound.
                            ' For example, the update becomes "update T SET  NAIRA = 125 where KEY
                            ' = ?".
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            ' Reset so the next row, whichever branch it takes, starts its SET
                            ' list from empty instead of appending to this one.
                            param = ""
                            cmdSelect = Nothing

                        ' Seven passes (i = 0..6) map rptamt, amt0 … amt5 in order onto the
                        ' maturity buckets DAYS0_30 … TOTAL.
                        Case "MBR400"
                            i = 0
                            ' The bound must match the highest Case below. A larger bound would
                            ' rerun the last query text with no new column name, and a smaller one
                            ' would leave columns unset.
                            Do While (i <= 6)

                                ' Position i fixes both the source column and the target column,
                                ' so the two stay paired. For example, i = 3 sums amt2 into
                                ' DAYS181_365.
                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DAYS0_30 = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DAYS31_90 = "
                                    Case 2
                                        cmdString = "Select sum(amt1) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DAYS91_180 = "
                                    Case 3
                                        cmdString = "Select sum(amt2) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DAYS181_365 = "
                                    Case 4
                                        cmdString = "Select sum(amt3) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " ABOVE1YRBELOW3YR = "
                                    Case 5
                                        cmdString = "Select sum(amt4) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " ABOVE3YR = "
                                    Case 6
                                        cmdString = "Select sum(amt5) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                ' Same two parameters on every pass, so only the summed column
                                ' changes between passes, never the filter.
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                ' With sums 10, 20, 30, 0, 5, 0, 65, param ends as " DAYS0_30 =
                                ' 10, DAYS31_90 = 20, … TOTAL = 65,". Trimming removes only that
                                ' final comma.
                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            ' Exactly one trailing comma exists at this point, because each pass
                            ' appends one comma after its value.
                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Nine passes (i = 0..8) map rptamt, amt0 … amt7 onto the loan-type
                        ' columns ending in TOTAL. Both codes share the same target column names.
                        Case "MBR500", "QBR1100"
                            i = 0
                            ' Bound 8 matches Cases 0 to 8. Changing the column set means changing
                            ' both the cases and this bound.
                            Do While (i <= 8)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " L_A_TERM_LOAN = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " L_A_OVER_DRAFT = "
                                    Case 2
                                        cmdString = "Select sum(amt1) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " L_A_OTHERS = "
                                    Case 3
                                        cmdString = "Select sum(amt2) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " ADVANCES_UNDER_LEASE = "
                                    Case 4
                                        cmdString = "Select sum(amt3) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " BANKERS_ACCEPTANCES = "
                                    Case 5
                                        cmdString = "Select sum(amt4) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " COMMERCIAL_PAPERS = "
                                    Case 6
                                        cmdString = "Select sum(amt5) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " BILL_DISCOUNTED = "
                                    Case 7
                                        cmdString = "Select sum(amt6) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OTHERS = "
                                    Case 8
                                        cmdString = "Select sum(amt7) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Nine passes (i = 0..8) map rptamt, amt0 … amt7 onto the government,
                        ' customer and TOTAL_CREDIT columns.
                        Case "MBR600"
                            i = 0
                            Do While (i <= 8)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " FED_GOVT = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " STATE_GOVTS = "
                                    Case 2
                                        cmdString = "Select sum(amt1) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " LOCAL_GOVTS = "
                                    Case 3
                                        cmdString = "Select sum(amt2) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " FED = "
                                    Case 4
                                        cmdString = "Select sum(amt3) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " STATE = "
                                    Case 5
                                        cmdString = "Select sum(amt4) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " COMPANIES = "
                                    Case 6
                                        cmdString = "Select sum(amt5) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " INDIVIDUALS = "
                                    Case 7
                                        cmdString = "Select sum(amt6) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OTHER_CUSTOMERS = "
                                    Case 8
                                        cmdString = "Select sum(amt7) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL_CREDIT = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Two passes: rptamt into OUTSTANDING_AT_ENDOFMONTH and amt0 into
                        ' INTEREST_PAID_PAYABLE_DURING_MONTHS.
                        Case "MBR700"
                            i = 0
                            Do While (i <= 1)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OUTSTANDING_AT_ENDOFMONTH = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " INTEREST_PAID_PAYABLE_DURING_MONTHS = "

                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Two passes: rptamt into NO_OF_ACCOUNTS and amt0 into AMOUNT. The account
                        ' count is read through the same SUM query as the amounts.
                        Case "MBR450"
                            i = 0
                            Do While (i <= 1)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " NO_OF_ACCOUNTS = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " AMOUNT = "

                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Eight passes (i = 0..7) map rptamt, amt0 … amt6 onto the deposit-type
                        ' columns ending in TOTAL_DEPOSITS.
                        Case "MBR800"
                            i = 0
                            Do While (i <= 7)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DEMAND = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " SAVINGS = "
                                    Case 2
                                        cmdString = "Select sum(amt1) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " UPTO90DAYS = "
                                    Case 3
                                        cmdString = "Select sum(amt2) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DAYS_91TO180 = "
                                    Case 4
                                        cmdString = "Select sum(amt3) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DAYS_181TO365 = "
                                    Case 5
                                        cmdString = "Select sum(amt4) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OVER365DAYS = "
                                    Case 6
                                        cmdString = "Select sum(amt5) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " DOMICILIARY_ACCOUNT = "
                                    Case 7
                                        cmdString = "Select sum(amt6) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL_DEPOSITS = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Two passes: rptamt into LATEST_QUARTER and amt0 into YEAR_TO_DATE. Both
                        ' codes write the same columns.
                        Case "MBR1000", "QBR1000"
                            i = 0
                            Do While (i <= 1)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " LATEST_QUARTER = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " YEAR_TO_DATE = "

                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Each row is matched on its key and its cbncode column. After the row's
                        ' amount is set, every row sharing that cbncode gets total rewritten with
                        ' the current sum of amount.
                        Case "MBR311", "MBR321"
                            cmdSelect = cmdUpdate
                            ' Three positional values: the row key as CBNcode, the mapped code as
                            ' rpt, and the row's cbncode as fld0.
                            cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ? AND fld0 = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt, dr("cbncode").ToString)
                            value = cmdSelect.ExecuteScalar
                            If Convert.IsDBNull(value) Then
                                value = 0
                            End If
                            cmdSelect = Nothing

                            cmdSelect = cmdUpdate
                            ' The update matches both key and cbncode, so only rows with this
                            ' exact pair receive the amount.
                            cmdString = "update " & rpt & " SET amount = " & value & " where " & flds & " = ? and cbncode = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString, dr("cbncode").ToString)
                            cmdSelect.ExecuteNonQuery()
                            cmdSelect = Nothing

                            cmdSelect = cmdUpdate
                            ' The sum is re-read after every row's update. For rows A and B
                            ' sharing cbncode X with new amounts 5 and 7, total is A's 5 plus B's
                            ' old amount after A, and 12 after B.
                            cmdString = "Select sum(amount) from " & rpt & " where CBNcode= ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr("cbncode").ToString)
                            value = cmdSelect.ExecuteScalar

                            If Convert.IsDBNull(value) Then
                                value = 0
                            End If
                            cmdSelect = Nothing

                            cmdSelect = cmdUpdate
                            ' Writes the same total into every row with this cbncode, not just the
                            ' current row. The last row processed for a cbncode therefore leaves
                            ' the final value.
                            cmdString = "update " & rpt & " SET total = " & value & " where cbncode = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr("cbncode").ToString)
                            cmdSelect.ExecuteNonQuery()
                            cmdSelect = Nothing

                        ' Five passes, and unlike the other list branches they start at amt0, not
                        ' rptamt: amt0 … amt4 go into the naira-band columns and TOTAL.
                        Case "QBR1200", "QBR1210Temp"
                            i = 0
                            Do While (i <= 4)

                                Select Case i
                                    Case 0
                                        ' rptamt is never summed in this branch, so position 0
                                        ' takes amt0.
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " N_50000 = "
                                    Case 1
                                        cmdString = "Select sum(amt1) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " N_50001_N_200000 = "
                                    Case 2
                                        cmdString = "Select sum(amt2) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " N_200001_N_300000 = "
                                    Case 3
                                        cmdString = "Select sum(amt3) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OVER_N_300000 = "
                                    Case 4
                                        cmdString = "Select sum(amt4) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL = "

                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Single pass: the rptamt sum goes into GROSS_LOANS through the same
                        ' build, trim and update steps as the longer lists.
                        Case "QBR1311"
                            i = 0
                            Do While (i <= 0)
                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " GROSS_LOANS = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Single pass: the rptamt sum goes into TOTAL_OTHER_ASSETS.
                        Case "QBR1400"
                            i = 0
                            Do While (i <= 0)
                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL_OTHER_ASSETS = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Single pass: the rptamt sum goes into TOTAL_VALUE_OF_ENGAGEMENTS.
                        Case "QBR1500"
                            i = 0
                            Do While (i <= 0)
                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " TOTAL_VALUE_OF_ENGAGEMENTS = "
                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Three passes: rptamt into CREDITS, amt0 into OTHER_ASSETS, amt1 into
                        ' OFF_BALANCE_SHEET_COMMITMENTS.
                        Case "QBR1600"
                            i = 0
                            Do While (i <= 2)

                                Select Case i
                                    Case 0
                                        cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " CREDITS = "
                                    Case 1
                                        cmdString = "Select sum(amt0) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OTHER_ASSETS = "
                                    Case 2
                                        cmdString = "Select sum(amt1) from efass_CONFIG where CBNcode= ? and rpt = ?"
                                        param += " OFF_BALANCE_SHEET_COMMITMENTS = "

                                End Select
                                cmdSelect = cmdUpdate
                                cmdSelect.CommandText = cmdString
                                SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                                value = cmdSelect.ExecuteScalar

                                If Convert.IsDBNull(value) Then
                                    value = 0
                                End If
                                cmdSelect = Nothing

                                param += value.ToString + ","
                                i = i + 1
                            Loop

                            param = param.Remove(param.Length - 1, 1)
                            cmdSelect = cmdUpdate
                            cmdString = "update " & rpt & " SET " & param & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            param = ""
                            cmdSelect = Nothing

                        ' Default for every other mapped code. The target table is expected to
                        ' have an amount column, and it receives the rptamt sum keyed by the row's
                        ' key value.
                        Case Else

                            cmdSelect = cmdUpdate
                            cmdString = "Select sum(rptamt) from efass_CONFIG where CBNcode= ? and rpt = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString, Convert_rpt)
                            value = cmdSelect.ExecuteScalar
                            If Convert.IsDBNull(value) Then
                                value = 0
                            End If
                            cmdSelect = Nothing

                            cmdSelect = cmdUpdate
                            ' The sum is inlined as text, and a missing match has already become
                            ' 0, so the row's amount is set to 0 rather than left unchanged.
                            cmdString = "update " & rpt & " SET amount = " & value & " where " & flds & " = ?"
                            cmdSelect.CommandText = cmdString
                            SetQueryParameters(cmdSelect, dr(flds).ToString)
                            cmdSelect.ExecuteNonQuery()
                            cmdSelect = Nothing
                    End Select


                Loop
                ' Closed only after the last row, because the same command and connection serve
                ' every row's statements.
                cmdUpdate.Connection.Close()
            End If

            ' The reader is closed before its connection. On the empty-table path this is the only
            ' cleanup that runs.
            dr.Close()
            cmd.Connection.Close()

        Catch ex As Exception
            ' The error text is shown and execution continues after the Try. Connections opened
            ' before the failure are not closed on this path.
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Binds the given values, in order, to the ? markers of the command's current text. The count
    ''' passed must equal the number of markers, for example two for the sum queries and one for
    ''' most updates.
    ''' </summary>
    Private Sub SetQueryParameters(ByVal command As OleDbCommand, ByVal ParamArray values() As Object)
        ' Required because one command object is reused: without clearing, parameters from the
        ' previous statement would pile up and shift the positional binding.
        command.Parameters.Clear()
        For index As Integer = 0 To values.Length - 1
            ' OleDb binds by position, so the "@p" names only keep the parameters distinct. It is
            ' the order of values that decides which ? each fills.
            command.Parameters.AddWithValue("@p" & index, values(index))
        Next
    End Sub

End Module
