' Builds and refreshes report tables in a local OLE DB database from queries run over ODBC against
' core tables; each ODBC query carries a %db% prefix and is passed with a library name to
' processSQLString before it runs. The CRMS loaders copy selected current-account and deal rows
' into one wide report row per result, using positional OLE DB parameters for row data and fixed
' literals for the other columns. The config loaders walk branches or large-balance customers and,
' for each one, either run a report pipeline and copy its output or add rounded amounts from
' EFASS_CONFIG criteria into that customer's row. Each insert path first clears its target rows,
' so a rerun replaces earlier output.
Option Strict Off
Option Explicit On 
Imports System.Data.OleDb
Imports Microsoft.office.interop

Imports Microsoft.Win32
Imports System.Text
Imports System.Security.Cryptography

Partial Module utility

    ''' <summary>
    ''' Empties rpt, then fills it in two ODBC passes. Pass 1 reads rows with scact 'CA' whose scbal
    ''' or scodl is below -100000000 in stored units, which is -1,000,000 after the /100 scaling the
    ''' query applies to output amounts; scan values starting 012 are excluded. Pass 2 reads rows
    ''' joined to v5pf with v5tdt 'L' whose scbal is below the same threshold. Any exception ends
    ''' the whole load and is shown in a message box, and rows already inserted stay in place.
    ''' </summary>
    Public Function PopulateCRMSTables(ByVal rpt As String, ByVal glib As String)
        Try
            Dim ocmd As New OleDbCommand
            Dim cmd0 As Odbc.OdbcCommand
            Dim reader As Odbc.OdbcDataReader
            Dim reader0 As OleDb.OleDbDataReader
            Dim flag As Integer
            Dim atScan As String
            Dim MOC As String
            Dim SMOC As String
            Dim roi As Single
            Dim sql As String
            Dim flds As String
            Dim vals As String
            With ocmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()
                ' rpt is concatenated into the statement, so it must be a plain table name. This
                ' connection stays open and is reused for every insert below.
                .CommandText = "Delete from " & rpt
                .ExecuteNonQuery()
            End With

            For flag = 1 To 2
                cmd0 = New Odbc.OdbcCommand
                With cmd0
                    .Connection = New Odbc.OdbcConnection(global_odbc_str)
                    .CommandTimeout = 10000
                    .Connection.Open()
                End With
                If flag = 1 Then
                    ' Positions 0 to 12 line up with the flag 2 query, so one loop reads both.
                    ' Here position 4 is the literal 'OD' and position 7 is an empty string,
                    ' filling the slots that flag 2 takes from v5dlp and otsdte.
                    sql = "SELECT scab,scan,scas,scshn,'OD',scodl/100 ,scbal/100 as bal, '',scled," & _
                        "s5ratd,S5BRRD,S5DRRD,gfcun,c6ann " & _
                        "FROM %db%.scpf, %db%.s5pf, %db%.c6pf, %db%.gfpf WHERE scab = s5ab And scan = s5an And c6acd = scacd" & _
                        " and scas=s5as and gfcpnc=scan and scact='CA' and (scbal < -100000000 or scodl < -100000000) and scan not like '012%'"
                Else
                    ' Matches the first query position for position up to gfcun at 12. Position 9
                    ' is the value used as roi, and positions 10 and 11 are the codes passed to
                    ' GetInterestRate.
                    sql = "SELECT scab,scan,scas,scshn,v5dlp,otdla2/100 ," & _
                    "scbal/100 as bal,otsdte,v5mdt,v5rat,v5brr,v5drr," & _
                           "gfcun,c6ann,OBDPD, v5dlr, scled   " & _
                           "FROM %db%.scpf,%db%.v5pf,%db%.c6pf,%db%.obpf,%db%.otpf,%db%.gfpf " & _
                           "WHERE scab=v5abd and scan=v5and and c6acd=scacd and scas=v5asd and gfcpnc=scan and v5tdt='L'" & _
                           " AND OBACTB=scact  and  otdlr=v5dlr and otbrnm=v5brnm and otdlp=v5dlp and scbal < -100000000 "
                End If

                With cmd0
                    sql = processSQLString(sql, glib)
                    .CommandText = sql
                    reader = .ExecuteReader()
                End With
                If reader.HasRows Then
                    While (reader.Read)
                        ' A non-zero value at position 9 is used directly. Zero falls back to
                        ' GetInterestRate with positions 10 and 11. roi is Single, so the Double
                        ' result is narrowed.
                        If reader(9) <> 0 Then
                            roi = reader(9)
                        Else
                            roi = GetInterestRate(reader(10), reader(11), glib)
                        End If
                        atScan = reader("scan")
                        MOC = "0000"
                        SMOC = ""
                        ' ocmd is reused for every row, so its parameters are cleared first;
                        ' otherwise each insert would carry earlier rows' values too.
                        ocmd.Parameters.Clear()
                        ' OLE DB binds ? markers by position, not by the @p names AddTextParameter
                        ' gives. Each '?' appended to flds must therefore be followed by its
                        ' AddTextParameter call, in the same order in which vals lists the
                        ' columns.
                        flds = "?,"
                        AddTextParameter(ocmd, MOC)
                        flds += "?,"
                        AddTextParameter(ocmd, reader.GetString(12).Replace("'", ""))
                        flds += "?,"
                        AddTextParameter(ocmd, reader.GetString(3).Replace("'", ""))
                        flds += "?,"
                        AddTextParameter(ocmd, reader.GetString(4))
                        flds += "?,"
                        AddTextParameter(ocmd, SMOC)
                        flds += "?,"
                        ' Positions 5 and 6 are already divided by 100 in the query and are stored
                        ' as text.
                        AddTextParameter(ocmd, "" & reader.GetDecimal(5))
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader.GetDecimal(6))
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader(7))
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader(8))
                        ' Literal entries are written straight into the SQL text and take no
                        ' parameter, so they do not shift the parameter order.
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "?,"
                        AddTextParameter(ocmd, roi.ToString)
                        flds += "'Safe Risk',"
                        flds += "'NO',"
                        flds += "'NIL',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'DL',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'Others',"
                        flds += "'NA',"
                        flds += "'NA',"
                        ' The final marker takes position 1, which gives 11 parameters among the
                        ' 33 values.
                        flds += "?"
                        AddTextParameter(ocmd, reader.GetString(1))

                        ' The 33 column names pair one to one with the 33 entries of flds. 10003
                        ' gets MOC, 10001 position 12, 10002 position 3, 30001 position 4, 30002
                        ' SMOC, 30009 roi, and 30031 position 1. A new column must be added at the
                        ' same place in both lists.
                        vals = "10003,10001,10002,30001,30002,30003,30004,30005,30006,30007,30008,30009,30010,30011,30012," & _
                       "30014,30015,30016,30017,30018,30019,30020,30021,30022,30023,30024,30025,30026,30027,30028" & ",30029,30030,30031"

                        sql = "Insert into " & rpt & " (" & vals & ") values(" & flds & ")"

                        ocmd.CommandText = sql

                        ocmd.ExecuteNonQuery()
                    End While
                End If
                ' Each pass opens and closes its own ODBC connection, while ocmd's OLE DB
                ' connection stays open across both passes.
                reader.Close()
                cmd0.Connection.Close()

            Next
            ocmd.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the d4pf rate for baseInt minus the d5pf rate for diffInt, each read through
    ''' getAmount; for example, 12.5 and 1.5 give 11. A DBNull baseInt yields 0 without diffInt
    ''' being looked up, and a DBNull diffInt counts as 0.
    ''' </summary>
    Public Function GetInterestRate(ByVal baseInt As Object, ByVal diffInt As Object, ByVal glib As String) As Double
        Dim cmd As New Odbc.OdbcCommand
        Dim reader As Odbc.OdbcDataReader
        Dim sql As String
        Dim baseRate, diffRate As Double
        With cmd
            .Connection = New Odbc.OdbcConnection(global_odbc_str)
            .CommandTimeout = 10000
            .Connection.Open()
        End With

        If Convert.IsDBNull(baseInt) Then
            baseRate = 0
        Else
            ' Quotes in the code are doubled so the value stays inside the SQL string literal.
            sql = " select d4brar  from %db%.d4pf where (d4brr='" & Convert.ToString(baseInt).Replace("'", "''") & "')"
            sql = processSQLString(sql, glib)
            baseRate = getAmount(sql)
            If Convert.IsDBNull(diffInt) Then
                diffRate = 0
            Else
                sql = " select d5drar  from %db%.d5pf where (d5drr='" & Convert.ToString(diffInt).Replace("'", "''") & "')"
                sql = processSQLString(sql, glib)
                diffRate = getAmount(sql)
            End If
        End If
        cmd.Connection.Close()
        GetInterestRate = baseRate - diffRate
    End Function
    ''' <summary>
    ''' Only DBNull is treated as missing and replaced by ValueIfNull, which defaults to an empty
    ''' string. Any other value comes back as its ToString text.
    ''' </summary>
    Public Function NZ(ByVal val As Object, Optional ByVal ValueIfNull As Object = "") As Object
        If Convert.IsDBNull(val) Then
            NZ = ValueIfNull
        Else
            NZ = val.ToString
        End If
    End Function
    Private Sub AddTextParameter(ByVal cmd As OleDbCommand, ByVal value As String)
        cmd.Parameters.Add("@p" & cmd.Parameters.Count.ToString(), value)
    End Sub
    ''' <summary>
    ''' Same two-pass load as PopulateCRMSTables, but it always writes to efass_crms, and the first
    ''' pass accepts any scodl below zero rather than below -100000000.
    ''' </summary>
    Public Function GetCRMSData(ByVal glib As String)
        Try
            Dim ocmd As New OleDbCommand
            Dim cmd0 As Odbc.OdbcCommand
            Dim reader As Odbc.OdbcDataReader
            Dim reader0 As OleDb.OleDbDataReader
            Dim flag As Integer
            Dim atScan As String
            Dim MOC As String
            Dim SMOC As String
            Dim roi As Single
            Dim sql As String
            Dim flds As String
            Dim vals As String
            With ocmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()
                .CommandText = "Delete from efass_crms"
                .ExecuteNonQuery()
            End With

            For flag = 1 To 2
                cmd0 = New Odbc.OdbcCommand
                With cmd0
                    .Connection = New Odbc.OdbcConnection(global_odbc_str)
                    .CommandTimeout = 10000
                    .Connection.Open()
                End With
                If flag = 1 Then
                    sql = "SELECT scab,scan,scas,scshn,'OD',scodl/100 ,scbal/100 as bal, '',scled," & _
                        "s5ratd,S5BRRD,S5DRRD,gfcun,c6ann " & _
                        "FROM %db%.scpf, %db%.s5pf, %db%.c6pf, %db%.gfpf WHERE scab = s5ab And scan = s5an And c6acd = scacd" & _
                        " and scas=s5as and gfcpnc=scan and scact='CA' and (scbal < -100000000 or scodl < 0) and scan not like '012%'"
                Else
                    sql = "SELECT scab,scan,scas,scshn,v5dlp,otdla2/100 ,scbal/100 as bal,otsdte,v5mdt,v5rat,v5brr,v5drr," & _
                           "gfcun,c6ann,OBDPD, v5dlr, scled   " & _
                           "FROM %db%.scpf,%db%.v5pf,%db%.c6pf,%db%.obpf,%db%.otpf,%db%.gfpf " & _
                           "WHERE scab=v5abd and scan=v5and and c6acd=scacd and scas=v5asd and gfcpnc=scan and v5tdt='L'" & _
                           " AND OBACTB=scact  and  otdlr=v5dlr and otbrnm=v5brnm and otdlp=v5dlp and scbal < -100000000 "
                End If

                With cmd0
                    .CommandText = processSQLString(sql, glib)

                    reader = .ExecuteReader()
                End With
                If reader.HasRows Then
                    While (reader.Read)
                        If reader(9) <> 0 Then
                            roi = reader(9)
                        Else
                            roi = GetInterestRate(reader(10), reader(11), glib)
                        End If

                        atScan = reader("scan")
                        MOC = "0000"
                        SMOC = ""
                        ' As in PopulateCRMSTables, the shared command is cleared per row, and the
                        ' AddTextParameter order must follow the ? order in flds.
                        ocmd.Parameters.Clear()
                        flds = "?,"
                        AddTextParameter(ocmd, MOC)
                        flds += "?,"
                        AddTextParameter(ocmd, reader.GetString(12).Replace("'", ""))
                        flds += "?,"
                        AddTextParameter(ocmd, reader.GetString(3).Replace("'", ""))
                        flds += "?,"
                        AddTextParameter(ocmd, reader.GetString(4))
                        flds += "?,"
                        AddTextParameter(ocmd, SMOC)
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader.GetDecimal(5))
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader.GetDecimal(6))
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader(7))
                        flds += "?,"
                        AddTextParameter(ocmd, "" & reader(8))
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "?,"
                        AddTextParameter(ocmd, roi.ToString)
                        flds += "'Safe Risk',"
                        flds += "'NO',"
                        flds += "'NIL',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'DL',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "'Others',"
                        flds += "'NA',"
                        flds += "'NA',"
                        flds += "?"
                        AddTextParameter(ocmd, reader.GetString(1))

                        vals = "10003,10001,10002,30001,30002,30003,30004,30005,30006,30007,30008,30009,30010,30011,30012," & _
                       "30014,30015,30016,30017,30018,30019,30020,30021,30022,30023,30024,30025,30026,30027,30028" & ",30029,30030,30031"

                        sql = "Insert into efass_crms (" & vals & ") values(" & flds & ")"

                        ocmd.CommandText = sql

                        ocmd.ExecuteNonQuery()
                    End While
                End If
                ' The ODBC connection closes per pass; the OLE DB connection is closed once both
                ' passes finish.
                reader.Close()
                cmd0.Connection.Close()
            Next
            ocmd.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies rpt into rpt_Hist under a run key of year plus two-digit month taken from AS_AT. Any
    ''' earlier copy with that key is deleted first, so a rerun in the same month does not duplicate
    ''' rows. There is no Try block, so errors reach the caller.
    ''' </summary>
    Public Function PopulateHistoryTable(ByVal rpt As String)
        Dim cmd As New OleDbCommand
        Dim rundt As String
        Dim dt As Date
        ' Takes the year from characters 6 to 9 of AS_AT and characters 3 to 4 for the rest, so
        ' AS_AT must hold digits at those positions. Convert.ToDateTime throws on text it cannot
        ' parse.
        rundt = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & AS_AT.Substring(3, 2)
        dt = Convert.ToDateTime(rundt)
        ' The month is padded to two digits, so month 7 becomes 07 after the year, and keys
        ' compare correctly as text.
        rundt = dt.Year.ToString & dt.Month.ToString.PadLeft(2, "0")

        With cmd
            .Connection = New OleDbConnection(global_cnn_str)
            .CommandTimeout = 1000
            .Connection.Open()
            .CommandText = "Delete * from " & rpt & "_Hist where RUNDT = '" & rundt & "'"
            .ExecuteNonQuery()
        End With
        ' Selecting rundt followed by rpt.* means rpt_Hist must hold the run key as its first
        ' column, then rpt's columns in the same order.
        cmd.CommandText = "INSERT INTO " & rpt & "_Hist SELECT '" & rundt & "' AS rundt, " & rpt & ".* FROM " & rpt
        cmd.ExecuteNonQuery()
    End Function

    ''' <summary>
    ''' For each capf branch outside the listed codes, calls PopulateConfigTable1200 for QBR1200
    ''' with that branch code. It then runs PopulateTable, RoundupConfigEntries,
    ''' PopulateTableRounded, RecalculateTotals and ProcessCrossReference on QBR1210Temp, and
    ''' finally copies the result into QBR1210 tagged with the branch code and name.
    ''' </summary>
    Public Function PopulateConfigTable1210(ByVal rpt As String, ByVal glib As String, ByVal numDigits As Integer)
        ' Overrides the argument, so every call works on QBR1210Temp whatever rpt was passed.
        rpt = "QBR1210Temp"
        Try
            Dim bc, bn As String
            Dim bFlg As Boolean
            ' bFlg is true only for the first branch. PopulateTableByBranch therefore empties all
            ' of QBR1210 once, and afterwards removes only rows of the branch being written.
            bFlg = True
            Dim cmd0 As New Odbc.OdbcCommand
            Dim reader As Odbc.OdbcDataReader
            With cmd0
                .Connection = New Odbc.OdbcConnection(global_odbc_str)
                .CommandTimeout = 10000
                .Connection.Open()
            End With
            Dim sql As String
            sql = "select CABBN,cabrn from %db%.capf where not " & " CABBN in ('0100','0101','1000','2001','2002','2003')"
            sql = processSQLString(sql, glib)

            With cmd0
                .CommandText = sql
                reader = .ExecuteReader()
            End With
            If reader.HasRows Then
                While (reader.Read)
                    bc = reader("cabbn").ToString
                    bn = reader("cabrn").ToString
                    ' The copy into QBR1210 comes last, after the five steps have run on
                    ' QBR1210Temp for this branch.
                    Call PopulateConfigTable1200("QBR1200", glib, bc)
                    Call PopulateTable(rpt)
                    Call RoundupConfigEntries(rpt, numDigits)
                    Call PopulateTableRounded(rpt, numDigits)
                    Call RecalculateTotals(rpt)
                    Call ProcessCrossReference(rpt)
                    Call PopulateTableByBranch(rpt, "QBR1210", bc, bn, bFlg)
                    bFlg = False
                End While
            End If

            cmd0.Connection.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Copies every row of srcRpt into destRpt with branchCode and branchName appended as two
    ''' trailing columns, so destRpt must have srcRpt's columns followed by those two. When
    ''' DeleteAllEntries is false, only rows already tagged with branchCode are removed first, so
    ''' rows for other branches accumulate across calls.
    ''' </summary>
    Public Function PopulateTableByBranch(ByVal srcRpt As String, ByVal destRpt As String, ByVal branchCode As String, ByVal branchName As String, ByVal DeleteAllEntries As Boolean)
        Try

            Dim cmd As New OleDbCommand
            Dim sql As String
            With cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 1000
                .Connection.Open()
                If DeleteAllEntries Then
                    .CommandText = "Delete * from " & destRpt
                Else
                    .CommandText = "Delete * from " & destRpt & " where branchcode = ?"
                    .Parameters.Add("@branchcode", branchCode)
                End If

                .ExecuteNonQuery()
                ' Clearing here drops the parameter the filtered delete may have added. The
                ' insert's two ? markers then bind to exactly the two parameters added below.
                .Parameters.Clear()
                sql = "INSERT INTO " & destRpt & " " & _
                "SELECT " & srcRpt & ".*, ? AS branchcode  , ? AS branchName" & _
                " FROM " & srcRpt

                .CommandText = sql
                .Parameters.Add("@branchcode", branchCode)
                ' The stored name is prefixed with a space and has quotes replaced by spaces, so
                ' A'B becomes " A B".
                .Parameters.Add("@branchName", " " & branchName.Replace("'", " "))

                .ExecuteNonQuery()

            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Clears rpt and adds one row per distinct scan whose scbal is above 1000000000 and whose scan
    ''' does not start with 01. Each row is keyed by scan and named by gfcun, and PopulateTable1220
    ''' is then called to add that scan's amounts. PopulateTable1220 always targets QBR1220, so its
    ''' updates reach the rows inserted here only when rpt is QBR1220.
    ''' </summary>
    Public Function PopulateConfigTable1220(ByVal rpt As String, ByVal glib As String, ByVal numDigits As Integer)
        Try
            Dim bc As String
            Dim name As String
            Dim bFlg As Boolean
            bFlg = True
            Dim cmd0 As New Odbc.OdbcCommand
            Dim cmd As OleDbCommand
            Dim reader As Odbc.OdbcDataReader
            With cmd0
                .Connection = New Odbc.OdbcConnection(global_odbc_str)
                .CommandTimeout = 10000
                .Connection.Open()
            End With
            Dim sql As String

            sql = "select distinct scan, gfcun from %db%.scpf, %db%.gfpf where scan = GFCPNC" & _
                    " and not scan like '01%' and scbal > 1000000000"
            sql = processSQLString(sql, glib)

            With cmd0
                .CommandText = sql
                reader = .ExecuteReader()
            End With
            cmd = New OleDbCommand
            With cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()
                sql = "DELETE  FROM " & rpt
                sql = processSQLString(sql, glib)

                .CommandText = sql
                .ExecuteNonQuery()
            End With

            If reader.HasRows Then
                While (reader.Read)
                    bc = reader("scan").ToString
                    name = reader("gfcun").ToString
                    ' A blank gfcun falls back to the scan value as the name.
                    If name = "" Then
                        name = reader("scan").ToString
                    End If
                    With cmd
                        sql = "INSERT INTO " & rpt & " (SL_NO, NAME_OF_CUSTOMERS) VALUES (?,?)"
                        sql = processSQLString(sql, glib)

                        ' Parameters bind by position: the first goes to SL_NO and the second to
                        ' NAME_OF_CUSTOMERS. They are cleared after each insert because cmd is
                        ' reused.
                        .Parameters.Add("@SL_NO", bc)
                        .Parameters.Add("NAME_OF_CUSTOMERS", name)
                        .CommandText = sql
                        .ExecuteNonQuery()
                        .Parameters.Clear()
                    End With

                    ' Runs after the customer's row exists, because PopulateTable1220 only updates
                    ' rows matched by SL_NO.
                    Call PopulateTable1220("QBR1220", glib, bc, numDigits)
                End While
            End If
            cmd0.Connection.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Adds amounts for customer basicNo into the six amount columns of that customer's row in rpt.
    ''' Amounts come from each EFASS_CONFIG row of rpt, except type C, in seq_no order, and are
    ''' scaled down by 10 to the power numberOfZeroes. Each config row gets its own OLE DB
    ''' connection. Updates add to the current column value, so several config rows can feed one
    ''' column.
    ''' </summary>
    Public Function PopulateTable1220(ByVal rpt As String, ByVal glib As String, ByVal basicNo As String, ByVal numberOfZeroes As Integer)
        Try
            Dim resArray() As String
            Dim ocnt As Integer
            Dim amtRnd As Integer = 1
            ' amtRnd becomes 10 to the power numberOfZeroes; for example, 3 gives 1000, and 0
            ' leaves 1, so amounts stay unscaled.
            For zeroIndex As Integer = 1 To numberOfZeroes
                amtRnd *= 10
            Next
            Dim crit As String
            Dim m1 As Double
            Dim icnt As Integer

            Dim cmd As New OleDbCommand, cmd0 As OleDbCommand
            Dim reader As OleDbDataReader
            With cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 100000
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE NOT(RPTType = 'C') and RPT ='" & rpt & "' order by seq_no"
                reader = .ExecuteReader()
            End With

            Dim dto, j As Integer
            Dim result As Object
            Dim flg As Boolean
            Dim fld As String
            Dim tot As Double
            If reader.HasRows Then
                While (reader.Read)
                    cmd0 = New OleDbCommand
                    cmd0.Connection = New OleDbConnection(global_cnn_str)
                    cmd0.CommandTimeout = 100000
                    cmd0.Connection.Open()
                    m1 = 0
                    flg = True
                    ' dto 0 to 5 map to the six output columns, DEMAND_DEPOSITS through TOTAL,
                    ' chosen below.
                    For dto = 0 To 5
                        tot = 0
                        ' Criteria codes come from rptcode for dto 0 and from fld(dto-1)
                        ' otherwise, while the null and %total% checks below read fld(dto). For
                        ' example, dto 2 checks fld2 but splits the codes held in fld1.
                        Select Case dto
                            Case 0

                                fld = "rptcode"
                            Case Else
                                fld = "fld" & (dto - 1).ToString
                        End Select
                        ' A null fld(dto) skips that column entirely: no update runs and nothing
                        ' is added to m1.
                        If Not Convert.IsDBNull(reader("fld" & dto.ToString)) Then
                            If reader("fld" & dto.ToString) <> "%total%" Then
                                ' Only types L and F compute amounts. Any other type leaves tot at
                                ' 0, so the update below still runs but adds nothing.
                                Select Case reader("rpttype")
                                    Case "L"
                                        ' Each comma-separated code becomes a query through
                                        ' GetSelectionCrit, and the results are summed; a code
                                        ' that yields an empty criterion counts as 0.
                                        resArray = reader(fld).ToString.Split(",")
                                        For icnt = 0 To resArray.Length - 1
                                            crit = GetSelectionCrit(resArray(icnt), glib)
                                            If crit = "" Then
                                                result = 0
                                            Else
                                                ' A non-empty basicNo restricts the query to that
                                                ' scan; an empty basicNo adds no restriction.
                                                If basicNo <> "" Then
                                                    crit = crit & " and scan = '" & basicNo.Replace("'", "''") & "'"
                                                End If
                                                crit = processSQLString(crit, glib)
                                                result = getAmount(crit)
                                            End If
                                            If Convert.IsDBNull(result) Then
                                                result = 0
                                            End If
                                            ' Each code's amount is rounded on its own before
                                            ' summing. With amtRnd 1000, amounts of 1400 and 1400
                                            ' give 1 + 1 = 2, not the 3 that rounding 2800 would
                                            ' give. Math.Round rounds halves to even, so 2500
                                            ' gives 2.
                                            result = Math.Round(result / amtRnd)
                                            m1 += result
                                            tot = tot + result
                                        Next

                                    Case "F"
                                        resArray = reader(fld).ToString.Split(",")
                                        For icnt = 0 To resArray.Length - 1
                                            crit = GetSelectionCritDOM(resArray(icnt), reader("RPTTYPE"), glib)
                                            If crit = "" Then
                                                result = 0
                                            Else
                                                If basicNo <> "" Then
                                                    crit = crit & " and scan = '" & basicNo.Replace("'", "''") & "'"
                                                End If
                                                ' F codes use GetSelectionCritDOM and GetDOMValueCnt
                                                ' instead. Unlike the L branch, the criterion is not
                                                ' passed through processSQLString here.
                                                result = GetDOMValueCnt(crit, glib, "", "", ocnt)
                                                If Convert.IsDBNull(result) Then
                                                    result = 0
                                                End If
                                            End If
                                            result = Math.Round(result / amtRnd)
                                            tot = tot + result
                                            m1 += result
                                        Next
                                End Select
                            End If
                            ' m1 holds the running sum of this config row's non-total columns. A
                            ' %total% column takes that sum and resets it, so with 5, 10, 0, 2 and
                            ' 3 in columns 0 to 4 and %total% in fld5, TOTAL receives 20.
                            If reader("FLD" & dto.ToString) = "%total%" Then
                                tot = m1
                                m1 = 0

                            End If
                            ' SIGNCOMP '-' negates the value written for each column of the row,
                            ' the total included. m1 was summed from the unsigned amounts, so the
                            ' total is negated exactly once, like the other columns.
                            If reader("SIGNCOMP") = "-" Then
                                tot = tot * -1
                            End If
                            Select Case dto
                                Case 0
                                    fld = "DEMAND_DEPOSITS"
                                Case 1
                                    fld = "SAVING_DEPOSITS"
                                Case 2
                                    fld = "TIME_DEPOSITS"
                                Case 3
                                    fld = "OTHER_DEPOSITS"
                                Case 4
                                    fld = "TAKINGS_AND_MONEY_AT_CALL"
                                Case 5
                                    fld = "TOTAL"

                            End Select

                            ' tot is formatted into the SQL text and added to the existing value,
                            ' so contributions from each config row accumulate in the customer's
                            ' row. Only SL_NO is bound as a parameter.
                            crit = "update " & rpt & " set " & fld & " = " & fld & " + " & tot & " where sL_NO = ?"
                            cmd0.CommandText = crit
                            cmd0.Parameters.Clear()
                            cmd0.Parameters.Add("@sL_NO", basicNo)
                            cmd0.ExecuteNonQuery()

                        End If
                    Next
                    ' Each config row's connection is closed before the next row opens a new one.
                    cmd0.Connection.Close()
                End While
            Else
            End If
            reader.Close()
            cmd.Connection.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function


End Module
