' Recomputes the amount columns of the EFASS_CONFIG rows for one report. Both functions first zero
' rptAMT, CBNAMT and AMT0 to AMT7 for that report. They then read its rows whose RPTType is not
' 'C', in seq_no order, compute amounts from each row's Fld columns according to rpttype, and
' write the results back to the same row by S_N. Query text from the table gets a " and SCACD "
' clause built from rptcode and is passed through processSQLString with glib. It is then evaluated
' by getAmount, by an OLE DB scalar query, or by an ODBC reader. Each function ends with
' GetTotals(rpt), which runs even after an exception has been shown in a message box.
Imports System.Data.Odbc
Imports System.Data.OleDb
Partial Module utility

#Region "SCACs "

    ''' <summary>
    ''' Handles each row in three stages: two passes over Fld0 and Fld1, then maturity buckets built
    ''' from the Fld2 criteria, then the row total written into amt6. The reader on cnn1 stays open
    ''' for the whole loop, so all updates and scalar queries go through cnn, a separate connection,
    ''' and bucket queries go through the ODBC command cmd.
    ''' </summary>
    Public Function PopulateConfigTable800(ByVal rpt As String, ByVal glib As String)
        Dim cmd As OdbcCommand
        Dim cnn As OleDbCommand
        Dim cnn1 As OleDbCommand
        Dim holddate As String
        Dim i, j, k As Integer

        Dim rs As OdbcDataReader
        Dim rs2 As OleDbDataReader
        Dim total As Double
        Dim subtotal As Double
        Dim amount As Object
        Dim str As String
        Dim ConfNo As String
        Dim datecrit As String
        Dim date2crit As String

        Try
            cmd = New OdbcCommand
            cmd.Connection = New Odbc.OdbcConnection(global_odbc_str)
            ' CommandTimeout is in seconds, so the long-running amount queries are effectively
            ' never cut off.
            cmd.CommandTimeout = 100000

            cnn = New OleDbCommand
            cnn.Connection = New OleDb.OleDbConnection(global_cnn_str)
            cnn.CommandTimeout = 100000

            cnn.Connection.Open()

            cnn1 = New OleDbCommand

            With cnn1

                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 100000

                ' With the loop below, the text becomes "update EFASS_CONFIG SET rptAMT = 0,
                ' CBNAMT = 0, AMT0 = 0, ..., AMT7 = 0 WHERE RPT = ?", which covers all eight AMT
                ' columns.
                str = "update EFASS_CONFIG SET  rptAMT = 0, CBNAMT = 0"
                For i = 0 To 7
                    str = str & ", AMT" & i.ToString.Trim & " = 0"
                Next i

                str = str & " WHERE RPT = ?"
                .CommandText = str
                ' If(rpt, "") binds an empty string when rpt is Nothing. OLE DB parameters are
                ' positional, and this one stays on cnn1 to bind the ? of the SELECT below as
                ' well.
                .Parameters.AddWithValue("?", If(rpt, ""))
                .ExecuteNonQuery()

                ' The SELECT uses the same report parameter as the reset, so only rows that were
                ' just zeroed are recomputed.
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"

                rs2 = .ExecuteReader()

            End With

            If rs2.HasRows Then
                Do While rs2.Read = True

                    ' rptcode text is placed straight after "SCACD", so the column must hold the
                    ' whole comparison.
                    holddate = " and SCACD " & rs2.Item("rptcode")

                    ' total gathers every amount for this row, from both passes and all buckets,
                    ' and is written to amt6 at the end of the row.
                    total = 0
                    ' Pass i reads column Fld0 or Fld1. The column its subtotal is written to is
                    ' chosen after the Select.
                    For i = 0 To 1

                        subtotal = 0

                        Select Case (rs2.Item("rpttype"))

                            ' For 'L' rows, Fld_i is a comma-separated list of criteria keys, each
                            ' turned into a query by GetSelectionCrit. An empty query counts as 0,
                            ' and signcomp is not applied. For example, Fld0 = "a,b" runs two
                            ' queries whose sum becomes the pass subtotal.
                            Case "L"

                                Dim Crit() As String

                                Crit = rs2.Item("Fld" & i.ToString.Trim).ToString.Split(",")

                                For j = 0 To Crit.Length - 1

                                    str = GetSelectionCrit(Crit(j), glib)
                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        amount = getAmount(str)
                                    End If

                                    total = total + amount
                                    subtotal = subtotal + amount
                                Next j

                            ' For 'S' rows, Fld_i is the query text itself. A null Fld_i adds
                            ' nothing, and signcomp "-" negates the amount.
                            Case "S"

                                If Not IsDBNull(rs2.Item("Fld" & i.ToString.Trim)) Then
                                    str = rs2.Item("Fld" & i.ToString.Trim)

                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        amount = getAmount(str)
                                        If (rs2.Item("signcomp") = "-") Then

                                            amount = amount * (-1)
                                        End If
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            ' 'S2' is computed exactly like 'S'. Its pass 0 result is stored in
                            ' amt1 instead of rptAmt.
                            Case "S2"

                                If Not IsDBNull(rs2.Item("Fld" & i.ToString.Trim)) Then

                                    str = rs2.Item("Fld" & i.ToString.Trim)
                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        amount = getAmount(str)

                                        If (rs2.Item("signcomp") = "-") Then

                                            amount = amount * (-1)

                                        End If
                                    End If

                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            ' For 'M' rows, only pass 0 runs a query: "Select <fld1> * 1000 from
                            ' <rptcode> where <GetRptCodeField(rptcode)> = '<fld0>'" on cnn. The
                            ' value is scaled by 1000 inside SQL.
                            Case "M"

                                If i = 0 Then

                                    str = "Select " & rs2.Item("fld1") & " * 1000 from " & rs2.Item("rptcode") & " where " & GetRptCodeField(rs2.Item("rptcode")) & " = '" & rs2.Item("fld0") & "'"
                                    With cnn
                                        .CommandText = str
                                        amount = .ExecuteScalar
                                    End With

                                    If (rs2.Item("signcomp") = "-") Then

                                        amount = amount * (-1)
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            ' For 'V' rows, the rptcode value itself is the amount, taken in pass
                            ' 0 only. amount is an Object, so the sign flip and the additions rely
                            ' on late-bound conversion.
                            Case "V"

                                If i = 0 Then

                                    amount = rs2.Item("rptcode")

                                    If (rs2.Item("signcomp") = "-") Then

                                        amount = amount * (-1)
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            ' Other row types add nothing, but the update below still writes a 0
                            ' subtotal for them.
                            Case Else

                        End Select

                        ' Pass 0 goes to rptAmt, or to amt5 for 'M' and to amt1 for 'V' and 'S2'.
                        ' Pass 1 goes to amt0. For example, an 'S' row writes its Fld0 sum to
                        ' rptAmt and its Fld1 sum to amt0.
                        If i = 0 Then

                            ConfNo = "rptAmt"
                            If rs2.Item("rpttype") = "M" Then
                                ConfNo = "amt5"
                            End If
                            If rs2.Item("rpttype") = "V" Or rs2.Item("rpttype") = "S2" Then
                                ConfNo = "amt1"
                            End If

                        Else

                            ConfNo = "amt0"

                        End If

                        ' CBNAMT is overwritten by every update, so after the amt6 update at the
                        ' end of the row it holds the row total. subtotal is placed into the SQL
                        ' with its default string form.
                        str = "update efass_config SET " & ConfNo & " = " & subtotal & ", CBNAMT = " & subtotal & " where S_N = " & (rs2.Item("S_N"))

                        cnn.CommandText = str
                        cnn.ExecuteNonQuery()

                    Next i

                    ' j = 2 to 5 fill Amt1 to Amt4 with otmdt ranges: up to 90 days, 90 to 180
                    ' days, 180 days to 1 year, and over 1 year past the %endofmonth% placeholder,
                    ' which is left in the text for processSQLString. j = 6 sets no range and
                    ' targets Amt6.
                    For j = 2 To 6

                        subtotal = 0

                        Select Case j

                            Case 2

                                datecrit = " and otmdt <= %endofmonth+90d%"
                                ConfNo = "Amt" & (j - 1).ToString.Trim

                            Case 3

                                datecrit = " and otmdt > %endofmonth+90d% and otmdt <= %endofmonth+180d%"
                                ConfNo = "Amt" & (j - 1).ToString.Trim

                            Case 4

                                datecrit = " and otmdt > %endofmonth+180d% and otmdt <= %endofmonth+1yr%"
                                ConfNo = "Amt" & (j - 1).ToString.Trim

                            Case 5

                                datecrit = " and otmdt > %endofmonth+1yr% "
                                ConfNo = "Amt" & (j - 1).ToString.Trim

                            Case 6

                                datecrit = ""
                                ConfNo = "Amt" & j.ToString.Trim

                            Case Else

                                datecrit = date2crit & " and otmdt <= %endofmonth+30%"
                                ConfNo = "Amt" & (j - 1).ToString.Trim

                        End Select

                        ' Buckets are computed only for 'L' rows with a non-null Fld2. 'V' and
                        ' 'S2' rows therefore keep the amt1 value written in pass 0.
                        If Not IsDBNull(rs2.Item("Fld2")) Then

                            If StrComp(rs2.Item("rpttype").ToString, "L") = 0 Then

                                Dim Crit() As String

                                Crit = rs2.Item("Fld2").ToString.Split(",")

                                For k = 0 To Crit.Length - 1


                                    ' Each Fld2 key is turned into query text by GetSelection400.
                                    ' That text is then built up in date2crit with the SCACD
                                    ' clause and the bucket range.
                                    date2crit = GetSelection400(Crit(k), glib)
                                    amount = 0

                                    ' An empty datecrit, which only occurs for j = 6, skips every
                                    ' query. Amt6 is therefore updated to 0 here and gets its real
                                    ' value from the row total later.
                                    If date2crit.Trim = "" Or datecrit = "" Then
                                        amount = 0
                                    Else
                                        date2crit = date2crit & holddate & datecrit
                                        date2crit = processSQLString(date2crit, glib)

                                        ' The ODBC connection is opened and closed around each
                                        ' single key query.
                                        cmd.Connection.Open()

                                        ' Results are grouped by v5tdt. Column 0 is read as the
                                        ' deal type and column 1 as the amount text. 'L' subtracts
                                        ' and 'D' adds, so rows ("L", "100") and ("D", "250") give
                                        ' +150.
                                        cmd.CommandText = date2crit & " group by v5tdt "
                                        rs = cmd.ExecuteReader

                                        If rs.HasRows Then
                                            Do While rs.Read() = True

                                                Select Case (rs.Item(0))

                                                    Case "L"
                                                        amount = amount - Convert.ToDouble(rs.GetString(1))
                                                    Case "D"
                                                        amount = amount + Convert.ToDouble(rs.GetString(1))
                                                    Case Else
                                                        ' An unknown type resets the running amount to 0 but
                                                        ' does not stop the loop, so rows read later still
                                                        ' add to it.
                                                        MsgBox("invalid deal type")
                                                        amount = 0
                                                End Select

                                            Loop
                                        Else
                                            amount = 0
                                        End If

                                        rs.Close()
                                        cmd.Connection.Close()
                                    End If


                                    total = total + amount
                                    subtotal = subtotal + amount
                                Next k

                                ' The bucket column and CBNAMT are written once per bucket, after
                                ' all keys have been summed into subtotal.
                                With cnn

                                    str = "update efass_config SET " & ConfNo & " = " & subtotal & ", CBNAMT = " & subtotal & " where s_n = " & (rs2.Item("s_n"))

                                    .CommandText = str
                                    .ExecuteNonQuery()

                                End With

                            End If

                        End If

                    Next j

                    With cnn

                        ' amt6 receives the row total of both passes plus all buckets. This update
                        ' comes after the j = 6 bucket, so it replaces the 0 written there.
                        str = "update efass_config SET amt6 = " & total & ", CBNAMT = " & total & " where s_n = " & (rs2.Item("s_n"))
                        .CommandText = str
                        .ExecuteNonQuery()

                    End With

                Loop

            Else

            End If

            ' The reader, and then all three connections, are closed on the normal path only.
            rs2.Close()

            cnn1.Connection.Close()
            cnn.Connection.Close()
            cmd.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' GetTotals runs whether or not the Try block completed.
        Call GetTotals(rpt)


    End Function

    ''' <summary>
    ''' Uses the same reset and row loop as PopulateConfigTable800, but makes three passes over Fld0
    ''' to Fld2 and has no maturity buckets or amt6 total. It also adds the 'MS' row type, whose
    ''' query text is run as a scalar on the OLE DB connection. The reader here is the OLE DB rs on
    ''' cnn1, and the ODBC command cmd is opened on no path.
    ''' </summary>
    Public Function PopulateConfigTable1600(ByVal rpt As String, ByVal glib As String)
        Dim cmd As OdbcCommand
        Dim cnn As OleDbCommand
        Dim rs As OleDbDataReader
        Dim rs2 As OdbcDataReader
        Dim cnn1 As OleDbCommand

        Dim i, j, k As Integer
        Dim total As Double
        Dim amount As Object
        Dim str As String
        Dim ConfNo As String
        Dim holddate As String

        Try
            cmd = New OdbcCommand
            cmd.Connection = New OdbcConnection(global_odbc_str)
            cmd.CommandTimeout = 100000

            cnn = New OleDbCommand
            cnn.Connection = New OleDbConnection(global_cnn_str)
            cnn.CommandTimeout = 100000

            cnn.Connection.Open()

            cnn1 = New OleDbCommand

            With cnn1

                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 100000

                str = "update EFASS_CONFIG SET  rptAMT = 0, CBNAMT = 0"
                For i = 0 To 7
                    str = str & ", AMT" & i.ToString.Trim & " = 0"
                Next i

                str = str & " WHERE RPT = ?"
                .CommandText = str
                .Parameters.AddWithValue("?", If(rpt, ""))
                .ExecuteNonQuery()

                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT = ? order by seq_no"

                rs = .ExecuteReader()

            End With

            If rs.HasRows Then
                Do While rs.Read = True

                    ' A null rptcode leaves out the SCACD clause, so the Fld query runs without
                    ' that filter.
                    If IsDBNull(rs.Item("rptcode")) Then
                        holddate = ""
                    Else
                        holddate = " and SCACD " & rs.Item("rptcode")
                    End If

                    total = 0
                    For i = 0 To 2

                        ' subtotal is declared inside the pass loop and starts at 0 for every
                        ' pass.
                        Dim subtotal As Double = 0

                        Select Case (rs.Item("rpttype"))

                            Case "L"

                                Dim Crit() As String

                                Crit = rs.Item("Fld" & i.ToString.Trim).ToString.Split(",")

                                For j = 0 To Crit.Length - 1

                                    str = GetSelectionCrit(Crit(j), glib)
                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        amount = getAmount(str)
                                    End If

                                    total = total + amount
                                    subtotal = subtotal + amount
                                Next j

                            Case "S"

                                If Not IsDBNull(rs.Item("Fld" & i.ToString.Trim)) Then
                                    str = rs.Item("Fld" & i.ToString.Trim)

                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        amount = getAmount(str)
                                        If (rs.Item("signcomp") = "-") Then

                                            amount = amount * (-1)
                                        End If
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            Case "S2"

                                If Not IsDBNull(rs.Item("Fld" & i.ToString.Trim)) Then

                                    str = rs.Item("Fld" & i.ToString.Trim)
                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        amount = getAmount(str)

                                        If (rs.Item("signcomp") = "-") Then

                                            amount = amount * (-1)

                                        End If
                                    End If

                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            Case "M"

                                If i = 0 Then

                                    str = "Select " & rs.Item("fld1") & " * 1000 from " & rs.Item("rptcode") & " where " & GetRptCodeField(rs.Item("rptcode")) & " = '" & rs.Item("fld0") & "'"
                                    With cnn
                                        .CommandText = str
                                        amount = .ExecuteScalar
                                    End With

                                    If (rs.Item("signcomp") = "-") Then

                                        amount = amount * (-1)
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            ' For 'MS' rows, the Fld_i text is run by ExecuteScalar on cnn instead
                            ' of getAmount. A DBNull result becomes 0 before the sign is applied,
                            ' and a null Fld_i adds nothing.
                            Case "MS"

                                If Not IsDBNull(rs.Item("Fld" & i.ToString.Trim)) Then
                                    str = rs.Item("Fld" & i.ToString.Trim)

                                    If str = "" Then
                                        amount = 0
                                    Else
                                        str = str & holddate

                                        str = processSQLString(str, glib)
                                        With cnn
                                            .CommandText = str
                                            amount = .ExecuteScalar
                                        End With

                                        If (IsDBNull(amount)) Then

                                            amount = 0

                                        End If

                                        If (rs.Item("signcomp") = "-") Then

                                            amount = amount * (-1)
                                        End If
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount
                                Else

                                End If

                            ' 'V' takes rptcode as its amount in pass 0 only. Passes 1 and 2
                            ' therefore write 0 to amt0 and amt1 for these rows.
                            Case "V"

                                If i = 0 Then

                                    amount = rs.Item("rptcode")

                                    If (rs.Item("signcomp") = "-") Then

                                        amount = amount * (-1)
                                    End If
                                    total = total + amount
                                    subtotal = subtotal + amount

                                End If

                            Case Else

                        End Select

                        ' Pass 0 writes rptAmt, or amt5 for 'M'. Pass 1 writes amt0 and pass 2
                        ' writes amt1, so 'V' and 'S2' rows keep their pass 0 value in rptAmt.
                        If i = 0 Then

                            ConfNo = "rptAmt"
                            If rs.Item("rpttype") = "M" Then
                                ConfNo = "amt5"
                            End If

                        Else

                            ConfNo = "amt" & (i - 1).ToString.Trim

                        End If


                        ' CBNAMT is overwritten by every pass, so it ends with the pass 2 subtotal
                        ' written to amt1.
                        str = "update efass_config SET " & ConfNo & " = " & subtotal & ", CBNAMT = " & subtotal & " where S_N = " & (rs.Item("S_N"))

                        cnn.CommandText = str
                        cnn.ExecuteNonQuery()

                    Next i

                Loop

            Else

            End If

            ' The reader and connections are closed only when no exception occurred earlier in the
            ' Try block.
            rs.Close()

            cnn1.Connection.Close()
            cnn.Connection.Close()
            cmd.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        ' The totals are recomputed for rpt even after an error was reported.
        Call GetTotals(rpt)


    End Function

#End Region

End Module
