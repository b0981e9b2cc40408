' Fills the amount columns of the EFASS_CONFIG rows for one report by running generated SQL
' against ledger data and writing the results back row by row. PopulateConfigTable450 stores a
' signed count and sum per row, while PopulateConfigTable1200 stores one value for each of the
' fld0..fld7 criteria columns, with running subtotals. Both zero the report's amounts first, read
' the non-'C' rows in seq_no order on one connection, update each row by s_n on a second
' connection, and then call GetTotals. GetDOMValue and GetDOMValueCnt sum currency-converted
' amounts, and GetDOMValueCnt also filters each row by amount bounds and returns a count through
' its ByRef argument.
Partial Module utility

    ''' <summary>
    ''' For each config row of report rpt, stores a count in rptAmt and a sum in AMT0, limited by
    ''' the row's fld0/fld1 balance range. It returns Nothing because no return value is set, so
    ''' callers get their results only from the table.
    ''' </summary>
    Public Function PopulateConfigTable450(ByVal rpt As String, ByVal glib As String) As Object
        'VARIABLES
        Dim amt As Object
        Dim amt1 As Object
        Dim sqlstr01 As String
        Dim i As Integer
        Dim fld0 As String
        Dim fld1 As String

        Dim rowctr As Integer
        Dim swSum As Integer
        Dim x As Integer

        Dim cmd1 As OleDb.OleDbCommand
        Dim cmd_odbc As Odbc.OdbcCommand
        Dim cmd_update As OleDb.OleDbCommand
        Dim dr1 As OleDb.OleDbDataReader

        Dim critstr As String
        Dim sqlstr2 As String
        Dim dblAmt As Double
        Dim dblAmt1 As Double
        Dim lngAmt1 As Long
        Try

            ' The reader on cmd1's connection stays open for the whole loop, so each per-row
            ' UPDATE runs on cmd_update's own connection.
            cmd_odbc = New Odbc.OdbcCommand
            cmd_odbc.Connection = New Odbc.OdbcConnection(global_odbc_str)
            cmd_odbc.CommandTimeout = 100000
            cmd_odbc.Connection.Open()

            cmd_update = New OleDb.OleDbCommand
            cmd_update.Connection = New OleDb.OleDbConnection(global_cnn_str)
            cmd_update.CommandTimeout = 100000
            cmd_update.Connection.Open()

            cmd1 = New OleDb.OleDbCommand
            With cmd1
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 100000

                ' Builds "update EFASS_CONFIG SET rptAMT = 0, CBNAMT = 0, AMT0 = 0, ... AMT7 = 0
                ' WHERE RPT = ?". Zeroing first means rows skipped by the SELECT below, such as
                ' RPTType 'C', keep 0 instead of an older result.
                sqlstr2 = "update EFASS_CONFIG SET  rptAMT = 0, CBNAMT = 0"
                For x = 0 To 7
                    sqlstr2 = sqlstr2 & ", AMT" & x.ToString.Trim & " = 0"
                Next x
                sqlstr2 = sqlstr2 & " WHERE RPT = ?"
                .CommandText = sqlstr2
                ' A Nothing report code is sent as an empty string instead of a null parameter.
                ' The same parameter is then reused by the SELECT on this command.
                .Parameters.AddWithValue("@rpt", If(rpt, ""))
                .ExecuteNonQuery()

                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"
                dr1 = .ExecuteReader()
            End With

            If dr1.HasRows = True Then
                Do While dr1.Read
                    dblAmt = 0
                    lngAmt1 = 0
                    ' A null bound becomes an empty string, and the chain below reads that as no
                    ' limit on that side.
                    If CONVERT.IsDBNull(dr1("fld0")) Then
                        fld0 = ""
                    Else
                        fld0 = dr1("fld0")
                    End If
                    If CONVERT.IsDBNull(dr1("fld1")) Then
                        fld1 = ""
                    Else
                        fld1 = dr1("fld1")
                    End If

                    ' fld0 is an inclusive lower bound and fld1 an exclusive upper bound on scbal
                    ' + scsuma. For example, fld0 "0" and fld1 "100000" give " and (scbal +
                    ' scsuma) >= 0 and (scbal + scsuma) < 100000". Both values are pasted into the
                    ' SQL as raw text.
                    If fld0 <> "" And fld1 <> "" Then
                        critstr = " and (scbal + scsuma) >= " & fld0 & " and (scbal + scsuma) < " & fld1
                    ElseIf fld0 <> "" Then
                        critstr = " and (scbal + scsuma) >= " & fld0
                    ElseIf fld1 <> "" Then
                        critstr = " and (scbal + scsuma) < " & fld1
                    Else
                        critstr = ""
                    End If

                    ' Each report type builds its queries differently, but every branch adds to
                    ' dblAmt (sum) and lngAmt1 (count). Any other type leaves both at 0, so the
                    ' row is written as zeros.
                    Select Case dr1("rpttype")
                        Case "L"
                            ' rptcode holds a comma-separated list of codes. Each code adds its
                            ' own sum query and count query, both narrowed by critstr.
                            Dim t_list() As String = dr1("rptcode").ToString.Split(",")

                            For x = 0 To t_list.Length - 1
                                sqlstr2 = GetSelectionCrit(t_list(x), glib)
                                ' An empty selection string from GetSelectionCrit means the code
                                ' adds 0 and no query is run.
                                If sqlstr2 = "" Then
                                    amt = 0
                                Else
                                    sqlstr01 = sqlstr2 & critstr
                                    sqlstr01 = processSQLString(sqlstr01, glib)
                                    amt = getAmount(sqlstr01)
                                    Debug.WriteLine(t_list(x) & " : " & amt & " : " & sqlstr01)
                                End If
                                ' getAmount can return DBNull, for example when SUM has no
                                ' matching rows. It is turned into 0 so the addition below does
                                ' not fail.
                                If CONVERT.IsDBNull(amt) Then
                                    amt = 0
                                End If
                                dblAmt = dblAmt + amt

                                sqlstr2 = GetSelectionCritCount(t_list(x), glib)
                                If sqlstr2 = "" Then
                                    amt1 = 0
                                Else
                                    sqlstr01 = sqlstr2 & critstr
                                    sqlstr01 = processSQLString(sqlstr01, glib)
                                    amt1 = getAmount(sqlstr01)
                                End If
                                If CONVERT.IsDBNull(amt1) Then
                                    amt1 = 0
                                End If
                                lngAmt1 = lngAmt1 + amt1
                            Next
                        Case "R"
                            ' Unlike "L", the whole rptcode is passed as one code, and the sum and
                            ' count queries come from GetSelectionSql and GetSelectionSqlCount.
                            sqlstr2 = GetSelectionSql(dr1("rptcode"), glib)
                            If sqlstr2 = "" Then
                                amt = 0
                            Else
                                sqlstr01 = sqlstr2 & critstr
                                sqlstr01 = processSQLString(sqlstr01, glib)
                                amt = getAmount(sqlstr01)
                            End If
                            If CONVERT.IsDBNull(amt) Then
                                amt = 0
                            End If
                            dblAmt = dblAmt + amt

                            sqlstr2 = GetSelectionSqlCount(dr1("rptcode"), glib)
                            If sqlstr2 = "" Then
                                amt1 = 0
                            Else
                                sqlstr01 = sqlstr2 & critstr
                                sqlstr01 = processSQLString(sqlstr01, glib)
                                amt1 = getAmount(sqlstr01)
                            End If
                            If CONVERT.IsDBNull(amt1) Then
                                amt1 = 0
                            End If
                            lngAmt1 = lngAmt1 + amt1

                        Case "S2" 'SUB-LEDGER - Special Case
                            ' For S2, the fld0 column holds the full sum query and rptcode holds
                            ' the full count query. critstr is not added here.
                            sqlstr2 = dr1("fld0")
                            sqlstr2 = processSQLString(sqlstr2, glib)
                            amt = getAmount(sqlstr2)
                            If CONVERT.IsDBNull(amt) Then
                                amt = 0
                            End If
                            dblAmt = dblAmt + amt

                            sqlstr2 = dr1("rptcode")
                            sqlstr2 = processSQLString(sqlstr2, glib)
                            amt1 = getAmount(sqlstr2)
                            If CONVERT.IsDBNull(amt1) Then
                                amt1 = 0
                            End If
                            lngAmt1 = lngAmt1 + amt1
                        Case "F" 'DOM-BASIS
                            ' For each listed code, GetDOMValueCnt returns the converted sum and
                            ' writes the matching row count back into amt1 through its ByRef
                            ' argument.
                            Dim t_list() As String = dr1("rptcode").ToString.Split(",")
                            For x = 0 To t_list.Length - 1
                                ' amt1 is reset for each code because it carries the count out of
                                ' GetDOMValueCnt, which lngAmt1 then accumulates.
                                amt1 = 0
                                sqlstr01 = GetSelectionCritDOM(t_list(x), dr1("RPTTYPE"), glib)

                                ' fld0 and fld1 go in as crit1 and crit2. There the lower bound is
                                ' exclusive and the upper bound inclusive, the reverse of critstr,
                                ' and they are checked against the converted amount instead of
                                ' scbal + scsuma.
                                amt = GetDOMValueCnt(sqlstr01, glib, fld0, fld1, amt1)

                                If CONVERT.IsDBNull(amt) Then
                                    amt = 0
                                End If

                                dblAmt = dblAmt + amt
                                lngAmt1 = lngAmt1 + amt1
                            Next
                    End Select

                    ' A "-" in SIGNCOMP flips both the count and the sum before they are stored.
                    If dr1("SIGNCOMP") = "-" Then
                        lngAmt1 = lngAmt1 * -1
                        dblAmt = dblAmt * -1
                    End If
                    fld1 = "rptAmt"

                    ' The count goes to rptAmt and the sum to AMT0. Both numbers are turned into
                    ' text and concatenated into the SQL.
                    sqlstr2 = "update efass_config SET " & fld1 & " = " & lngAmt1 & ", AMT0 = " & dblAmt & " where s_n = " & dr1("s_n")
                    cmd_update.CommandText = sqlstr2
                    cmd_update.ExecuteNonQuery()
                Loop
            End If

            dr1.Close()
            cmd1.Connection.Close()
            cmd_update.Connection.Close()
            cmd_odbc.Connection.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' Runs even after an error has been shown, so totals are recomputed from whatever rows
        ' were updated before the failure.
        GetTotals(rpt)

    End Function

    ''' <summary>
    ''' For each config row of report rpt, evaluates each non-null criteria column fld0..fld7 and
    ''' writes the result to AMTn and CBNAmt. A non-empty branchCode limits every query to that
    ''' branch through scab.
    ''' </summary>
    Public Function PopulateConfigTable1200(ByVal rpt As String, ByVal glib As String, ByVal branchCode As String) As Object
        'VARIABLES
        Dim amt As Object
        Dim amt1 As Object
        Dim sqlstr01 As String
        Dim i As Integer
        Dim fld0 As String
        Dim fld1 As String
        Dim dblAmt1 As Double
        Dim dblAmt3 As Double
        Dim x As Integer

        Dim cmd1 As OleDb.OleDbCommand
        Dim cmd_odbc As Odbc.OdbcCommand
        Dim cmd_update As OleDb.OleDbCommand
        Dim dr1 As OleDb.OleDbDataReader

        Dim critstr As String
        Dim pos As Integer
        Dim firsttime As Boolean
        Dim sqlstr2 As String
        Dim dblAmt As Double
        Try

            cmd_odbc = New Odbc.OdbcCommand
            cmd_odbc.Connection = New Odbc.OdbcConnection(global_odbc_str)
            cmd_odbc.CommandTimeout = 100000
            cmd_odbc.Connection.Open()

            cmd_update = New OleDb.OleDbCommand
            cmd_update.Connection = New OleDb.OleDbConnection(global_cnn_str)
            cmd_update.CommandTimeout = 100000
            cmd_update.Connection.Open()

            cmd1 = New OleDb.OleDbCommand
            With cmd1
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 100000

                ' This is the same reset as in PopulateConfigTable450. CBNAmt and AMT0..AMT7 are
                ' what this method fills.
                sqlstr2 = "update EFASS_CONFIG SET  rptAMT = 0, CBNAMT = 0"
                For x = 0 To 7
                    sqlstr2 = sqlstr2 & ", AMT" & x.ToString.Trim & " = 0"
                Next x
                sqlstr2 = sqlstr2 & " WHERE RPT = ?"
                .CommandText = sqlstr2
                .Parameters.AddWithValue("@rpt", If(rpt, ""))
                .ExecuteNonQuery()

                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"
                dr1 = .ExecuteReader()
            End With

            If dr1.HasRows = True Then
                Do While dr1.Read

                    ' dblAmt is the running subtotal for one row. It grows with each column's
                    ' result and is cleared at each "%total%" column. firsttime is used only by
                    ' the "F" and "FK" parsing.
                    dblAmt = 0

                    firsttime = True
                    For x = 0 To 7
                        dblAmt1 = 0
                        critstr = ""
                        ' A non-null fldN is a SQL condition added with " and ". A null fldN is
                        ' skipped entirely, and its AMTn keeps the 0 from the reset.
                        If Not CONVERT.IsDBNull(dr1("fld" & x.ToString)) Then
                            critstr = " and " & dr1("fld" & x.ToString)
                            ' The "%total%" marker runs no query. It only copies the subtotal
                            ' below.
                            If dr1("fld" & x.ToString) <> "%total%" Then
                                Select Case dr1("rpttype")
                                    Case "L"
                                        ' Builds one OR of the listed codes' criteria, then cuts
                                        ' the trailing " or " (4 characters) and wraps the result.
                                        ' For example, criteria "x=1" and "y=2" become "((x=1) or
                                        ' (y=2)) ".
                                        Dim t_list() As String = dr1("rptcode").ToString.Split(",")
                                        sqlstr01 = ""
                                        For i = 0 To t_list.Length - 1
                                            sqlstr2 = GetSelectionCritOnly(t_list(i), glib)
                                            If sqlstr2 <> "" Then
                                                sqlstr01 = sqlstr01 & "(" & sqlstr2 & ") or "
                                            End If
                                        Next
                                        If sqlstr01 = "" Then
                                            amt = 0
                                        Else
                                            sqlstr01 = "(" & sqlstr01.Substring(0, sqlstr01.Length - 4) & ") "
                                            If branchCode <> "" Then
                                                ' Single quotes in branchCode are doubled so the
                                                ' value stays inside its SQL string literal.
                                                sqlstr01 = sqlstr01 & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                            End If
                                            ' Sums the balance plus scsuma divided by 100 from
                                            ' %db%.scpf for the selected codes, narrowed by this
                                            ' column's condition.
                                            sqlstr01 = "select sum((scbal + scsuma)/100) as ama " & _
                                         "from %db%.scpf where " & sqlstr01 & critstr

                                            sqlstr01 = processSQLString(sqlstr01, glib)
                                            amt = getAmount(sqlstr01)
                                        End If
                                        If CONVERT.IsDBNull(amt) Then
                                            amt = 0
                                        End If
                                        dblAmt = dblAmt + amt
                                        dblAmt1 = dblAmt1 + amt
                                    Case "K"
                                        Dim t_list() As String = dr1("rptcode").ToString.Split(",")
                                        sqlstr01 = ""
                                        For i = 0 To t_list.Length - 1
                                            sqlstr2 = GetSelectionCritOnly(t_list(i), glib)
                                            If sqlstr2 <> "" Then
                                                sqlstr01 = sqlstr01 & "(" & sqlstr2 & ") or "
                                            End If
                                        Next

                                        If sqlstr01 = "" Then
                                            amt = 0
                                        Else
                                            sqlstr01 = "(" & sqlstr01.Substring(0, sqlstr01.Length - 4) & ") "
                                            If branchCode <> "" Then
                                                sqlstr01 = sqlstr01 & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                            End If
                                            ' For "K", the result is a count of matching scan
                                            ' values. It is multiplied by 1000 below before it is
                                            ' added.
                                            sqlstr01 = "select count(scan) as ama " & _
                                             "from %db%.scpf where " & sqlstr01 & critstr

                                            sqlstr01 = processSQLString(sqlstr01, glib)
                                            amt = getAmount(sqlstr01)
                                        End If
                                        If CONVERT.IsDBNull(amt) Then
                                            amt = 0
                                        End If
                                        amt = amt * 1000
                                        dblAmt1 = dblAmt1 + amt
                                        dblAmt = dblAmt + amt

                                    Case "S" 'SUB-LEDGER
                                        ' For "S", rptCode is a complete query, and this column's
                                        ' condition is added after the optional branch filter.
                                        sqlstr01 = dr1("rptCode")
                                        If sqlstr01 = "" Then
                                            amt = 0
                                        Else
                                            If branchCode <> "" Then
                                                sqlstr01 = sqlstr01 & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                            End If
                                            sqlstr01 = sqlstr01 & critstr
                                            sqlstr01 = processSQLString(sqlstr01, glib)
                                            amt = getAmount(sqlstr01)
                                        End If
                                        If CONVERT.IsDBNull(amt) Then
                                            amt = 0
                                        End If
                                        ' Only rows with cbncode "60010" have their result
                                        ' multiplied by 1000.
                                        If dr1("cbncode") = "60010" Then
                                            amt = amt * 1000
                                        End If
                                        dblAmt1 = dblAmt1 + amt
                                        dblAmt = dblAmt + amt
                                    Case "F" 'DOM-BASIS
                                        ' Strips the column names, operators and "and" from the
                                        ' condition, leaving only the numbers. For example, " and
                                        ' scbal >= 1000 and scbal < 5000" becomes "1000    5000".
                                        sqlstr2 = critstr.Replace("scbal", "")
                                        sqlstr2 = sqlstr2.Replace("<", "")
                                        sqlstr2 = sqlstr2.Replace(">", "")
                                        sqlstr2 = sqlstr2.Replace("=", "")
                                        sqlstr2 = sqlstr2.Replace("and", "")
                                        sqlstr2 = sqlstr2.TrimStart(" "c)

                                        pos = sqlstr2.IndexOf(" ")
                                        If pos = -1 Then
                                            fld1 = ""
                                        Else
                                            fld1 = sqlstr2.Substring(pos)
                                            sqlstr2 = sqlstr2.Substring(0, pos)
                                        End If

                                        ' A single number carries no operator any more. In the
                                        ' row's first criteria column it becomes the upper bound
                                        ' (crit2), and in later columns it stays the lower bound
                                        ' (crit1).
                                        If firsttime And fld1 = "" Then
                                            fld1 = sqlstr2
                                            sqlstr2 = ""
                                        End If
                                        firsttime = False
                                        Dim t_list() As String = dr1("rptcode").ToString.Split(",")
                                        For i = 0 To t_list.Length - 1
                                            sqlstr01 = GetSelectionCritDOM(t_list(i), dr1("RPTTYPE"), glib)
                                            If branchCode <> "" Then
                                                sqlstr01 = sqlstr01 & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                            End If

                                            ' pos goes in as the ByRef count argument, so after
                                            ' this call it holds the count of rows GetDOMValueCnt
                                            ' accepted, not the split position.
                                            amt = GetDOMValueCnt(sqlstr01, glib, sqlstr2, fld1, pos)

                                            If CONVERT.IsDBNull(amt) Then
                                                amt = 0
                                            End If

                                            dblAmt1 = dblAmt1 + amt
                                            dblAmt = dblAmt + amt
                                        Next
                                    Case "FK" 'DOM-BASIS
                                        sqlstr2 = critstr.Replace("scbal", "")
                                        sqlstr2 = sqlstr2.Replace("<", "")
                                        sqlstr2 = sqlstr2.Replace(">", "")
                                        sqlstr2 = sqlstr2.Replace("=", "")
                                        sqlstr2 = sqlstr2.Replace("and", "")
                                        sqlstr2 = sqlstr2.TrimStart(" "c)

                                        pos = sqlstr2.IndexOf(" ")
                                        If pos = -1 Then
                                            fld1 = ""
                                        Else
                                            fld1 = sqlstr2.Substring(pos)
                                            sqlstr2 = sqlstr2.Substring(0, pos)
                                        End If
                                        ' This is the same parsing as "F", but a single number
                                        ' becomes the upper bound only when this is not the row's
                                        ' first criteria column.
                                        If Not firsttime And fld1 = "" Then
                                            fld1 = sqlstr2
                                            sqlstr2 = ""
                                        End If
                                        firsttime = False
                                        Dim t_list() As String = dr1("rptcode").ToString.Split(",")
                                        For i = 0 To t_list.Length - 1
                                            sqlstr01 = GetSelectionCritDOM(t_list(i), dr1("RPTTYPE"), glib)
                                            If branchCode <> "" Then
                                                sqlstr01 = sqlstr01 & " and scab = '" & branchCode.Replace("'", "''") & "'"
                                            End If

                                            amt = GetDOMValueCnt(sqlstr01, glib, sqlstr2, fld1, pos)
                                            ' amt takes the count returned through pos in place of
                                            ' the returned sum, so each code adds its count times
                                            ' 1000.
                                            amt = pos
                                            If CONVERT.IsDBNull(amt) Then
                                                amt = 0
                                            End If
                                            amt = amt * 1000

                                            dblAmt1 = dblAmt1 + amt
                                            dblAmt = dblAmt + amt
                                        Next
                                End Select
                            End If
                            ' At a "%total%" column, the value stored is the sum of the earlier
                            ' columns since the last total, and the running subtotal restarts at
                            ' 0.
                            If dr1("FLD" & x.ToString) = "%total%" Then
                                dblAmt1 = dblAmt
                                dblAmt = 0
                            End If
                            ' Only this column's stored value is negated. The running subtotal has
                            ' already taken the unsigned amount.
                            If dr1("SIGNCOMP") = "-" Then
                                dblAmt1 = dblAmt1 * -1
                            End If
                            fld1 = "CBNAmt"

                            ' Writes the column result to AMTn and to CBNAmt. CBNAmt is
                            ' overwritten for each column, so it ends with the last non-null
                            ' column's value.
                            sqlstr2 = "update efass_config SET " & fld1 & " = " & dblAmt1 & ", AMT" & x.ToString & " = " & dblAmt1 & " where s_n = " & dr1("s_n")
                            cmd_update.CommandText = sqlstr2
                            cmd_update.ExecuteNonQuery()
                        End If
                    Next

                Loop
            End If

            dr1.Close()
            cmd1.Connection.Close()
            cmd_update.Connection.Close()
            cmd_odbc.Connection.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        GetTotals(rpt)
    End Function

    ''' <summary>
    ''' Runs the processed query over ODBC and returns the sum of column 1 converted by getFX for
    ''' each row's scccy currency. On an error it shows a message and returns what was summed so
    ''' far.
    ''' </summary>
    Public Function GetDOMValue(ByVal sqlStr As String, ByVal glib As String) As Double
        Dim cmd_odbc As Odbc.OdbcCommand
        Dim dr1 As Odbc.OdbcDataReader
        Dim sqlstr01 As String

        Dim amt As Double
        Dim amt1 As Double

        Try

            cmd_odbc = New Odbc.OdbcCommand
            cmd_odbc.Connection = New Odbc.OdbcConnection(global_odbc_str)
            cmd_odbc.CommandTimeout = 100000
            ' If the first Open fails, one more attempt is made. A second failure falls to the
            ' outer Catch.
            Try
                cmd_odbc.Connection.Open()
            Catch ex As Exception
                cmd_odbc.Connection.Open()
            End Try
            With cmd_odbc
                sqlstr01 = processSQLString(sqlStr, glib)
                .CommandText = sqlstr01
                dr1 = .ExecuteReader()
            End With
            If dr1.HasRows = True Then
                amt1 = 0
                Do While dr1.Read
                    ' Column 1 is read as text and parsed with Val, which gives 0 for text that
                    ' does not start with a number.
                    amt = Val(dr1.GetString(1))
                    amt1 = amt1 + (amt * getFX(dr1("scccy")))
                    Debug.WriteLine(dr1(0) & " " & amt.ToString)
                Loop
            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If dr1 IsNot Nothing Then
            dr1.Close()
        End If
        cmd_odbc.Connection.Close()
        GetDOMValue = amt1
    End Function

    ''' <summary>
    ''' Runs sqlStr grouped by scccy, converts each row's amount with getFX, and keeps only rows
    ''' inside the crit1/crit2 bounds. It returns their sum and writes their count into cnt.
    ''' </summary>
    Public Function GetDOMValueCnt(ByVal sqlStr As String, ByVal glib As String, ByVal crit1 As String, ByVal crit2 As String, ByRef cnt As Long) As Double
        Dim cmd_odbc As Odbc.OdbcCommand
        Dim dr1 As Odbc.OdbcDataReader
        Dim sqlstr01 As String

        Dim amt As Double
        Dim amt1 As Double
        Dim cnt1 As Long

        Try

            cmd_odbc = New Odbc.OdbcCommand
            cmd_odbc.Connection = New Odbc.OdbcConnection(global_odbc_str)
            cmd_odbc.CommandTimeout = 100000
            cmd_odbc.Connection.Open()
            With cmd_odbc
                ' The query must end where a GROUP BY can be appended, with column 1 as the amount
                ' and a scccy column present.
                sqlstr01 = sqlStr & "  group by scccy"
                sqlstr01 = processSQLString(sqlstr01, glib)
                .CommandText = sqlstr01
                dr1 = .ExecuteReader()
            End With
            If dr1.HasRows = True Then
                amt1 = 0
                cnt1 = 0
                Do While dr1.Read
                    Try
                        dr1.GetString(1)
                    Catch ex As Exception

                    End Try
                    amt = 0
                    ' A null amount counts as 0. A Decimal column is read directly, and anything
                    ' else is parsed from its string form with Val.
                    If Not dr1.IsDBNull(1) Then
                        If dr1(1).GetType.Name = "Decimal" Then
                            amt = CType(dr1.GetDecimal(1), Double)
                        Else
                            amt = Val(dr1.GetString(1))
                        End If
                    End If
                    ' Bounds are checked after currency conversion, so they apply to the converted
                    ' value.
                    amt = amt * getFX(dr1("scccy"))
                    Debug.WriteLine("crit1 = " & crit1 & "    crit2 = " & crit2)
                    ' A non-empty crit1 is an exclusive lower bound and a non-empty crit2 an
                    ' inclusive upper bound. For crit1 "1000" and crit2 "5000", an amount of 1000
                    ' is left out and 5000 is kept. With both empty, every row is kept.
                    If crit1 <> "" And crit2 <> "" Then
                        If amt > Convert.ToDouble(crit1) And amt <= Convert.ToDouble(crit2) Then
                            amt1 = amt1 + amt
                            cnt1 = cnt1 + 1
                        End If
                    Else
                        If crit1 <> "" Then
                            If amt > Convert.ToDouble(crit1) Then
                                amt1 = amt1 + amt
                                cnt1 = cnt1 + 1
                            End If
                        Else
                            If crit2 <> "" Then
                                If amt <= Convert.ToDouble(crit2) Then
                                    amt1 = amt1 + amt
                                    cnt1 = cnt1 + 1
                                End If
                            Else
                                amt1 = amt1 + amt
                                cnt1 = cnt1 + 1
                            End If
                        End If
                    End If
                    Debug.WriteLine(dr1(0) & " " & amt.ToString)
                Loop
            End If

            ' cnt is written only when no exception occurs. After an error, the caller's variable
            ' keeps its value.
            cnt = cnt1

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        If dr1 IsNot Nothing Then
            dr1.Close()
        End If
        cmd_odbc.Connection.Close()
        ' amt1 is 0 when the query returns no rows or fails before any row is read.
        GetDOMValueCnt = amt1
    End Function

End Module
