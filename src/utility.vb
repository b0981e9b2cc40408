Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop.Excel

Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports System.Data.OleDb

Imports System.Data.Odbc

Partial Module utility
    '/////////////////////GLOBAL FUNCTIONS/////////////////////////////
    Public sW As StreamWriter
    Public rtn_inp_str As String
    Public global_db_folder As String
    Public global_signature_folder As String
    ''' <summary>
    ''' Jet OLE DB connection string for the database file under the data subdirectory; it is built
    ''' once, when the module is first used, and is the default for execute_noaffected,
    ''' item_validate and UpdateFinancials.
    ''' </summary>
    Public global_cnn_str As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataSubdirectory() & "\database\efass.mdb;User Id=;Password="
    Public global_odbc_str As String = "DSN=kaplink"
    Public global_sql_str As String = "DSN=RMG"
    ''' <summary>
    ''' Holds the message of the last caught database error; successful calls never reset it, so a
    ''' stale message can remain after later calls succeed.
    ''' </summary>
    Public err_msg As String = " "
    ''' <summary>
    ''' The M_RPTSET_* fields describe the report currently in use; item_validate reads the report
    ''' type and detail count, and RESET_GLOBAL clears them all.
    ''' </summary>
    Public M_RPTSET_RPTCODE As String
    Public M_RPTSET_RPT_DESC As String
    Public M_RPTSET_RPTSCHEMA As String
    Public M_RPTSET_EXTSOURCE As String
    Public M_RPTSET_DATASOURCE As String
    Public M_RPTSET_USERID As String
    Public M_RPTSET_PASSWORD As String
    Public M_RPTSET_SQLQUERY As String
    Public M_RPTSET_DATABASE As String
    Public M_RPTSET_RPT_TYPE As String
    Public M_RPTSET_NOOFDETAILS As Short
    Public M_RPTSET_NOOFHEADERS As Short
    Public M_RPTSET_SCREENDISPLAY1 As String
    Public M_RPTSET_SCREENDISPLAY2 As String
    Public M_RPTSET_NOOFPROMPTHEADER As Long
    Public M_RPTSET_PRIMARYTABLE As String
    Public M_RPTSET_HISTORYTABLE As String
    Public M_RPTSET_SEC_TABLE As String
    Public M_RPTSET_TER_TABLE As String
    Public M_RPTSET_PRI_TBL_PARM_PTR As String
    Public M_RPTSET_SEC_TBL_PARM_PTR As String
    Public M_RPTSET_TER_TBL_PARM_PTR As String
    Public M_RPTSET_NOOFROWMAJOR As Integer
    ''' <summary>
    ''' The FIELDMAPPINGS_* arrays are parallel: slot n of each array describes the same field
    ''' mapping, and the lookups below scan slots 1 through 100 and match on report code, region and
    ''' field position.
    ''' </summary>
    Public FIELDMAPPINGS_REPORTCODE(200) As String
    Public FIELDMAPPINGS_FIELDPOSITION(200) As Integer
    Public FIELDMAPPINGS_DATATYPE(200) As String
    Public FIELDMAPPINGS_EDITABLE(200) As String
    Public FIELDMAPPINGS_DESCRIPTION(200) As String
    Public FIELDMAPPINGS_H_D_S_REGION(200) As String
    Public FIELDMAPPINGS_DEFAULTTEXT(200) As String
    Public FIELDMAPPINGS_STATUS(200) As String
    Public FIELDMAPPINGS_SHOULDVALIDATE(200) As String
    Public FIELDMAPPINGS_VALIDATETABLE(200) As String
    Public FIELDMAPPINGS_VALIDATEFIELD(200) As String
    Public FIELDMAPPINGS_NOOFDECIMALS(200) As Integer
    Public FIELDMAPPINGS_ISFORMULA(200) As String
    Public FIELDMAPPINGS_FORMULATYPE(200) As String
    Public FIELDMAPPINGS_FORMULAROW(200) As String
    Public FIELDMAPPINGS_P_S_T_INDICATOR(200) As String
    ''' <summary>
    ''' The ROWMAJOR_* arrays are parallel in the same way, one slot per row definition, and share
    ''' the reset loop with the field mappings.
    ''' </summary>
    Public ROWMAJOR_RPTCODE(250) As String
    Public ROWMAJOR_ROWID(250) As Integer
    Public ROWMAJOR_ROWDESC(250) As String
    Public ROWMAJOR_EDITABLE(250) As String
    Public ROWMAJOR_SEQNO(250) As Integer
    Public cur_no_of_breakdown As Integer = 1

    ''' <summary>
    ''' Returns a DataSet holding the query result under the given table name; the adapter opens the
    ''' closed connection for Fill and closes it again, so the explicit Close only guarantees it
    ''' ends closed.
    ''' </summary>
    Public Function filldataset(ByVal connectionstring As String, ByVal query As String, ByVal tablename As String) As DataSet
        Dim mycn As OleDb.OleDbConnection = New OleDb.OleDbConnection(connectionstring)
        Dim mycmd As OleDbCommand = New OleDbCommand(query, mycn)
        Dim da As OleDbDataAdapter = New OleDbDataAdapter(mycmd)
        Dim myds As New DataSet
        da.Fill(myds, tablename)
        mycn.Close()
        Return myds
    End Function

    ''' <summary>
    ''' The caller must pass an already open connection and close the reader; on failure the message
    ''' goes to err_msg and the function returns Nothing, so callers need to check before calling
    ''' Read.
    ''' </summary>
    Public Function execute_reader(ByVal strtoexecute As String, ByVal cn As OleDbConnection) As OleDbDataReader
        Dim mycommand As OleDbCommand = New OleDbCommand(strtoexecute, cn)
        Try
            execute_reader = mycommand.ExecuteReader()
        Catch ex As Exception
            err_msg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Opens its own connection, and CommandBehavior.CloseConnection ties that connection to the
    ''' reader, so closing the reader releases it; on any failure err_msg is set and Nothing is
    ''' returned.
    ''' </summary>
    Public Function execute_ODBCreader(ByVal strtoexecute As String, ByVal connection As String) As OdbcDataReader
        Dim cn As OdbcConnection
        Dim cmd As OdbcCommand

        cn = New OdbcConnection(connection)
        cmd = New Odbc.OdbcCommand(strtoexecute, cn)

        Try
            cn.Open()
            execute_ODBCreader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch ex As Exception
            err_msg = ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Runs a non-query against global_cnn_str unless a non-empty connection string is passed, and
    ''' returns the affected-row count; after an error it returns 0 and err_msg holds the message.
    ''' </summary>
    Public Function execute_noaffected(ByVal connectstr As String, ByVal strtoexecute As String) As Long
        Dim mycn As OleDbConnection
        Dim mycommand As OleDbCommand
        mycn = New OleDbConnection(global_cnn_str)
        If connectstr <> "" Then mycn.ConnectionString = connectstr
        mycommand = New OleDbCommand(strtoexecute, mycn)
        Try
            mycn.Open()
            execute_noaffected = mycommand.ExecuteNonQuery()
        Catch ex As Exception
            err_msg = ex.Message
        Finally
        End Try
        ' Reached on both success and failure, so the connection opened above is always closed
        ' before returning.
        mycn.Close()
    End Function

    ''' <summary>
    ''' Folds a string into a single number: each character code c adds c^0.9345 + 0.09373*c to the
    ''' running total, e.g. "A" (65) gives about 49.44 + 6.09 = 55.53, and the total is returned as
    ''' text.
    ''' </summary>
    Public Function enconeway(ByVal strpw As String) As String
        Dim i As Integer
        Dim j As Double
        Dim lpw_ As String
        lpw_ = strpw
        j = 0
        For i = 1 To Len(lpw_)
            j = j + (Asc(Mid(lpw_, i, 1)) ^ 0.9345) + 0.09373 * (Asc(Mid(lpw_, i, 1)))
        Next i
        ' Str puts a leading space before a non-negative number, so the result starts with a space
        ' and comparisons must use the same form.
        enconeway = Str(j)
    End Function

    ''' <summary>
    ''' Clears the current report settings and the mapping arrays; slots are reset to a single
    ''' space, which the lookups trim to empty, so a reset slot never matches a non-blank report
    ''' code.
    ''' </summary>
    Public Function RESET_GLOBAL()
        Dim i As Integer
        '//reset global variables
        M_RPTSET_RPTCODE = ""
        M_RPTSET_RPT_DESC = ""
        M_RPTSET_RPTSCHEMA = ""
        M_RPTSET_EXTSOURCE = ""
        M_RPTSET_DATASOURCE = ""
        M_RPTSET_USERID = ""
        M_RPTSET_PASSWORD = ""
        M_RPTSET_SQLQUERY = ""
        M_RPTSET_DATABASE = ""
        M_RPTSET_RPT_TYPE = ""
        M_RPTSET_NOOFDETAILS = 0
        M_RPTSET_NOOFHEADERS = 0
        M_RPTSET_SCREENDISPLAY1 = ""
        M_RPTSET_SCREENDISPLAY2 = ""
        M_RPTSET_NOOFPROMPTHEADER = 0
        M_RPTSET_PRIMARYTABLE = ""
        M_RPTSET_HISTORYTABLE = ""
        M_RPTSET_SEC_TABLE = ""
        M_RPTSET_TER_TABLE = ""
        M_RPTSET_PRI_TBL_PARM_PTR = ""
        M_RPTSET_SEC_TBL_PARM_PTR = ""
        M_RPTSET_TER_TBL_PARM_PTR = ""
        M_RPTSET_NOOFROWMAJOR = 0

        ' Only indices 1 through 200 are cleared, and the same index drives both the FIELDMAPPINGS
        ' and the ROWMAJOR arrays.
        For i = 1 To 200
            FIELDMAPPINGS_REPORTCODE(i) = " "
            FIELDMAPPINGS_FIELDPOSITION(i) = 0
            FIELDMAPPINGS_DATATYPE(i) = " "
            FIELDMAPPINGS_EDITABLE(i) = " "
            FIELDMAPPINGS_DESCRIPTION(i) = " "
            FIELDMAPPINGS_H_D_S_REGION(i) = " "
            FIELDMAPPINGS_DEFAULTTEXT(i) = " "
            FIELDMAPPINGS_STATUS(i) = " "
            FIELDMAPPINGS_SHOULDVALIDATE(i) = " "
            FIELDMAPPINGS_VALIDATETABLE(i) = " "
            FIELDMAPPINGS_VALIDATEFIELD(i) = " "
            FIELDMAPPINGS_NOOFDECIMALS(i) = 0
            FIELDMAPPINGS_ISFORMULA(i) = " "
            FIELDMAPPINGS_FORMULATYPE(i) = " "
            FIELDMAPPINGS_FORMULAROW(i) = " "
            FIELDMAPPINGS_P_S_T_INDICATOR(i) = " "

            ROWMAJOR_RPTCODE(i) = " "
            ROWMAJOR_ROWID(i) = 0
            ROWMAJOR_ROWDESC(i) = " "
            ROWMAJOR_EDITABLE(i) = " "
            ROWMAJOR_SEQNO(i) = 0
        Next
    End Function

    ''' <summary>
    ''' Opens the shared writer sW on CSVUpload\&lt;name&gt;.csv, which CreateText truncates if it
    ''' already exists; the name is trimmed first.
    ''' </summary>
    Public Function openfile(ByVal strname As String)
        'check existence/deleting of file
        If System.IO.File.Exists(DataSubdirectory() & "\CSVUpload\" & Trim(strname)) = True Then
            System.IO.File.Delete(DataSubdirectory() & "\CSVUpload\" & Trim(strname))
        End If

        'open file
        If System.IO.File.Exists(DataSubdirectory() & "\CSVUpload\" & Trim(strname)) = False Then
            Try
                sW = System.IO.File.CreateText(DataSubdirectory() & "\CSVUpload\" & Trim(strname) & ".csv")

            Catch excpt As Exception
                sW.Close()
                sW = System.IO.File.AppendText(DataSubdirectory() & "\CSVUpload\" & Trim(strname) & ".csv")
            End Try
        End If

    End Function

    ''' <summary>
    ''' Flushes and closes the writer opened by openfile; any error, such as sW never having been
    ''' opened, is silently ignored.
    ''' </summary>
    Public Function closefile()
        Try
            sW.Flush()
            sW.Close()
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored data type of the first detail-region ("D") mapping for the report code at
    ''' field position i, or "-" when no slot among 1 to 100 matches. Example: slot 5 holding code
    ''' "R1", region "D", position 3 and type "N" makes get_datatype("R1 ", 3) return "N", because
    ''' both codes are trimmed before comparing.
    ''' </summary>
    Public Function get_datatype(ByVal p_rptcode As String, ByVal i As Long) As String
        Dim j As Byte
        For j = 1 To 100
            If FIELDMAPPINGS_REPORTCODE(j).Trim = Trim(p_rptcode) Then
                If FIELDMAPPINGS_H_D_S_REGION(j).Trim = "D" And FIELDMAPPINGS_FIELDPOSITION(j) = i Then
                    If Not IsDBNull(FIELDMAPPINGS_DATATYPE(j)) Then
                        Return FIELDMAPPINGS_DATATYPE(j)
                    End If
                End If
            End If
        Next j
        get_datatype = "-"
    End Function

    ''' <summary>
    ''' Uses the same slot match as get_datatype but returns the number of decimals, and 0 when
    ''' nothing matches, so "no match" and "zero decimals" look alike to callers.
    ''' </summary>
    Public Function get_decimalpos(ByVal p_rptcode As String, ByVal i As Long) As Long
        Dim j As Byte
        For j = 1 To 100
            If FIELDMAPPINGS_REPORTCODE(j).Trim = Trim(p_rptcode) Then
                If FIELDMAPPINGS_H_D_S_REGION(j).Trim = "D" And FIELDMAPPINGS_FIELDPOSITION(j) = i Then
                    If Not IsDBNull(FIELDMAPPINGS_DATATYPE(j)) Then
                        Return FIELDMAPPINGS_NOOFDECIMALS(j)
                    End If
                End If
            End If
        Next j
        get_decimalpos = 0
    End Function

    ''' <summary>
    ''' Returns True when the input for detail field p_seqid is accepted and False after showing a
    ''' message box when it is rejected; only Type1 and Type2 reports with detail fields are
    ''' checked, and every other report passes straight through to True.
    ''' </summary>
    Public Function item_validate(ByVal p_rptcode As String, ByVal p_inp_str As String, ByVal p_seqid As Integer) As Boolean
        ' rtn_inp_str is cleared on every call and is only filled when a whole-number field
        ' receives a fractional value.
        rtn_inp_str = ""
        item_validate = False
        If Trim(M_RPTSET_RPT_TYPE) = "Type1" Or Trim(M_RPTSET_RPT_TYPE) = "Type2" Then
            Dim kc, L As Integer
            kc = i ' global (in Module1.bas)
            L = j ' global (in Module1.bas)
            If M_RPTSET_NOOFDETAILS > 0 Then
                'check if seqid exists in FIELDMAPPINGS TABLE...
                Dim i As Integer
                ' Only the first slot that matches the report code and position is examined; the
                ' Exit For below stops the scan whether or not that field needed validation.
                For i = 1 To 100
                    If FIELDMAPPINGS_REPORTCODE(i).Trim = Trim(p_rptcode) Then
                        If FIELDMAPPINGS_H_D_S_REGION(i).Trim = "D" And FIELDMAPPINGS_FIELDPOSITION(i) = p_seqid Then
                            'code exists if data is editable and should validate,then validate data
                            If FIELDMAPPINGS_EDITABLE(i).Trim = "Y" And FIELDMAPPINGS_SHOULDVALIDATE(i).Trim = "Y" Then
                                If Not FIELDMAPPINGS_VALIDATETABLE(i).Trim = "" And Not FIELDMAPPINGS_VALIDATEFIELD(i).Trim = "" Then
                                    'check if table and field exists..
                                    Dim cn As OleDbConnection, str As String
                                    Dim mydr As OleDbDataReader
                                    Dim no_aff As Integer

                                    cn = New OleDbConnection(global_cnn_str)
                                    cn.Open()
                                    Try
                                        ' The update sets the field to the value it already has,
                                        ' for rows whose trimmed field equals the input, so the
                                        ' affected-row count tells whether the code exists in the
                                        ' lookup table.
                                        str = "update " & FIELDMAPPINGS_VALIDATETABLE(i).Trim & " set "
                                        str = str & FIELDMAPPINGS_VALIDATEFIELD(i).Trim & "  =  ?"
                                        str = str & " where trim( " & FIELDMAPPINGS_VALIDATEFIELD(i).Trim & ")  = ?"
                                        Dim updcmd As New OleDbCommand(str, cn)
                                        updcmd.Parameters.AddWithValue("@p1", p_inp_str)
                                        updcmd.Parameters.AddWithValue("@p2", p_inp_str)
                                        Try
                                            no_aff = updcmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                            err_msg = ex.Message
                                            no_aff = 0
                                        End Try
                                        ' With no matching row, every code and description in the
                                        ' lookup table is listed in the message, as in "A <- Alpha
                                        ' , B <- Beta , ", so the user can see the allowed values.
                                        If no_aff = 0 Then
                                            'data not exist in table, show error msg..
                                            mydr = execute_reader("select code,desc from " & FIELDMAPPINGS_VALIDATETABLE(i).Trim, cn)
                                            Dim myResults As String
                                            Dim myStr As String
                                            While mydr.Read
                                                myStr = mydr(0) & " <- " & mydr(1)
                                                myResults = myResults & myStr & " , "
                                            End While
                                            MsgBox("Unexpected data in input string ..." & vbCrLf & " Expecting : " & myResults)
                                        End If
                                    Catch
                                        MsgBox("Unexpected data in input string ...")
                                    End Try
                                    cn.Close()
                                    ' A code that is not in the table is rejected.
                                    If no_aff = 0 Then Exit Function
                                Else
                                    'no table and field to validate,just check datatypes here...
                                    If FIELDMAPPINGS_DATATYPE(i).Trim = "C" Or FIELDMAPPINGS_DATATYPE(i).Trim = "D" Or FIELDMAPPINGS_DATATYPE(i).Trim = "N" Then
                                        Select Case FIELDMAPPINGS_DATATYPE(i).Trim
                                            Case "N"
                                                ' With zero decimals the value must be a whole
                                                ' number: for "12.7", v Mod 1 is 0.7, so rtn_inp_str
                                                ' becomes "13" (CLng rounds) and the input is
                                                ' rejected.
                                                If FIELDMAPPINGS_NOOFDECIMALS(i) = 0 Then
                                                    'number should be a whole number
                                                    Dim dec_v As Double
                                                    Dim v As Double
                                                    'check if input is integer...
                                                    Try
                                                        If Not IsNumeric(p_inp_str) Then
                                                            MsgBox("Invalid numeric value..")
                                                            Exit Function
                                                        Else
                                                            v = p_inp_str
                                                            dec_v = v Mod 1
                                                            If dec_v <> 0 Then
                                                                rtn_inp_str = CStr(CLng(v))
                                                                MsgBox("Invalid numeric value..")
                                                                Exit Function
                                                            End If
                                                        End If
                                                    Catch
                                                        MsgBox("Unexpected Data in input at Row ....")
                                                        Exit Function
                                                    End Try
                                                Else
                                                    Dim dec_v As Decimal
                                                    Dim str As String
                                                    Dim ni_val As Integer
                                                    Dim intpart As Integer
                                                    Try
                                                        ' Non-numeric text makes CDbl throw, which the Catch
                                                        ' reports as unexpected data.
                                                        dec_v = CDbl(p_inp_str)
                                                        ni_val = dec_v Mod 1
                                                        ' Takes the text after the first "."; the appended
                                                        ' "." makes an input with no decimal point yield "",
                                                        ' so with 2 decimals "12.50" passes while "12.5" and
                                                        ' "12" are rejected.
                                                        str = Mid(p_inp_str, InStr(p_inp_str & ".", ".") + 1)
                                                        intpart = dec_v \ 1
                                                        If str.Length <> FIELDMAPPINGS_NOOFDECIMALS(i) And FIELDMAPPINGS_NOOFDECIMALS(i) > 0 Then
                                                            MsgBox("Unexpected number of decimal, pls check your data...")
                                                            Exit Function
                                                        End If
                                                    Catch
                                                        MsgBox("Unexpected Data in input at Row ....")
                                                        Exit Function
                                                    End Try
                                                End If
                                            ' Date and character fields are accepted without any
                                            ' further check.
                                            Case "D"
                                            Case "C"
                                            Case Else
                                                MsgBox("Unknown data type in your report specification file, contact your administrator...")
                                                Exit Function
                                        End Select
                                    End If
                                End If
                            End If
                            Exit For
                        End If
                    End If
                Next i
            End If
        End If
        item_validate = True
    End Function

    Public Function GenerateXML(ByVal rptName As String)
        Try

        Catch
        End Try
    End Function

    ''' <summary>
    ''' Reads each pipe-separated line of CSVUpload\p20bout.txt, sums matching balances over the
    ''' ODBC source, and inserts one ledger code, description and amount row into efass_financials
    ''' over OLE DB. Both connections stay open for the whole file and are closed at the end.
    ''' </summary>
    Public Function UpdateFinancials(ByVal glib As String)
        Dim detailLine As String
        Dim line As String
        Dim Fields(10) As String
        Dim b As Integer
        Dim ledgerCode As String
        Dim ledgerDesc As String

        Dim cmd As OdbcCommand
        Dim lookupCmd As OleDbCommand
        Dim result As Object
        Dim sql As String

        cmd = New OdbcCommand
        cmd.Connection = New OdbcConnection(global_odbc_str)
        ' A very long timeout keeps slow aggregate queries on large ledgers from being cut off.
        cmd.CommandTimeout = 100000
        cmd.Connection.Open()

        lookupCmd = New OleDbCommand
        lookupCmd.Connection = New OleDbConnection(global_cnn_str)
        lookupCmd.CommandTimeout = 100000
        lookupCmd.Connection.Open()

        ' Uses the fixed file number 1, so no other file may be open under that number while this
        ' runs.
        FileOpen(1, DataSubdirectory() & "\CSVUpload\p20bout.txt", OpenMode.Input)

        While Not EOF(1)
            line = LineInput(1)
            Debug.WriteLine(line)

            ' Example: "1000|Cash|2|A|B" gives ledger code "1000", description "Cash" and an
            ' indicator count of 2, with the indicators at Fields(3) and Fields(4).
            Fields = line.Split("|")
            ledgerCode = Fields(0)
            ' Single quotes are removed from the description before it is stored.
            ledgerDesc = Fields(1).Replace("'", "")
            ' Val returns 0 for a missing or non-numeric count, and then no indicator conditions
            ' are added to the query.
            b = Val(Fields(2))

            '[fields(0) = frcd, fields(1)=inddesc1,fields(2)=no of ind,
            'indicator starts at fields(3)]

            'Build the query
            sql = "select sum((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "

            ' The base query and glib are passed through processSQLString before the indicator
            ' conditions are appended.
            sql = processSQLString(sql, glib)

            'process indicators
            'first indicator starts at index 3...
            For i = 1 To b
                ' Each indicator field is turned into SQL text by parseUSParam and appended after
                ' the base "where (1=1)", which lets every piece be added the same way.
                detailLine = parseUSParam(Fields(2 + i))
                sql = sql & detailLine
            Next i

            Debug.WriteLine(line & " : " & sql)

            Try
                With cmd
                    .CommandText = sql
                    result = .ExecuteScalar
                    ' A sum over no matching rows comes back as DBNull, so it is stored as 0
                    ' instead.
                    If IsDBNull(result) Then
                        result = 0
                    End If
                End With

                With lookupCmd
                    Sql = "Insert into  efass_financials (LEDGERCODE, LEDGERDESC,AMT) values (?, ?, ?) "
                    .CommandText = Sql
                    .Parameters.Clear()
                    .Parameters.AddWithValue("@LEDGERCODE", ledgerCode)
                    .Parameters.AddWithValue("@LEDGERDESC", ledgerDesc)
                    ' The amount is passed to the insert as text rather than as a number.
                    .Parameters.AddWithValue("@AMT", CStr(result))
                    .ExecuteNonQuery()
                End With
            Catch ex As Exception
                ' A failure on one line is shown to the user, and the loop continues with the next
                ' line.
                MsgBox(ex.Message)
            End Try

        End While

        FileClose(1)
        cmd.Connection.Close()
        lookupCmd.Connection.Close()

    End Function 'process financials in GL file...

End Module
