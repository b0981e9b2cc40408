' Recomputes the amount columns of the EFASS_CONFIG rows for one report, then rolls them up into
' combination rows. PopulateConfigTable400 first zeroes the report's amounts. It then reads the
' report's non-'C' rows in seq_no order and, by each row's RPTType, gets values from ODBC queries,
' getAmount, literal text or a lookup table, writing them into rptAmt and Amt0 to Amt5 over a
' second OLE DB connection. It then calls GetTotals, which sums those columns into every 'C' row
' by matching cbncode. ResetTable zeroes an amount column in a named table, and QuoteLiteral
' escapes text placed inside SQL literals.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Module utility
    ''' <summary>
    ''' Works in three phases on one report: zero its amounts, fill each non-'C' row column by
    ''' column, then call GetTotals. glib is passed to every helper that builds SQL. An exception
    ''' inside the Try shows a message box and leaves the updates already written in place.
    ''' GetTotals still runs, because its call sits after the Try block.
    ''' </summary>
    Public Function PopulateConfigTable400(ByVal rpt As String, ByVal glib As String)
        Try
            Dim iRptCode, iType, ictr, iDest As Integer
            Dim strSQL, strSQL2, strRfld, ivallist2, sText, strDPT, strlob, strOBS As String
            Dim dref, dtot As Double
            Dim iceiling, ibase As Boolean
            Dim tmpValue As Object
            ' connCmd keeps the outer reader open for the whole pass, so every per-row update goes
            ' through connCmdLOOP on its own connection.
            Dim connCmd, connCmdLOOP As New OleDbCommand
            Dim connRS, connRS2 As OleDbDataReader
            Dim odbcRS As OdbcDataReader
            Dim objValue, obj1, obj2 As Object
            connCmdLOOP.Connection = New OleDbConnection(global_cnn_str)
            connCmdLOOP.CommandTimeout = 100000
            connCmdLOOP.Connection.Open()
            ' The ODBC connection starts closed here; each bucket in the 'L' branch opens it and
            ' closes it around a single reader.
            Dim connodbcCmd As New OdbcCommand
            connodbcCmd.Connection = New OdbcConnection(global_odbc_str)
            With connCmd
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 10000
                ' Builds "... rptAMT = 0, CBNAMT = 0, AMT0 = 0 ... AMT7 = 0 WHERE RPT = ?". Every
                ' row of the report therefore starts from zero, and a column never written below,
                ' or a row whose type matches no case, keeps 0.
                strSQL = "update EFASS_CONFIG SET  rptAMT = 0, CBNAMT = 0"
                For ictr = 0 To 7
                    strSQL = strSQL & ", AMT" & ictr.ToString.Trim & " = 0"
                Next
                strSQL = strSQL & " WHERE RPT = ?"
                .CommandText = strSQL
                .Parameters.AddWithValue("@rpt", If(rpt, ""))
                .ExecuteNonQuery()

                ' 'C' rows are left out because GetTotals fills them from the other rows
                ' afterwards; seq_no fixes the order in which rows are processed.
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"
                connRS = .ExecuteReader()
                .Parameters.Clear()
            End With
            If connRS.HasRows = True Then
                Do While connRS.Read
                    ' rpttype selects how the row's values are obtained; a type matching none of
                    ' the cases is skipped.
                    Select Case connRS("rpttype")
                        Case "L"
                            ' The bucket loop runs ictr from 0 to 6: ictr 0 writes rptAmt and ictr
                            ' n writes Amt(n-1), so ictr 6 writes Amt5.
                            iDest = 6
                            strSQL = connRS("rptcode")
                            ' GetSelection400 turns the row's rptcode into a base query; a blank
                            ' result skips all seven buckets, so the row keeps its zeros.
                            strSQL = GetSelection400(strSQL, glib)
                            If strSQL.Trim <> "" Then
                                ' dref is the running sum of the values fetched so far for this
                                ' row; it is used when an entry resolves to %total%.
                                dref = 0
                                For ictr = 0 To iDest
                                    Select Case ictr
                                        ' Each bucket adds a window on otmdt relative to the
                                        ' %endofmonth...% tokens. Bucket 0 covers up to 30 days, 1
                                        ' covers 30 to 90 days, 2 covers 90 to 180 days, 3 runs to
                                        ' one year, 4 runs to three years, and 5 covers beyond
                                        ' three years. Bucket 6 keeps the base query with no
                                        ' window, so Amt5 receives the unwindowed amount.
                                        Case 0 : strSQL2 = strSQL & " and otmdt <= %endofmonth+30d%" : strRfld = "rptAmt"
                                        Case 1 : strSQL2 = strSQL & " and otmdt > %endofmonth+30d% and otmdt <= %endofmonth+90d%" : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                        Case 2 : strSQL2 = strSQL & " and otmdt > %endofmonth+90d% and otmdt <= %endofmonth+180d%" : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                        Case 3 : strSQL2 = strSQL & " and otmdt > %endofmonth+180d% and otmdt <= %endofmonth+1yr%" : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                        Case 4 : strSQL2 = strSQL & " and otmdt > %endofmonth+1yr% and otmdt <= %endofmonth+3yr%" : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                        Case 5 : strSQL2 = strSQL & " and otmdt > %endofmonth+3yr% " : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                        Case 6 : strSQL2 = strSQL : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                        Case Else : strSQL2 = strSQL & " and otmdt <= %endofmonth+30%" : strRfld = "Amt" & (ictr - 1).ToString.Trim
                                    End Select
                                    ' The tokens go to processSQLString with glib, and the group
                                    ' by v5tdt clause is appended only after that step.
                                    strSQL2 = processSQLString(strSQL2, glib)
                                    strSQL2 = strSQL2 & " group by v5tdt "
                                    With connodbcCmd
                                        .CommandTimeout = 1000000
                                        .Connection.Open()
                                        .CommandText = strSQL2
                                        Select Case strSQL2
                                            Case "" : tmpValue = 0
                                            Case "%total%" : tmpValue = dref
                                            Case Else
                                                ' Each result row has a type code in column 0 and
                                                ' amount text in column 1. 'L' subtracts and 'D'
                                                ' adds, so rows ('D', 500) and ('L', 200) give 300.
                                                ' Any other code shows a message and resets the
                                                ' accumulated value to 0, after which later rows
                                                ' keep adding to it.
                                                tmpValue = 0 : odbcRS = .ExecuteReader
                                                If odbcRS.HasRows Then
                                                    Do While odbcRS.Read
                                                        obj1 = odbcRS(0)
                                                        Select Case obj1
                                                            Case "L" : tmpValue -= Convert.ToDouble(odbcRS.GetString(1))
                                                            Case "D" : tmpValue += Convert.ToDouble(odbcRS.GetString(1))
                                                            Case Else : MsgBox("invalid deal type") : tmpValue = 0
                                                        End Select
                                                    Loop
                                                Else
                                                    tmpValue = 0
                                                End If
                                                If IsDBNull(tmpValue) Then tmpValue = 0
                                                ' The bucket value is added to dref before the sign
                                                ' flip below, so dref holds unflipped amounts.
                                                dref = dref + CDbl(tmpValue)
                                        End Select
                                    End With
                                    odbcRS.Close()
                                    connodbcCmd.Connection.Close()

                                    ' A signcomp of '-' negates only the value written, never
                                    ' dref.
                                    If connRS("signcomp") = "-" Then tmpValue = tmpValue * -1
                                    With connCmdLOOP
                                        ' The bucket column and CBNAMT get the same value on every
                                        ' pass, so after the loop CBNAMT holds the last bucket
                                        ' written, the same value as Amt5.
                                        strSQL = "update efass_config SET " & strRfld & " = ?, CBNAMT = ? where s_n = ?"
                                        .CommandText = strSQL
                                        .Parameters.Clear()
                                        .Parameters.AddWithValue("@amt", tmpValue)
                                        .Parameters.AddWithValue("@cbnamt", tmpValue)
                                        .Parameters.AddWithValue("@sn", connRS("S_N"))
                                        .ExecuteNonQuery()
                                    End With
                                Next
                            End If
                        ' 'S' rows hold seven SQL texts: rptcode feeds rptAmt, and FLD0 to FLD5
                        ' feed Amt0 to Amt5. A null column leaves the text empty and writes 0.
                        Case "S"
                            dref = 0
                            iDest = 6
                            For ictr = 0 To iDest
                                strSQL = ""
                                Select Case ictr
                                    Case 0 : If Not IsDBNull(connRS("rptcode")) Then strSQL = connRS("rptcode")
                                        strRfld = "rptAmt"
                                    Case Else : If Not IsDBNull(connRS("FLD" & (ictr - 1).ToString.Trim)) Then strSQL = connRS("FLD" & (ictr - 1).ToString.Trim)
                                        strRfld = "Amt" & (ictr - 1).ToString.Trim
                                End Select
                                strSQL = processSQLString(strSQL, glib)
                                ' An entry of %total% writes the sum of the row's earlier columns.
                                ' For example, 100 in rptAmt, 40 in Amt0 and %total% in Amt1
                                ' writes 140 to Amt1, and dref stays 140 for later columns.
                                Select Case strSQL
                                    Case "" : tmpValue = 0
                                    Case "%total%" : tmpValue = dref
                                    Case Else
                                        ' getAmount runs the processed query, and a DBNull result
                                        ' counts as 0.
                                        tmpValue = getAmount(strSQL)
                                        If IsDBNull(tmpValue) Then tmpValue = 0
                                        dref = dref + CDbl(tmpValue)
                                End Select
                                If connRS("signcomp") = "-" Then tmpValue = tmpValue * -1
                                With connCmdLOOP
                                    strSQL = "update efass_config SET " & strRfld & " = ?, CBNAMT = ? where s_n = ?"
                                    .CommandText = strSQL
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@amt", tmpValue)
                                    .Parameters.AddWithValue("@cbnamt", tmpValue)
                                    .Parameters.AddWithValue("@sn", connRS("S_N"))
                                    .ExecuteNonQuery()
                                End With
                            Next
                        ' 'L1' differs from 'S' only in that each entry other than %total% is
                        ' first expanded by GetSelectionCrit with glib, and only then passed to
                        ' processSQLString.
                        Case "L1"
                            dref = 0
                            iDest = 6
                            For ictr = 0 To iDest
                                strSQL = ""
                                Select Case ictr
                                    Case 0 : If Not IsDBNull(connRS("rptcode")) Then
                                            strSQL = connRS("rptcode")
                                            ' %total% is tested before expansion, so the marker
                                            ' reaches the Select below unchanged.
                                            If strSQL <> "%total%" Then strSQL = GetSelectionCrit(connRS("rptcode"), glib)
                                        End If
                                        strRfld = "rptAmt"
                                    Case Else : If Not IsDBNull(connRS("FLD" & (ictr - 1).ToString.Trim)) Then
                                            strSQL = connRS("FLD" & (ictr - 1).ToString.Trim)
                                            If strSQL <> "%total%" Then strSQL = GetSelectionCrit(connRS("FLD" & (ictr - 1).ToString.Trim), glib)
                                        End If
                                        strRfld = "Amt" & (ictr - 1).ToString.Trim
                                End Select
                                strSQL = processSQLString(strSQL, glib)
                                Select Case strSQL
                                    Case "" : tmpValue = 0
                                    Case "%total%" : tmpValue = dref
                                    Case Else
                                        tmpValue = getAmount(strSQL)
                                        If IsDBNull(tmpValue) Then tmpValue = 0
                                        dref = dref + CDbl(tmpValue)
                                End Select
                                If connRS("signcomp") = "-" Then tmpValue = tmpValue * -1
                                With connCmdLOOP
                                    strSQL = "update efass_config SET " & strRfld & " = ?, CBNAMT = ? where s_n = ?"
                                    .CommandText = strSQL
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@amt", tmpValue)
                                    .Parameters.AddWithValue("@cbnamt", tmpValue)
                                    .Parameters.AddWithValue("@sn", connRS("S_N"))
                                    .ExecuteNonQuery()
                                End With
                            Next
                        ' 'A' rows hold account keys instead of SQL; each key is cut at fixed
                        ' positions and its balances are summed from scpf.
                        Case "A"       'Account Search
                            dref = 0
                            iDest = 6
                            For ictr = 0 To iDest
                                strSQL = ""
                                Select Case ictr
                                    Case 0 : If Not IsDBNull(connRS("rptcode")) Then
                                            strOBS = connRS("rptcode")
                                            If strOBS <> "%total%" Then
                                                ' The key must have at least 15 characters.
                                                ' Characters 0-3 go to scab, 5-10 to scan and 12-14
                                                ' to scas, and positions 4 and 11 are skipped, as in
                                                ' a key shaped AAAA-BBBBBB-CCC. A shorter key makes
                                                ' Substring throw, which ends the whole pass at the
                                                ' Catch. Each part goes through QuoteLiteral because
                                                ' it sits inside quotes.
                                                strSQL2 = "Select sum((scbal + scsuma)/100) from %db%.scpf where scab = '" & QuoteLiteral(strOBS.Substring(0, 4)) & "' and scan = '" & QuoteLiteral(strOBS.Substring(5, 6)) & "' and scas = '" & QuoteLiteral(strOBS.Substring(12, 3)) & "'"
                                                strSQL = processSQLString(strSQL2, glib)
                                            Else
                                                strSQL = strOBS
                                            End If
                                        End If
                                        strRfld = "rptAmt"
                                    Case Else : If Not IsDBNull(connRS("FLD" & (ictr - 1).ToString.Trim)) Then
                                            strOBS = connRS("FLD" & (ictr - 1).ToString.Trim)
                                            If strOBS <> "%total%" Then
                                                strSQL2 = "Select sum((scbal + scsuma)/100) from %db%.scpf where scab = '" & QuoteLiteral(strOBS.Substring(0, 4)) & "' and scan = '" & QuoteLiteral(strOBS.Substring(5, 6)) & "' and scas = '" & QuoteLiteral(strOBS.Substring(12, 3)) & "'"
                                                strSQL = processSQLString(strSQL2, glib)
                                            Else
                                                strSQL = strOBS
                                            End If
                                        End If
                                        strRfld = "Amt" & (ictr - 1).ToString.Trim
                                End Select
                                strSQL = processSQLString(strSQL, glib)
                                Select Case strSQL
                                    Case "" : tmpValue = 0
                                    Case "%total%" : tmpValue = dref
                                    Case Else
                                        tmpValue = getAmount(strSQL)
                                        If IsDBNull(tmpValue) Then tmpValue = 0
                                        dref = dref + CDbl(tmpValue)
                                End Select
                                If connRS("signcomp") = "-" Then tmpValue = tmpValue * -1
                                With connCmdLOOP
                                    strSQL = "update efass_config SET " & strRfld & " = ?, CBNAMT = ? where s_n = ?"
                                    .CommandText = strSQL
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@amt", tmpValue)
                                    .Parameters.AddWithValue("@cbnamt", tmpValue)
                                    .Parameters.AddWithValue("@sn", connRS("S_N"))
                                    .ExecuteNonQuery()
                                End With
                            Next
                        ' 'V' rows store literal numbers. The text itself is written to the
                        ' column, and its Val is added to dref, so "12.5" adds 12.5 and "abc" adds
                        ' 0.
                        Case "V"          'value
                            dref = 0
                            iDest = 6
                            For ictr = 0 To iDest
                                strSQL = ""
                                Select Case ictr
                                    ' ToString is taken before the null check, so strOBS is always
                                    ' set; a null rptcode still leaves strSQL empty and writes 0.
                                    Case 0 : strOBS = connRS("rptcode").ToString
                                        If Not IsDBNull(connRS("rptcode")) Then strSQL = strOBS
                                        strRfld = "rptAmt"
                                    Case Else : If Not IsDBNull(connRS("FLD" & (ictr - 1).ToString.Trim)) Then
                                            strOBS = connRS("FLD" & (ictr - 1).ToString.Trim)
                                            strSQL = strOBS
                                        End If
                                        strRfld = "Amt" & (ictr - 1).ToString.Trim
                                End Select
                                Select Case strSQL
                                    Case "" : tmpValue = 0
                                    Case "%total%" : tmpValue = dref
                                    Case Else
                                        tmpValue = strSQL
                                        If IsDBNull(tmpValue) Then tmpValue = 0
                                        dref = dref + Val(tmpValue)
                                End Select
                                ' Under Option Strict Off the text is converted when multiplied,
                                ' so a '-' sign turns "12.5" into -12.5 before it is written.
                                If connRS("signcomp") = "-" Then tmpValue = tmpValue * -1
                                With connCmdLOOP
                                    strSQL = "update efass_config SET " & strRfld & " = ?, CBNAMT = ? where s_n = ?"
                                    .CommandText = strSQL
                                    .Parameters.Clear()
                                    .Parameters.AddWithValue("@amt", tmpValue)
                                    .Parameters.AddWithValue("@cbnamt", tmpValue)
                                    .Parameters.AddWithValue("@sn", connRS("S_N"))
                                    .ExecuteNonQuery()
                                End With
                            Next
                        Case "M"        'misc
                            ' 'M' rows read one value from another table. fld1 names the column,
                            ' which is scaled by 1000, and rptcode names the table.
                            ' GetRptCodeField supplies the key column, and fld0 is bound as the
                            ' key value.
                            strSQL = "Select " & connRS("fld1") & "*1000 from " & connRS("rptcode") & " where " & GetRptCodeField(connRS("rptcode")) & " = ?"

                            With connCmdLOOP
                                .CommandText = strSQL
                                .Parameters.Clear()
                                .Parameters.AddWithValue("@code", connRS("fld0"))
                                ' The single scalar is written to RPTamt, amt5 and CBNAMT
                                ' together; the other Amt columns keep the zeros from the first
                                ' update.
                                tmpValue = .ExecuteScalar()
                            End With
                            If connRS("signcomp") = "-" Then tmpValue = tmpValue * -1
                            dref += tmpValue
                            With connCmdLOOP
                                strSQL = "update efass_config SET RPTamt = ?, amt5 = ?, CBNAMT = ? where s_n = ?"
                                .CommandText = strSQL
                                .Parameters.Clear()
                                .Parameters.AddWithValue("@rptamt", tmpValue)
                                .Parameters.AddWithValue("@amt5", tmpValue)
                                .Parameters.AddWithValue("@cbnamt", tmpValue)
                                .Parameters.AddWithValue("@sn", connRS("S_N"))
                                .ExecuteNonQuery()
                            End With
                    End Select
                Loop
            Else
            End If
            ' These closes run only on the normal path; the ODBC connection was already closed
            ' after each bucket.
            connRS.Close()
            connCmd.Connection.Close()
            connCmdLOOP.Connection.Close()
            connodbcCmd.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Runs even when the Try block failed, so 'C' rows are totalled from whatever was written
        ' up to that point.
        GetTotals(rpt)
    End Function
    ''' <summary>
    ''' Sets amount to 0 on every row of the table named by rpt. The name is quoted as an identifier
    ''' for the open connection, so characters in it cannot end the statement early. Errors only
    ''' reach the debug output.
    ''' </summary>
    Public Function ResetTable(ByVal rpt As String)
        Try
            Dim strSQL As String
            Dim connCmd As New OleDbCommand
            With connCmd
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                strSQL = "update " & New OleDbCommandBuilder().QuoteIdentifier(rpt, .Connection) & " set amount = 0"
                .CommandText = strSQL
                .ExecuteNonQuery()
            End With
            connCmd.Connection.Close()
        Catch ex As Exception
            Debug.WriteLine(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Fills each 'C' row of the report with column sums over the rows whose cbncode equals that
    ''' row's rptcode. An exception ends the pass without any message.
    ''' </summary>
    Public Function GetTotals(ByVal rpt As String)
        Try
            Dim iCtr As Integer
            Dim strSQL, strRptCode As String
            Dim tmpValue As Object
            Dim connCmd, connCmdLOOP As New OleDbCommand
            Dim connRS As OleDbDataReader

            With connCmd
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                ' The order matters when a 'C' row itself carries a cbncode: a later total then
                ' includes the sum already written into the earlier 'C' row.
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE RPTType = 'C' and RPT = ? ORDER BY SEQ_NO, CBNCODE"
                .Parameters.AddWithValue("@rpt", If(rpt, ""))
                connRS = .ExecuteReader()
            End With
            If connRS.HasRows = True Then
                connCmdLOOP.Connection = New OleDbConnection(global_cnn_str)
                connCmdLOOP.Connection.Open()
                Do While connRS.Read
                    ' iCtr 0 sums rptamt and iCtr 1 to 8 sum amt0 to amt7, so nine columns are
                    ' totalled, including amt6 and amt7, which PopulateConfigTable400 only zeroes.
                    For iCtr = 0 To 8
                        With connCmdLOOP
                            If iCtr = 0 Then strSQL = "Select sum(rptamt) from efass_CONFIG where cbncode= ? and rpt = ?" _
                             Else strSQL = "Select sum(amt" & (iCtr - 1).ToString & ") from efass_CONFIG where cbncode= ? and rpt = ?"
                            .CommandText = strSQL
                            .Parameters.Clear()
                            .Parameters.AddWithValue("@code", connRS("rptcode"))
                            .Parameters.AddWithValue("@rpt", If(rpt, ""))
                            tmpValue = .ExecuteScalar()
                            ' A code with no matching rows gives DBNull, which is stored as 0.
                            If IsDBNull(tmpValue) Then tmpValue = 0
                            ' The total is written into the SQL text, while the code and report
                            ' stay bound through the two parameters kept from the select. Only the
                            ' rptAMT pass also sets CBNAMT. Every row of the report with that
                            ' RPTcode is updated, not just the current one.
                            If iCtr = 0 Then strSQL = "update efass_config SET rptAMT = " & tmpValue & ", CBNAMT = " & tmpValue & " where RPTcode = ? AND RPT = ?" _
                             Else strSQL = "update efass_config SET AMT" & (iCtr - 1).ToString & " = " & tmpValue & " where RPTcode = ? AND RPT = ?"
                            .CommandText = strSQL
                            .ExecuteNonQuery()
                        End With
                    Next
                Loop
                connCmdLOOP.Connection.Close()
            Else
            End If
            connRS.Close()
            connCmd.Connection.Close()
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the text can sit inside a '...' SQL literal; for example, a'b
    ''' becomes a''b. A null value throws.
    ''' </summary>
    Private Function QuoteLiteral(ByVal value As String) As String
        Return value.Replace("'", "''")
    End Function

End Module
