' Fills report tables and looks up reference values. Each Populate function clears a target table,
' reads configuration rows from EFASS_CONFIG over OleDb and runs an ODBC query built for each row.
' It then adds up the amounts for each run of equal labels and inserts one numbered row per
' nonzero total. Populate100x scales amounts down by a power of ten and then calls
' processCrossRefBreakdowns; Populate3x1 breaks down each nonzero line of a parent table, applying
' a sign taken from the configuration. GetInstDetails turns a basic number into a bank code and an
' institution name, and getFX returns an exchange rate.
Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Module utility


    ''' <summary>
    ''' The rows of rpt are rebuilt from the configuration stored under the converted report name.
    ''' Totals are grouped by consecutive equal scshn values, so the source query must return rows
    ''' sorted by scshn for each label to appear once. If it does not, the same label can be
    ''' inserted several times.
    ''' </summary>
    Function Populate100x(ByVal rpt As String, ByVal glib As String, ByVal numberOfZeroes As Integer)
        Dim zeroIndex As Integer


        ' The divisor becomes 10 raised to numberOfZeroes, for example 3 gives 1000. Zero or a
        ' negative count skips the loop and leaves 1. A count of 10 or more overflows Integer, and
        ' the exception is reported by the Catch below.
        Dim divisor As Integer = 1
        Dim strSql As String
        Dim result As Object
        Dim tmpstr As String
        Dim propertyLoc As String

        ' Configuration rows are keyed by the converted name, for example "DBR100" becomes
        ' "MBR100", while deletes and inserts go to rpt itself.
        Dim mbrs As String = convertDBRtoMBR(rpt)
        For zeroIndex = 1 To numberOfZeroes
            divisor *= 10
        Next
        Try

            ' The ODBC command runs the generated source queries. The two OleDb commands are kept
            ' apart because the configuration reader stays open on mbr's connection while rptCodeT
            ' inserts rows.
            Dim rptCode As New Odbc.OdbcCommand
            rptCode.Connection = New OdbcConnection(global_odbc_str)
            rptCode.CommandTimeout = 100000
            rptCode.Connection.Open()

            Dim mbr As New OleDb.OleDbCommand
            mbr.Connection = New OleDb.OleDbConnection(global_cnn_str)
            mbr.CommandTimeout = 100000
            mbr.Connection.Open()

            Dim rptCodeT As New OleDb.OleDbCommand
            rptCodeT.Connection = New OleDb.OleDbConnection(global_cnn_str)
            rptCodeT.CommandTimeout = 100000
            rptCodeT.Connection.Open()

            With mbr
                ' The whole target table is emptied before it is refilled. rpt is joined into the
                ' SQL text, so it must be a plain table name.
                .CommandText = "Delete from " & rpt
                .ExecuteNonQuery()
            End With

            With mbr
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE RPT = ?"
                .Parameters.Add(New OleDbParameter("?", mbrs))
                Dim rdr As OleDb.OleDbDataReader = .ExecuteReader
                With rdr
                    If .HasRows Then
                        ' lineno is declared outside the configuration loop, so SL_NO keeps
                        ' counting across all configuration rows instead of restarting for each
                        ' one.
                        Dim lineno As Integer = 0
                        tmpstr = ""
                        Dim theSql As String = ""
                        Dim cumAmt As Double = 0.0
                        While rdr.Read
                            ' The generated query must return an scshn column and an amount string
                            ' in column 1 (zero-based), as the reads below expect.
                            strSql = GetSelectionCritTransList(.Item("rptcode").ToString, glib, .Item("fld0"))
                            With rptCode

                                .CommandText = strSql

                                Dim r As OdbcDataReader = .ExecuteReader
                                With r
                                    If .HasRows Then
                                        Dim tmplabel As String = ""
                                        Dim label As String = ""
                                        ' The running total restarts for each configuration row,
                                        ' so a label is never carried over from one source query
                                        ' to the next.
                                        cumAmt = 0.0
                                        While .Read
                                            ' On the first row tmplabel is "" and cumAmt is 0, so
                                            ' nothing is flushed. After that, a change of label
                                            ' writes out the finished total of the previous label.
                                            If tmplabel <> r("scshn") Then 'At change of property / rpttype = detail and label code do the following.
                                                ' Labels whose amounts sum to zero produce no row
                                                ' and use no line number.
                                                If cumAmt <> 0 Then
                                                    lineno += 1
                                                    theSql = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount) values(?, ?, ?)"
                                                    With rptCodeT
                                                        .CommandText = theSql
                                                        ' Clearing the parameters is needed because rptCodeT
                                                        ' is reused for every insert, and the placeholders
                                                        ' are bound by position.
                                                        .Parameters.Clear()
                                                        .Parameters.Add(New OleDbParameter("?", CStr(lineno)))
                                                        .Parameters.Add(New OleDbParameter("?", tmplabel))
                                                        .Parameters.Add(New OleDbParameter("?", cumAmt))
                                                        .ExecuteNonQuery()
                                                    End With
                                                    cumAmt = 0.0
                                                End If
                                            End If
                                            tmplabel = r("scshn")
                                            ' Each amount is divided and rounded on its own before
                                            ' it is added. With divisor 1000, the amounts "1499"
                                            ' and "1499" give 1 + 1 = 2, not 3. Decimal Math.Round
                                            ' rounds halves to even, so 2500 gives 2.
                                            cumAmt += Math.Round(CDec(r.GetString(1)) / divisor)
                                        End While
                                        ' The number is taken before the zero check, so a final
                                        ' zero total still uses a number. For example, rows 1 and
                                        ' 2 are written, 3 is skipped and the next configuration
                                        ' row starts at 4.
                                        lineno += 1
                                        If cumAmt <> 0 Then
                                            theSql = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount) values(?, ?, ?)"
                                            With rptCodeT
                                                .CommandText = theSql
                                                .Parameters.Clear()
                                                .Parameters.Add(New OleDbParameter("?", CStr(lineno)))
                                                .Parameters.Add(New OleDbParameter("?", tmplabel))
                                                .Parameters.Add(New OleDbParameter("?", cumAmt))
                                                .ExecuteNonQuery()
                                            End With
                                        End If
                                    End If
                                    ' The reader must be closed before rptCode can run the next
                                    ' configuration row's query on the same connection.
                                    .Close()
                                End With
                            End With
                        End While
                    End If
                    .Close()
                End With
            End With
            rptCode.Connection.Close()
            mbr.Connection.Close()
            rptCodeT.Connection.Close()
            ' This runs only after every insert has finished and all three connections are closed.
            ' An exception earlier skips it.
            processCrossRefBreakdowns(rpt)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Only MBR311 (parent MBR310, item 11299) and MBR321 (parent MBR320, item 22900) set
    ''' parentTable and sumStr. Each nonzero parent line is broken down into rows of rpt, and each
    ''' row carries the parent's item code and amount.
    ''' </summary>
    Function Populate3x1(ByVal rpt As String, ByVal glib As String, ByVal numDigits As Integer)

        Dim mbrs As String = convertDBRtoMBR(rpt)
        Dim parentTable As String
        Dim sumStr As String
        Dim strSql As String
        Dim result As Object
        Dim sign As Integer
        Dim cumAmt As Double
        Dim propertyLoc As String

        Select Case mbrs
            Case "MBR311"
                parentTable = "MBR310"
                sumStr = "11299"
            Case "MBR321"
                parentTable = "MBR320"
                sumStr = "22900"
        End Select


        Try

            ' rptCode and mbr2 are opened and closed around each use inside the loops. mbr and
            ' rptCodeT stay open for the whole run.
            Dim rptCode As New Odbc.OdbcCommand
            rptCode.Connection = New OdbcConnection(global_odbc_str)
            rptCode.CommandTimeout = 100000

            Dim mbr As New OleDb.OleDbCommand
            mbr.Connection = New OleDb.OleDbConnection(global_cnn_str)
            mbr.CommandTimeout = 100000
            mbr.Connection.Open()

            Dim mbr2 As New OleDb.OleDbCommand
            mbr2.Connection = New OleDb.OleDbConnection(global_cnn_str)
            mbr2.CommandTimeout = 100000

            Dim rptCodeT As New OleDb.OleDbCommand
            rptCodeT.Connection = New OleDb.OleDbConnection(global_cnn_str)
            rptCodeT.CommandTimeout = 100000
            rptCodeT.Connection.Open()

            With mbr
                .CommandText = "Delete from " & rpt
                .ExecuteNonQuery()
            End With

            With mbr
                .CommandText = "Select amount from " & parentTable & " where item_code = ?"
                .Parameters.Add(New OleDbParameter("?", sumStr))
                cumAmt = .ExecuteScalar
            End With
            With mbr
                ' The parameter from the scalar query would otherwise stay attached to mbr. This
                ' query has no placeholders.
                .Parameters.Clear()
                .CommandText = "SELECT * FROM  " & parentTable & " where not amount = 0"
                Dim d As OleDb.OleDbDataReader = .ExecuteReader
                With d
                    If .HasRows Then
                        While d.Read
                            ' mbr2 is needed because the reader d keeps mbr's connection busy
                            ' until the loop ends.
                            With mbr2
                                Dim lineno As Integer
                                ' The open here is paired with the close after the reader loop.
                                ' Opening a connection that is already open raises an exception,
                                ' so that close must run for every parent row.
                                .Connection.Open()
                                .CommandText = "SELECT * FROM  efass_config  where rpt = ? and cbncode = ?"
                                .Parameters.Clear()
                                .Parameters.Add(New OleDbParameter("?", parentTable))
                                .Parameters.Add(New OleDbParameter("?", d.Item("item_code")))
                                Dim r As OleDb.OleDbDataReader = .ExecuteReader
                                With r
                                    If .HasRows Then
                                        ' Numbering restarts at 1 for each parent item code that
                                        ' has configuration rows.
                                        lineno = 0
                                        While .Read
                                            propertyLoc = ""
                                            ' A signcomp of "-" negates every amount from this
                                            ' configuration row, so a source value "500" adds
                                            ' -500.
                                            If r.Item("signcomp") = "-" Then
                                                sign = -1
                                            Else : sign = 1
                                            End If
                                            ' Only types L and R produce breakdown rows. F and any
                                            ' other type are passed over.
                                            Select Case r.Item("rpttype")
                                                Case "L", "R"
                                                    ' The generated query is read with column 0 as the
                                                    ' label and column 1 as an amount string.
                                                    propertyLoc = GetSelectionCritTransBreakdown(.Item("rptcode").ToString, glib, "", r.Item("rpttype"))
                                                    cumAmt = getAmount(propertyLoc)
                                                    With rptCode
                                                        .Connection.Open()
                                                        .CommandText = propertyLoc
                                                        Dim q As OdbcDataReader = .ExecuteReader
                                                        With q
                                                            If .HasRows Then
                                                                Dim tmplabel As String = ""
                                                                Dim label As String = ""
                                                                cumAmt = 0.0
                                                                With rptCodeT
                                                                    While q.Read
                                                                        ' Totals are grouped by consecutive equal labels, as
                                                                        ' in Populate100x, so the source rows need to be
                                                                        ' ordered by label.
                                                                        If tmplabel <> q(0) Then 'At change of property / rpttype = detail and label code do the following.
                                                                            If cumAmt <> 0 Then
                                                                                lineno += 1
                                                                                label = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount, cbncode, total) values(?, ?, ?, ?, ?)"
                                                                                .CommandText = label
                                                                                .Parameters.Clear()
                                                                                .Parameters.Add(New OleDbParameter("?", CStr(lineno)))
                                                                                ' Apostrophes are removed from the stored
                                                                                ' description, so "O'Neil" is stored as "ONeil".
                                                                                .Parameters.Add(New OleDbParameter("?", tmplabel.Replace("'", "")))
                                                                                .Parameters.Add(New OleDbParameter("?", cumAmt))
                                                                                .Parameters.Add(New OleDbParameter("?", d.Item("item_code")))
                                                                                ' The parent line's amount is stored as total on
                                                                                ' every breakdown row, so the rows can be checked
                                                                                ' against their parent line.
                                                                                .Parameters.Add(New OleDbParameter("?", d.Item("amount")))
                                                                                .ExecuteNonQuery()
                                                                                cumAmt = 0.0
                                                                            End If
                                                                        End If
                                                                        tmplabel = q(0)
                                                                        ' Unlike Populate100x, amounts are not scaled or
                                                                        ' rounded; only the sign is applied.
                                                                        cumAmt += CDec(q.GetString(1)) * sign
                                                                    End While
                                                                    lineno += 1
                                                                    If cumAmt <> 0 Then
                                                                        label = "Insert into " & rpt & " (SL_NO, ITEM_DESC, amount, cbncode, total) values(?, ?, ?, ?, ?)"
                                                                        .CommandText = label
                                                                        .Parameters.Clear()
                                                                        .Parameters.Add(New OleDbParameter("?", CStr(lineno)))
                                                                        .Parameters.Add(New OleDbParameter("?", tmplabel.Replace("'", "")))
                                                                        .Parameters.Add(New OleDbParameter("?", cumAmt))
                                                                        .Parameters.Add(New OleDbParameter("?", d.Item("item_code")))
                                                                        .Parameters.Add(New OleDbParameter("?", d.Item("amount")))
                                                                        .ExecuteNonQuery()
                                                                    End If

                                                                End With
                                                            End If
                                                            .Close()
                                                        End With
                                                        ' The connection is closed after each configuration
                                                        ' row because the next row opens it again.
                                                        rptCode.Connection.Close()
                                                    End With
                                                Case "F"
                                            End Select
                                        End While
                                    End If
                                End With
                                mbr2.Connection.Close()
                            End With
                        End While
                    End If
                    .Close()
                End With
            End With
            mbr.Connection.Close()
            rptCodeT.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The lookup runs in two steps. basicNo maps to a BASICNO description, or to getAccountName
    ''' when no code row exists. That value then maps to a BANK description placed in instName,
    ''' which falls back to basicNo. The first value is returned, and instName is passed back by
    ''' reference.
    ''' </summary>
    Public Function GetInstDetails(ByVal basicNo As String, ByRef instName As String, ByVal glib As String)
        Dim retnDetails As String
        Dim tmpcnn As OleDbConnection
        tmpcnn = New OleDbConnection(global_cnn_str)
        basicNo = basicNo.Trim
        instName = ""
        Try
            tmpcnn.Open()
            ' Single quotes are doubled to keep the literal intact, so O'X is sent as O''X.
            Dim iNameReader As OleDbDataReader = execute_reader("Select description from efass_codetable where category = 'BASICNO' and code ='" & basicNo.Replace("'", "''") & "'", tmpcnn)
            With iNameReader
                If .HasRows Then
                    If iNameReader.Read Then
                        retnDetails = iNameReader("description")
                    End If
                Else
                    retnDetails = getAccountName(basicNo, glib)
                End If
            End With
            iNameReader.Close()
            ' The first reader is closed before the connection is reused for the second query.
            tmpcnn.Close()
            tmpcnn.Open()
            iNameReader = execute_reader("Select description from efass_codetable where category = 'BANK' and code ='" & Replace(retnDetails, "'", "''") & "'", tmpcnn)
            With iNameReader
                If .HasRows Then
                    If iNameReader.Read Then
                        instName = iNameReader("description")
                    End If

                Else
                    instName = basicNo
                End If
            End With
            iNameReader.Close()
            tmpcnn.Close()
        Catch ex As Exception
        Finally
            ' This closes the connection when an exception left it open.
            If tmpcnn.State = ConnectionState.Open Then
                tmpcnn.Close()
            End If
        End Try
        Return retnDetails
    End Function

    ''' <summary>
    ''' "DBR100" becomes "MBR100", "QBR1210Temp" becomes "QBR1200", and any other name is returned
    ''' unchanged. A name shorter than three characters after trimming makes Substring throw.
    ''' </summary>
    Public Function convertDBRtoMBR(ByVal rpt As String) As String
        If rpt.Trim.Substring(0, 3) = "DBR" Then
            Return "MBR" & rpt.Substring(3)
        End If
        Select Case rpt
            Case "QBR1210Temp"
                Return "QBR1200"
            Case Else
                Return rpt
        End Select
    End Function

    ''' <summary>
    ''' The rate is 0 when the currency has no row, when the stored rate is null or when any
    ''' exception occurs. Only a missing row shows a message.
    ''' </summary>
    Public Function getFX(ByVal curCode As String) As Double
        Dim rate As Double = 0.0
        Try
            Dim rcd As New OleDbCommand
            With rcd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 1000
                .Connection.Open()
                .CommandText = "Select rate from Efass_ExchangeRates where CurrencyCode = ?"
                ' Appending "" turns a Nothing currency code into an empty string before it is
                ' bound.
                .Parameters.Add(New OleDbParameter("?", curCode & ""))

                Dim rdr As OleDbDataReader = .ExecuteReader()
                With rdr
                    If .HasRows Then
                        If .Read Then
                            If IsDBNull(rdr("rate")) Then
                                rate = 0
                            Else
                                rate = rdr("rate")
                            End If
                        End If

                    Else
                        MsgBox(" currency not set up: " & curCode)
                    End If
                End With
                rdr.Close()
            End With
            rcd.Connection.Close()
        Catch ex As Exception
        End Try
        Return rate
    End Function

End Module
