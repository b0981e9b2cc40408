Partial Module utility

    ''' <summary>
    ''' Looks up the codefld value for one report code in efass_RptSet. ExecuteScalar returns the
    ''' first column of the first matching row, so when no row matches, codeField is Nothing and
    ''' Nothing is returned. If any step inside the Try fails, the message is shown in a message box
    ''' and codeField is returned without being set. A null rpt is sent as an empty string, so it
    ''' matches only a row whose Rptcode is empty.
    ''' </summary>
    Public Function GetRptCodeField(ByVal rpt As String)

        Dim cmd As OleDb.OleDbCommand
        Dim cmdField As String
        Dim codeField As String

        Try
            cmd = New OleDb.OleDbCommand()
            With cmd
                ' Each call opens its own connection from global_cnn_str and closes it before
                ' returning. No connection is shared between the functions in this module.
                .Connection = New OleDb.OleDbConnection(global_cnn_str)
                .CommandTimeout = 100000
                .Connection.Open()

                ' OLE DB binds parameters by position, not by name. The single ? takes the first
                ' parameter added, and the "@Rptcode" name is not used for matching.
                cmdField = "Select codefld from efass_RptSet where Rptcode = ?"
                .CommandText = cmdField
                .Parameters.AddWithValue("@Rptcode", If(rpt, ""))
                codeField = .ExecuteScalar()
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

        ' The close sits after the Try block, so it also runs when the query failed and the
        ' message box was shown.
        cmd.Connection.Close()

        Return codeField
    End Function
    '---------------------------------------------------------------------

    Public Function GetSelectionCrit(ByVal USparam As String, ByVal gLib As String)
        ' Builds a SUM query over %db%.scpf from the criteria row stored under USparam in
        ' efass_USPARAM. The returned string is the template plus one fragment from parseUSParam
        ' for each period-terminated segment of the stored criteria. When no row matches, or
        ' anything inside the Try throws, the result is an empty string or whatever had been built
        ' before the failure.
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        ' Open is outside the Try, so a connection failure propagates to the caller instead of
        ' being swallowed.
        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                ' Only the first row read is used. If efass_USPARAM holds several rows with the
                ' same USparam, the rest are ignored.
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim criteria As String

                ' The command text is reused as the result buffer. Clearing it here makes a
                ' missing row return "" rather than the lookup SQL.
                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")

                        paramsql = "select sum((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "

                        ' processSQLString receives only the fixed template and gLib. The
                        ' fragments appended below are added after this call and are not passed
                        ' through it in this function.
                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ' The criteria string is cut at each period, and the text before each
                        ' period goes to parseUSParam. For "A.B." the loop sends "A" (i=0, ii=1),
                        ' then "B" (i=2, ii=3), then stops when IndexOf returns -1. Any text after
                        ' the last period, such as the trailing space added on load, is never
                        ' parsed.
                        ii = criteria.IndexOf(".")

                        ' The test is ii > 0, not ii >= 0. A criteria string that starts with a
                        ' period yields no fragments at all.
                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                ' The reader is closed before the connection. A throw before this point skips the
                ' reader close, but the connection close below still runs.
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return paramsql
    End Function

    ''' <summary>
    ''' Same lookup and fragment loop as GetSelectionCrit, but it returns only a condition body that
    ''' starts with "(1=1) " and has no SELECT or FROM. The caller can then place it after its own
    ''' WHERE.
    ''' </summary>
    Public Function GetSelectionCritOnly(ByVal USparam As String, ByVal gLib As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim criteria As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")

                        ' The constant-true (1=1) gives the appended fragments a leading
                        ' expression to follow, even when the first fragment is the first
                        ' condition.
                        paramsql = "(1=1) "

                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = criteria.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return paramsql
    End Function


    ''' <summary>
    ''' Same as GetSelectionCrit but selects whole scpf rows instead of a sum. It sets a much larger
    ''' command timeout, although the timeout only applies to the lookup on this command.
    ''' </summary>
    Public Function GetSelectionAll(ByVal USparam As String, ByVal gLib As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 10000000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim criteria As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")

                        ' Selecting * returns every column of each matching row, so the caller
                        ' receives the full row set rather than one aggregate.
                        paramsql = "select * from %db%.scpf where (1=1) "

                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = criteria.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return paramsql
    End Function
    ''' <summary>
    ''' Same SUM query as GetSelectionCrit, and it also hands back the stored description through
    ''' the ByRef desc. If no row matches or the read fails first, desc keeps whatever value the
    ''' caller passed in.
    ''' </summary>
    Public Function GetSelectionCritDesc(ByVal USparam As String, ByVal gLib As String, ByRef desc As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim criteria As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")
                        ' The description is read from the same row as the criteria, so the text
                        ' matches the query that is built.
                        desc = dr("description")

                        paramsql = "select sum((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "

                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = criteria.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return paramsql
    End Function
    ''' <summary>
    ''' Same lookup as GetSelectionCrit, but the template counts scan values instead of summing
    ''' balances.
    ''' </summary>
    Public Function GetSelectionCritCount(ByVal USparam As String, ByVal gLib As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim criteria As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")

                        paramsql = "select count(scan) from %db%.scpf where (1=1) "

                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = criteria.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return paramsql
    End Function


    ''' <summary>
    ''' Builds a per-currency balance query. For RptType "FA", USparam is itself a location string
    ''' cut at fixed positions, and no database lookup is made. For any other type, the criteria are
    ''' read from efass_USPARAM as in the other functions.
    ''' </summary>
    Public Function GetSelectionCritDOM(ByVal USparam As String, ByVal RptType As String, ByVal gLib As String)
        ' In Visual Basic, Nothing = "" is True, so a null USparam also returns "" here. That is
        ' why the lookup further down can pass USparam without replacing null.
        If USparam = "" Then Return ""
        Dim c As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader
        Dim criteria As String
        Dim paramsql As String

        ' The FA branch returns before any connection is created, so no connection is opened or
        ' closed on this path.
        If RptType = "FA" Then
            Try
                Dim loc As String
                loc = USparam.Trim

                paramsql = "select scccy, sum((scbal + scsuma)/100) as ama from " & _
                            " %db%.scpf where (scbal + scsuma) <> 0 "
                ' Positions 0-3, 5-10 and 12-14 are taken, which skips one separator character
                ' between parts. "AAAA-BBBBBB-CCC" gives scab 'AAAA', scan 'BBBBBB' and scas
                ' 'CCC'. Single quotes are doubled because these values are placed inside quoted
                ' SQL literals.
                paramsql = paramsql & " and scab = '" & loc.Substring(0, 4).Replace("'", "''") & _
                                  "' and scan = '" & loc.Substring(5, 6).Replace("'", "''") & _
                                  "' and scas = '" & loc.Substring(12, 3).Replace("'", "''") & "'"
                paramsql = processSQLString(paramsql, gLib)
            Catch ex As Exception
                ' A USparam shorter than 15 characters makes Substring throw, which is reported
                ' here. paramsql is then returned still unassigned, as Nothing.
                MessageBox.Show(ex.Message)
            End Try
            Return paramsql
        End If

        c = New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000
        c.Connection.Open()
        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", USparam)
                dr = .ExecuteReader
                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")

                        ' Unlike the (1=1) templates, this query already filters out rows where
                        ' scbal + scsuma is zero, and the fragments are appended after that
                        ' condition.
                        paramsql = "select scccy, sum((scbal + scsuma)/100) as ama from " & _
                                    " %db%.scpf where (scbal + scsuma) <> 0 "

                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = criteria.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try

        c.Connection.Close()

        Return paramsql
    End Function

    ''' <summary>
    ''' Sums saama, with its sign flipped, over sapf joined to scpf on the three shared key columns.
    ''' An optional caller-supplied Criteria is inserted after the join conditions, then the
    ''' fragments from the stored criteria are appended.
    ''' </summary>
    Public Function GetSelectionCritTrans(ByVal USparam As String, ByVal gLib As String, ByVal Criteria As String)
        'c1 - embedded clause SA

        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim c1 As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        c1 = dr("criteria")
                        ' An empty Criteria leaves only the join conditions. Otherwise it is
                        ' joined with AND and concatenated into the SQL text exactly as given.
                        If Criteria = "" Then
                            paramsql = "select sum(saama * -1/100)  from %db%.sapf, %db%.scpf " & _
                                       "where saan=scan and saab=scab and saas = scas "
                        Else
                            paramsql = "select sum(saama * -1/100)  from %db%.sapf, %db%.scpf " & _
                                       "where saan=scan and saab=scab and saas = scas AND " & _
                                        Criteria & " "
                        End If

                        ' This is applied once to the template here and again to the whole string
                        ' on return. The appended fragments therefore also pass through
                        ' processSQLString, unlike in GetSelectionCrit.
                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = c1.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(c1.Substring(i, ii - i))
                            i = ii + 1
                            ii = c1.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        ' When no row is found, paramsql is "" and the processed empty string is returned.
        Return processSQLString(paramsql, gLib)
    End Function
    ''' <summary>
    ''' Same as GetSelectionCritTrans but with scshn selected. The result is grouped by scshn, so
    ''' one signed sum is returned for each scshn value.
    ''' </summary>
    Public Function GetSelectionCritTransList(ByVal USparam As String, ByVal gLib As String, ByVal Criteria As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim c1 As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        c1 = dr("criteria")
                        If Criteria = "" Then
                            paramsql = "select scshn, sum(saama * -1/100) from %db%.sapf, %db%.scpf " & _
                                       "where saan=scan and saab=scab and saas = scas "
                        Else
                            paramsql = "select scshn, sum(saama * -1/100) from %db%.sapf, %db%.scpf " & _
                                       "where saan=scan and saab=scab and saas = scas and " & _
                                        Criteria
                        End If
                        paramsql = processSQLString(paramsql, gLib)

                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = c1.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(c1.Substring(i, ii - i))
                            i = ii + 1
                            ii = c1.IndexOf(".", ii + 1)
                        End While
                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        ' The GROUP BY is added after every fragment so that it ends the statement. If no row
        ' matched, the result is just the processed " group by scshn ".
        Return processSQLString(paramsql & " group by scshn ", gLib)
    End Function

    ''' <summary>
    ''' Builds a per-scshn sum of scbal. Its criteria come either straight from the caller or from
    ''' efass_USPARAM, depending on reportType. The connection is opened for every reportType, even
    ''' "R", which never uses it.
    ''' </summary>
    Public Function GetSelectionCritTransBreakdown(ByVal USparam As String, ByVal gLib As String, ByVal Criteria As String, ByVal reportType As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()
        Dim paramsql As String
        Dim searchCriteria As String = ""

        Try
            ' Only "R" and "L" fill searchCriteria. Any other value leaves it empty, so the query
            ' below is skipped.
            Select Case reportType
                Case "R" 'Manually Typed in
                    ' With "R", USparam is parsed directly. For example "X.Y." is split into "X"
                    ' and "Y" exactly as a stored criteria string would be.
                    searchCriteria = USparam
                Case "L" ' List format
                    With c
                        paramsql = "Select * from efass_USPARAM where " & _
                                        "USparam = ?"
                        .CommandText = paramsql
                        .Parameters.AddWithValue("@USparam", If(USparam, ""))
                        Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                        paramsql = ""
                        If dr.HasRows Then
                            If dr.Read Then
                                searchCriteria = dr("criteria")
                            End If
                        End If
                        dr.Close()
                    End With
            End Select
            ' When searchCriteria is empty, paramsql is never assigned in this path. Concatenating
            ' Nothing with " group by scshn " then returns only the processed GROUP BY text.
            If searchCriteria <> "" Then
                If Criteria = "" Then
                    paramsql = "select scshn, sum(scbal/100) from %db%.scpf where (1=1) "
                Else
                    ' Criteria is joined with AND after (1=1), so it must be a complete boolean
                    ' expression.
                    paramsql = "select scshn, sum(scbal/100) from %db%.scpf where (1=1) and " & _
                                        Criteria
                End If
                paramsql = processSQLString(paramsql, gLib)

                Dim i As Integer
                Dim ii As Integer

                i = 0
                ii = searchCriteria.IndexOf(".")

                While ii > 0
                    paramsql = paramsql & parseUSParam(searchCriteria.Substring(i, ii - i))
                    i = ii + 1
                    ii = searchCriteria.IndexOf(".", ii + 1)
                End While
            End If

        Catch ex As Exception
        End Try

        c.Connection.Close()
        ' As in GetSelectionCritTransList, the final processSQLString call also covers the parsed
        ' fragments.
        Return processSQLString(paramsql & " group by scshn ", gLib)
    End Function


    ''' <summary>
    ''' Per-currency version of GetSelectionCritTrans. It groups nothing itself and sums saama
    ''' without the sign flip, so the totals have the opposite sign to the Trans functions.
    ''' </summary>
    Public Function GetSelectionCritDOMTrans(ByVal USparam As String, ByVal gLib As String, ByVal Criteria As String)
        'c1 - embedded clause SA

        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()
        Dim paramsql As String
        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim c1 As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        c1 = dr("criteria")
                        If Criteria = "" Then
                            ' scccy is selected next to an aggregate, so any grouping has to be
                            ' appended by the caller.
                            paramsql = "select scccy, sum(saama/100) from %db%.sapf, %db%.scpf " & _
                                       "where saan=scan and saab=scab and saas = scas "
                        Else
                            paramsql = "select scccy, sum(saama/100) from %db%.sapf, %db%.scpf " & _
                                       "where saan=scan and saab=scab and saas = scas and " & _
                                        Criteria & " "
                        End If
                        paramsql = processSQLString(paramsql, gLib)
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = c1.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(c1.Substring(i, ii - i))
                            i = ii + 1
                            ii = c1.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return processSQLString(paramsql, gLib)
    End Function

    ''' <summary>
    ''' Joins ospf, otpf, v5pf and scpf and sums otdla per v5tdt, restricted to rows where oscanr is
    ''' blank and otmdt is after %endofthismonth%. Unlike the other builders, it never calls
    ''' processSQLString, so both the %db% and %endofthismonth% placeholders remain in the returned
    ''' string.
    ''' </summary>
    Public Function GetSelection400(ByVal USparam As String, ByVal gLib As String)
        Dim c As New OleDb.OleDbCommand
        c.Connection = New OleDb.OleDbConnection(global_cnn_str)
        c.CommandTimeout = 100000

        c.Connection.Open()

        Dim paramsql As String

        Try
            With c
                paramsql = "Select * from efass_USPARAM where " & _
                                "USparam = ?"
                .CommandText = paramsql
                .Parameters.AddWithValue("@USparam", If(USparam, ""))
                Dim dr As OleDb.OleDbDataReader = .ExecuteReader
                Dim criteria As String

                paramsql = ""
                If dr.HasRows Then
                    If dr.Read Then
                        criteria = dr("criteria")

                        ' The returned statement selects v5tdt next to a sum but has no GROUP BY,
                        ' so any grouping has to be appended by the caller.
                        paramsql = "select v5tdt, sum(otdla/100) from %db%.ospf, %db%.otpf,%db%.v5pf,%db%.scpf where " & _
                                    "(osdlr=otdlr) and (osbrnm=otbrnm) and (osdlp = otdlp) and scab=v5abd and scan=v5and and scas=v5asd and v5brnm = otbrnm and otdlr=v5dlr and v5dlp=otdlp and (oscanr=' ') and otmdt > %endofthismonth% "
                        Dim i As Integer
                        Dim ii As Integer

                        i = 0
                        ii = criteria.IndexOf(".")

                        While ii > 0
                            paramsql = paramsql & parseUSParam(criteria.Substring(i, ii - i))
                            i = ii + 1
                            ii = criteria.IndexOf(".", ii + 1)
                        End While

                    End If
                End If
                dr.Close()
            End With
        Catch ex As Exception
        End Try
        c.Connection.Close()
        Return paramsql
    End Function

    '-----------------------------------------------------------------------
    Public Function loadUSParam(ByVal filename As String)
        ' Replaces the contents of efass_USPARAM with definitions read from a fixed-column text
        ' file. A line with "T" in column 6 sets the current code and description. Each later line
        ' indented exactly eight blanks is stored as one criteria row under that code. The other
        ' functions in this module read these rows back by code and parse the criteria text at its
        ' periods.
        Dim cmd As OleDb.OleDbCommand
        Dim cmdstr, cmdfld, ln As String
        Dim searchcrit, desc As String
        Dim wr As Boolean

        Try
            'get connection
            cmd = New OleDb.OleDbCommand
            cmd.Connection = New OleDb.OleDbConnection(global_cnn_str)
            cmd.CommandTimeout = 100000

            cmd.Connection.Open()


            'clean up usparam table first
            With cmd
                ' Every existing row is deleted before the file is read. A failure partway through
                ' therefore leaves only the rows inserted so far.
                cmdstr = "DELETE * FROM  efass_USPARAM"
                .CommandText = cmdstr
                .ExecuteNonQuery()
            End With


            ' File number 1 is fixed, so this must not run while another routine has file number 1
            ' open.
            FileOpen(1, filename, OpenMode.Input)
            While Not EOF(1)
                ' Short and blank lines are padded to the width of the description field.
                ln = LineInput(1).PadRight(106)
                Debug.WriteLine(ln)
                wr = False

                ' After padding to 106 characters, the fixed positions are always in range. A
                ' header line gives the code from columns 1-3 and the description from columns
                ' 17-106.
                If ln.Substring(5, 1) = "T" Then
                    cmdfld = ln.Substring(0, 3)
                    desc = ln.Substring(16, 90)
                End If

                ' Line X.Y. indented eight spaces qualifies, because its first eight characters
                ' are blank and the ninth is not. A line indented nine or more spaces is skipped.
                ' Several criteria lines under one header each produce a row with the same code,
                ' but the lookups read only the first.
                If ln.Substring(0, 8).Trim = "" And ln.Substring(0, 9).Trim <> "" Then
                    searchcrit = ln.Trim
                    wr = True
                End If

                ' On the first iteration cmdstr still holds the DELETE text, because the insert
                ' text is assigned only when a row is written.
                Debug.WriteLine(ln & " : " & cmdstr)
                If wr Then
                    Try
                        With cmd
                            cmdstr = "Insert into  efass_USPARAM " & _
                                     "(USPARAM, CRITERIA, description) " & _
                                     "values (?, ?, ?) "
                            .CommandText = cmdstr
                            ' The same command object is reused for every insert. Clearing the
                            ' parameters keeps exactly three, because OLE DB binds them to the
                            ' three ? marks by order.
                            .Parameters.Clear()
                            ' The code is stored with one trailing space appended. The criteria
                            ' text is also stored with one trailing space appended after being
                            ' trimmed.
                            .Parameters.AddWithValue("@USPARAM", cmdfld & " ")
                            .Parameters.AddWithValue("@CRITERIA", searchcrit & " ")
                            ' Single quotes in the description are stored as spaces.
                            .Parameters.AddWithValue("@description", desc.Replace("'", " "))
                            ' A criteria line that appears before any header leaves desc as
                            ' Nothing. The Replace call then throws, and the catch below drops
                            ' only that row.
                            .ExecuteNonQuery()
                        End With

                    Catch ex As Exception
                    End Try
                End If

            End While
            ' On success the connection is closed before the file. The outer catch below closes
            ' the file first, then the connection.
            cmd.Connection.Close()
            FileClose(1)
        Catch ex As Exception
            ' Any failure outside a single insert, such as the DELETE or the file open, stops the
            ' load and is reported in a message box.
            MsgBox(ex.Message)
            FileClose(1)
            cmd.Connection.Close()
        End Try

    End Function
End Module
