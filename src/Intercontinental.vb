Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.IO
Imports System.Xml

''' <summary>
''' Shared module whose routines turn a report's source table into a CSV upload file and that file
''' into an XML call report, and also fill and classify provisioning data through OLE DB and ODBC
''' connections; the conversion routines pass data to each other only through global settings,
''' arrays and files, so ResetGlobalVariables has to run for a report before its CSV or XML is
''' produced.
''' </summary>
Module Intercontinental
    ''' <summary>
    ''' Drives one report end to end. ResetGlobalVariables loads the settings and the table named by
    ''' rpt is read into dt2. The rows then go to the CSV: four report codes go through breakdown
    ''' sections and every other code goes through saveAsCSV. Finally the output is closed and
    ''' ConvertToXML turns the CSV into XML. The function never assigns a return value, so callers
    ''' receive Nothing.
    ''' </summary>
    Public Function LoadFromDB(ByVal rpt As String)
        ' Must come first: it fills the M_RPTSET_* settings and FIELDMAPPINGS_* arrays read by
        ' every later step, deletes any earlier CSV for this report and, for Type2 reports, calls
        ' openfile before any rows are written.
        ResetGlobalVariables(rpt)
        Dim cnn As New OleDb.OleDbConnection(global_cnn_str)
        Dim da As New OleDb.OleDbDataAdapter
        Dim dt2 As New DataTable
        Dim dr As DataRow
        Dim drs() As DataRow
        ' Receives the item codes found by getNoOfBreakdowns; the array has 21 slots, indexes 0 to
        ' 20, and the code at index i-1 drives the i-th breakdown.
        Dim sb(20) As String
        Dim i, j As Integer
        Dim tAmt, sAmt, dAmt As Double
        ' The trimmed report code doubles as the source table name, so every column of that table
        ' is loaded.
        Dim strsql As String = "Select * from " & Trim(rpt)
        Dim nb As Integer
        Try
            cnn.Open()
            da.SelectCommand = New OleDb.OleDbCommand(strsql, cnn)
            da.TableMappings.Add("Table", "data_table2")
            ' A failure to open or read is only reported in a message box; processing continues
            ' below with whatever dt2 holds at that point.
            da.Fill(dt2)
        Catch
            MsgBox("Error pls check the base table if it exist..." & Err.Description)
        Finally

        End Try

        ' The four listed codes are split into breakdown sections, one per qualifying item code;
        ' every other report is written to the CSV in one pass.
        Select Case rpt
            Case "MBR311", "MBR321", "DBR311", "DBR321"
                ' nb is the number of item codes whose amount lies between ten percent of the
                ' total and the total, and tAmt receives that total, which sizes each row's share
                ' of output lines below. With nb of 0, nothing is written for a breakdown report
                ' before the file is closed and converted.
                nb = getNoOfBreakdowns(rpt, sb, tAmt)
                If nb > 0 Then
                    For i = 1 To nb
                        Dim dtTemp As New DataTable
                        ' Clone copies the columns but no rows, so dtTemp starts empty and
                        ' collects only the lines generated for the current item code.
                        dtTemp = dt2.Clone
                        ' The code is placed in the filter without quotes, so a numeric code is
                        ' compared with cbncode as a number; rows with a zero amount are left out.
                        drs = dt2.Select("Amount <> 0 and cbncode  = " & sb(i - 1))
                        ' When one to three rows match, the set is padded to four by splitting the
                        ' first row's amount; with four or more rows, or none, the matched rows
                        ' are used unchanged.
                        If drs.Length < 4 And drs.Length > 0 Then
                            Dim noOfRec As Integer
                            Dim xCount As Integer
                            Dim percentage As Double
                            Dim j1 As Integer
                            ' noOfRec is how many rows are added: one match gives 3, two give 2,
                            ' three give 1.
                            noOfRec = 4 - drs.Length
                            percentage = 0
                            xCount = 0
                            sAmt = drs(0)("Amount")
                            ' The first row keeps an equal share of its amount, and Math.Round
                            ' uses banker's rounding: 1000 with three added rows gives 1000/4 =
                            ' 250, while 10 gives 2.5, rounded to 2.
                            percentage = Math.Round(sAmt / (noOfRec + 1))
                            ' This writes into the row of dt2 itself, and the copies made below
                            ' start from this reduced value, so the first row and every added row
                            ' but the last all carry the share.
                            drs(0)("Amount") = percentage
                            dr = drs(0)
                            ' ReDim Preserve grows the array to four slots and keeps the matched
                            ' rows. The loop below fills slots 3, 2 and 1 in that order, stopping
                            ' at slot 4 - noOfRec, so with two matches the second matched row in
                            ' slot 1 stays as it was.
                            ReDim Preserve drs(3)
                            ' Each added row is a detached NewRow copied column by column from the
                            ' first row; it is never added to dt2 and only feeds the line
                            ' generation below.
                            For xCount = 1 To noOfRec
                                If xCount = noOfRec Then
                                    drs(4 - xCount) = drs(0).Table.NewRow
                                    For j1 = 0 To dr.Table.Columns.Count - 1
                                        drs(4 - xCount)(j1) = drs(0)(j1)
                                    Next
                                    ' The last added row takes the remainder so the split adds
                                    ' back to the original: for 10 with three added rows the
                                    ' shares are 2, 2, 2 and this row gets 10 - 2*3 = 4.
                                    drs(4 - xCount)("amount") = sAmt - percentage * noOfRec
                                Else
                                    drs(4 - xCount) = drs(0).Table.NewRow
                                    For j1 = 0 To dr.Table.Columns.Count - 1
                                        drs(4 - xCount)(j1) = drs(0)(j1)
                                    Next
                                End If
                            Next
                        End If
                        ' xlines numbers the generated lines consecutively across all rows of one
                        ' item code, starting again from 1 for each code.
                        Dim xlines As Integer = 0
                        For Each dr In drs
                            ' Repeats the filter's code test; padded copies carry the first row's
                            ' cbncode and pass it.
                            If dr("cbncode") = sb(i - 1) Then
                                Dim xline As Double
                                Dim xl As Integer
                                Dim dx As Double
                                Dim j1 As Integer
                                'compute the number of rows
                                sAmt = dr("Amount")
                                ' A row gets ten lines per full share of the total, rounded up:
                                ' 250 of a 1000 total gives ceiling(2.5) = 3 lines, and any
                                ' positive share up to a tenth gives 1.
                                xline = Math.Ceiling((sAmt / tAmt) * 10)

                                ' A share that is zero or of the opposite sign to the total would
                                ' give no lines, so at least one line is kept for every row.
                                If xline < 1 Then xline = 1
                                dx = 0
                                xl = 0
                                ' Every line but the last carries the rounded even share; for 250
                                ' over 3 lines that is round(83.33) = 83, and the last line gets
                                ' the rest.
                                dx = Math.Round(sAmt / xline)
                                ' The Double count is converted for the Integer loop variable
                                ' declared at the top, so xline drives exactly that many passes.
                                For j = 1 To xline
                                    Dim dr1 As DataRow = dtTemp.NewRow
                                    For j1 = 0 To dr.Table.Columns.Count - 1
                                        dr1(j1) = dr(j1)
                                    Next
                                    If j = xline Then
                                        dr1("amount") = Math.Round((sAmt - (dx * (xline - 1))))
                                    Else
                                        dr1("amount") = dx
                                    End If
                                    xlines = xlines + 1
                                    ' The source row's sl_no is overwritten on each pass and ends
                                    ' with the number of its last line; for the first matched row
                                    ' this changes dt2 itself.
                                    dr("sl_no") = xlines
                                    dr1("sl_no") = xlines
                                    dtTemp.Rows.Add(dr1)
                                Next
                            End If
                        Next
                        ' Only codes that produced lines are written. GenerateBreakDowns writes a
                        ' prompt header line and then these rows to the shared writer, and counts
                        ' the sections to know when the last one has been written.
                        If dtTemp.Rows.Count > 0 Then GenerateBreakDowns(rpt, dtTemp, nb, sb(i - 1))
                    Next
                Else
                End If
            Case Else
                ' Every report code outside the breakdown list goes straight to the CSV file,
                ' formatted according to its report type.
                saveAsCSV(rpt, dt2)
        End Select
        ' The output must be closed before ConvertToXML opens the CSV for reading.
        closefile()
        ConvertToXML(rpt)
    End Function
    ''' <summary>
    ''' Writes a DataTable to DataSubdirectory()\CSVUpload\&lt;rpt&gt;.csv. Type1, Type2 and Type3
    ''' get an optional '#' prompt header line and per-column formatting from the field mappings.
    ''' Type4 gets the same header and raw values for M_RPTSET_NOOFROWMAJOR columns. Any other
    ''' report type writes nothing. Exceptions are caught and shown in a message box, and the return
    ''' value is never assigned.
    ''' </summary>
    Function saveAsCSV(ByVal rpt As String, ByVal datatable2 As DataTable)
        Try
            Dim itemvalue, cbn_old_cd, itemdesc, rptcode_fld As String
            Dim x As Integer
            Dim dbl_amt As Double
            ' The three types share one layout: M_RPTSET_NOOFDETAILS columns per line, with field
            ' position j reading column j-1.
            If M_RPTSET_RPT_TYPE = "Type1" Or M_RPTSET_RPT_TYPE = "Type2" Or M_RPTSET_RPT_TYPE = "Type3" Then
                Dim filename As String = DataSubdirectory() & "\CSVUpload\" & Trim(rpt) & ".csv"
                Dim retval As String
                Dim sw As StreamWriter
                If M_RPTSET_RPT_TYPE = "Type2" Then
                    ' For Type2, ResetGlobalVariables has already called openfile for this report,
                    ' so closefile runs before the CSV is deleted and written again here.
                    closefile()
                End If
                ' Deleting first makes CreateText start an empty file rather than depend on what
                ' an earlier run left.
                If (File.Exists(filename)) Then
                    File.Delete(filename)
                End If
                sw = File.CreateText(filename)
                ' The prompt header is '#' followed by the first N default texts (N from 1 to 6),
                ' joined by commas. Any commas inside the texts are removed so the line splits
                ' back into exactly N values, which ConvertToXML's Type2 branch reads by position.
                ' Example: N = 2 with texts ABC and 1,000 gives #ABC,1000, and writing it adds the
                ' trailing comma: #ABC,1000,
                If M_RPTSET_NOOFPROMPTHEADER = 1 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 2 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 3 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 4 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 5 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 6 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(6).Replace(",", "")
                End If
                ' The trailing comma matters: the Type2 header parser keeps a value only once it
                ' has seen the comma that follows it.
                If M_RPTSET_NOOFPROMPTHEADER > 0 Then
                    sw.WriteLine(retval & ",")
                End If
                ' Walks rows by index until a row's first column is DBNull or the index runs past
                ' the last row, where the exception from Rows(i) ends the loop. A null first
                ' column therefore stops output even if later rows exist.
                For i = 0 To 10000000
                    Try
                        If IsDBNull(datatable2.Rows(i)(0)) Then
                            Exit For
                        End If
                    Catch
                        Exit For
                    End Try
                    retval = ""
                    itemdesc = ""
                    ' The column named by GetRptCodeField(rpt) supplies the code passed to
                    ' getSignedValue together with every numeric value of this row.
                    rptcode_fld = GetRptCodeField(rpt)
                    cbn_old_cd = datatable2.Rows(i)(rptcode_fld)
                    ' Every column but the last is written with a trailing comma; the last one is
                    ' handled after the loop so the line ends without one. With
                    ' M_RPTSET_NOOFDETAILS of 4, columns 0 to 2 are written here and column 3
                    ' after.
                    For j = 1 To (M_RPTSET_NOOFDETAILS - 1)
                        If Not IsDBNull(datatable2.Rows(i)(j - 1)) Then
                            itemdesc = datatable2.Rows(i)(j - 1)
                            ' Date fields are parsed day-first with the en-GB culture and
                            ' rewritten as dd-MM-yyyy, so 03/04 in the day and month slots is read
                            ' with 3 as the day and written 03-04. A value that IsDate rejects is
                            ' reported and written unchanged.
                            If get_datatype(Trim(rpt), j) = "D" Then
                                'insert into consistent format
                                If IsDate(itemdesc) Then
                                    Try
                                        itemdesc = Format(Convert.ToDateTime(itemdesc, New System.Globalization.CultureInfo("en-GB")), "dd-MM-yyyy")
                                    Catch ex As Exception
                                        MsgBox("Error found during conversion of date (" & itemdesc & " ) to dd-mm-yyyy format..." & ex.Message)
                                    End Try
                                Else
                                    MsgBox("Invalid date found in date field " & itemdesc & " at pos " & j.ToString)
                                End If
                            End If
                            If get_datatype(Trim(rpt), j) = "N" Then
                                'insert into consistent format
                                Try
                                    ' Numeric fields take the value from getSignedValue and are
                                    ' formatted by their decimal count: 0 gives a whole number
                                    ' without grouping (1234.567 becomes 1235), and 2 gives two
                                    ' decimals (1234.57). Any other decimal count leaves the text
                                    ' as read.
                                    If (get_decimalpos(Trim(rpt), j)) = 0 Then
                                        itemdesc = Format(getSignedValue(rpt, cbn_old_cd, Val(itemdesc)), "###############0")
                                    End If
                                    If (get_decimalpos(Trim(rpt), j)) = 2 Then
                                        itemdesc = Format(getSignedValue(rpt, cbn_old_cd, Val(itemdesc)), "###################0.00")
                                    End If
                                Catch ex As Exception
                                    MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & itemdesc)
                                End Try
                            End If
                            ' A failed validation only shows a message; the value is still
                            ' written.
                            If Not item_validate(Trim(rpt), itemdesc, j) Then
                                MsgBox("Invalid data in input...")
                            End If
                        Else
                            ' A null cell becomes a single space so the line keeps its column
                            ' count.
                            itemdesc = " "
                        End If
                        ' A comma inside a value would shift every later column when the line is
                        ' split, so commas are removed: "A, B" becomes "A B".
                        itemdesc = itemdesc.Replace(",", "")
                        retval = retval & itemdesc & ","
                    Next
                    ' After the loop j equals M_RPTSET_NOOFDETAILS, so the type and decimal
                    ' lookups below use the last field's own position; with a single detail the
                    ' loop does not run and j stays 1.
                    If Not IsDBNull(datatable2.Rows(i)(M_RPTSET_NOOFDETAILS - 1)) Then
                        itemdesc = datatable2.Rows(i)(M_RPTSET_NOOFDETAILS - 1)
                        If get_datatype(Trim(rpt), j) = "D" Then
                            'insert into consistent format
                            If IsDate(itemdesc) Then
                                Try
                                    itemdesc = Format(Convert.ToDateTime(itemdesc, New System.Globalization.CultureInfo("en-GB")), "dd-MM-yyyy")
                                Catch ex As Exception
                                    MsgBox("Error found during conversion of date (" & itemdesc & " ) to dd-mm-yyyy format..." & ex.Message)
                                End Try
                            Else
                                MsgBox("Invalid date found in date field " & itemdesc & " at pos " & j.ToString)
                            End If
                        End If
                        If get_datatype(Trim(rpt), j) = "N" Then
                            'insert into consistent format
                            Try
                                If (get_decimalpos(Trim(rpt), j)) = 0 Then
                                    itemdesc = Format(getSignedValue(rpt, cbn_old_cd, Val(itemdesc)), "###############0")
                                End If
                                If (get_decimalpos(Trim(rpt), j)) = 2 Then
                                    itemdesc = Format(getSignedValue(rpt, cbn_old_cd, Val(itemdesc)), "###################0.00")
                                End If
                            Catch ex As Exception
                                MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & itemdesc)
                            End Try
                        End If
                        If Not item_validate(Trim(rpt), itemdesc, M_RPTSET_NOOFDETAILS) Then
                        End If
                    Else
                        itemdesc = " "
                    End If
                    itemdesc = itemdesc.Replace(",", "")
                    retval = retval & itemdesc
                    sw.WriteLine(retval)
                Next
                ' Type3 files end with '##' lines, and ConvertToXML stops reading detail rows at
                ' the first of them and builds the summary section from it. A pointer holding the
                ' single space that ResetGlobalVariables stores for an unset value produces no
                ' line.
                If M_RPTSET_RPT_TYPE = "Type3" Then
                    'Attempt to get the secondary report file....
                    If M_RPTSET_SEC_TBL_PARM_PTR <> " " Then
                        For x = 1 To 40000
                            If Not reports_parm(1, x) = "" Then
                                ' The pointer is looked up as a key in reports_parm; on a match
                                ' the global is replaced by the entry's value, which is then
                                ' written as ##value. After this call the global holds the value
                                ' rather than the key, so it matches again only after
                                ' ResetGlobalVariables reloads it.
                                If reports_parm(1, x).Trim = M_RPTSET_SEC_TBL_PARM_PTR Then
                                    M_RPTSET_SEC_TBL_PARM_PTR = reports_parm(2, x).Trim
                                    sw.WriteLine("##" & M_RPTSET_SEC_TBL_PARM_PTR.Trim)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' Same lookup for the tertiary pointer, written as a second '##' line after
                    ' the secondary one.
                    If M_RPTSET_TER_TBL_PARM_PTR <> " " Then
                        For x = 1 To 40000
                            If Not reports_parm(1, x) = "" Then
                                If reports_parm(1, x).Trim = M_RPTSET_TER_TBL_PARM_PTR Then
                                    M_RPTSET_TER_TBL_PARM_PTR = reports_parm(2, x).Trim
                                    sw.WriteLine("##" & M_RPTSET_TER_TBL_PARM_PTR.Trim)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
                MsgBox(" Saved......")
                sw.Flush()
                sw.Close()
            End If
            ' Type4 (row-major) lines carry one raw value per configured row; no type formatting
            ' or validation is applied.
            If M_RPTSET_RPT_TYPE = "Type4" Then
                Dim filename As String = DataSubdirectory() & "\CSVUpload\" & Trim(rpt) & ".csv"
                Dim retval As String
                Dim sw As StreamWriter
                If (File.Exists(filename)) Then
                    File.Delete(filename)
                End If
                sw = File.CreateText(filename)
                If M_RPTSET_NOOFPROMPTHEADER = 1 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 2 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 3 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 4 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 5 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER = 6 Then
                    retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(6).Replace(",", "")
                End If
                If M_RPTSET_NOOFPROMPTHEADER > 0 Then
                    sw.WriteLine(retval & ",")
                End If
                ' Same row walk as above: it stops at the first row whose first column is DBNull
                ' or at the end of the table.
                For i = 0 To 10000000
                    Try
                        If IsDBNull(datatable2.Rows(i)(0)) Then
                            Exit For
                        End If
                    Catch
                        Exit For
                    End Try
                    retval = ""
                    itemvalue = ""
                    ' M_RPTSET_NOOFROWMAJOR columns are written, the last without a trailing
                    ' comma. ConvertToXML's Type4 branch consumes them in the same order as
                    ' ROWMAJOR rows 1, 2, 3 and on.
                    For j = 1 To M_RPTSET_NOOFROWMAJOR - 1
                        If Not IsDBNull(datatable2.Rows(i)(j - 1)) Then
                            itemvalue = datatable2.Rows(i)(j - 1)
                        Else
                            itemvalue = " "
                        End If
                        itemvalue = itemvalue.Replace(",", "")
                        retval = retval & itemvalue & ","
                    Next
                    If Not IsDBNull(datatable2.Rows(i)(M_RPTSET_NOOFROWMAJOR - 1)) Then
                        itemvalue = datatable2.Rows(i)(M_RPTSET_NOOFROWMAJOR - 1)
                    Else
                        itemvalue = " "
                    End If
                    itemvalue = itemvalue.Replace(",", "")
                    retval = retval & itemvalue
                    sw.WriteLine(retval)
                Next
                sw.Flush()
                sw.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads DataSubdirectory()\CSVUpload\&lt;rpt&gt;.csv and writes
    ''' DataSubdirectory()\XMLOutput\&lt;AS_AT&gt;\&lt;rpt&gt;.xml. The layout comes from four
    ''' reports_parm entries: "&lt;rpt&gt;,0" holds the report id put into line2, "&lt;rpt&gt;,1"
    ''' the header tag list, "&lt;rpt&gt;,2" the detail tag list and "&lt;rpt&gt;,3" the footer file
    ''' name or NIL. All XML is written with WriteRaw, so tag names and values go out exactly as
    ''' built, and only '&amp;' in detail values is escaped. The branch taken depends on
    ''' M_RPTSET_RPT_TYPE.
    ''' </summary>
    Public Function ConvertToXML(ByVal rpt As String)

        Try
            Call lic_info()
            ' Type1 writes one header from the header spec, then one block of detail elements per
            ' CSV line, optionally wrapped in a named element, then an optional footer file.
            Select Case M_RPTSET_RPT_TYPE
                Case "Type1"
                    Dim strtbl(40000) As String
                    Dim ix_counter As Integer
                    Dim str As String
                    Dim str2 As String
                    Dim strHdr, strDtl, strFtr As String
                    Dim ct, ix As Integer
                    Dim CSVFILE As String
                    Dim fsXML As FileStream
                    Dim lcounter, chk_cntr As Integer
                    Dim str_rpt_tbl As String
                    Dim dtl_parms As Boolean
                    Dim tb_cntr, ctr, ix_loop, jx, li_cntr As Integer
                    Dim li_ctbl As Integer
                    Dim tbp_strptr As String
                    Dim dtlcntr As Integer
                    'Load the parameters .. fixed
                    Dim i As Integer
                    Dim str_rpt_id, str_rpt_hdr, str_rpt_dtl As String
                    Dim strval, delimstr, currline, outputstr, input_cntl1 As String

                    ix_counter = 0
                    ' Each lookup starts from its own key, and when no entry matches, the variable
                    ' keeps the key text. For report ABC with no footer entry, str_rpt_tbl stays
                    ' "ABC,3", which is not NIL, so a footer file of that name is looked for.
                    str_rpt_id = rpt.Trim & ",0"
                    str_rpt_hdr = rpt.Trim & ",1"
                    str_rpt_dtl = rpt.Trim & ",2"
                    str_rpt_tbl = rpt.Trim & ",3"
                    ' Every slot is scanned and a later matching entry overwrites an earlier one;
                    ' unfilled slots compare equal to "" in Visual Basic and are skipped.
                    For i = 1 To 40000
                        If Not reports_parm(1, i) = "" Then
                            If reports_parm(1, i).Trim = str_rpt_id.Trim Then
                                str_rpt_id = reports_parm(2, i).Trim
                            End If
                            If reports_parm(1, i).Trim = str_rpt_hdr.Trim Then
                                str_rpt_hdr = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_dtl.Trim Then
                                str_rpt_dtl = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_tbl.Trim Then
                                str_rpt_tbl = reports_parm(2, i)
                            End If
                        End If
                    Next i
                    ' Needs a header spec of at least one character; the value stored here is
                    ' replaced before it is read.
                    strtemp1 = str_rpt_hdr.Substring(0, 1)

                    ' Now open the file csvfile and transfer to the xmloutput file
                    CSVFILE = DataSubdirectory() & "\CSVUpload\" & rpt.Trim & ".csv"
                    'First process the header area
                    Dim strt As String
                    strt = DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & rpt.Trim & ".xml"
                    If Not File.Exists(CSVFILE) Then
                        MsgBox("Pls save the required file and try again....")
                        Exit Function
                    End If
                    ' FileMode.CreateNew throws if the file exists, so an earlier XML for the same
                    ' report and AS_AT is deleted first.
                    If File.Exists(strt) Then
                        File.Delete(strt)
                    End If

                    ' build the directory in case it does not exist
                    If Not System.IO.Directory.Exists(Directory.GetParent(strt).FullName) Then
                        System.IO.Directory.CreateDirectory(Directory.GetParent(strt).FullName)
                    End If

                    fsXML = New FileStream(strt.Trim, FileMode.CreateNew)
                    ' With Nothing for the encoding, XmlTextWriter writes UTF-8; the declaration
                    ' text itself comes from LINE1 through WriteRaw.
                    Dim XmlWriter As New XmlTextWriter(fsXML, Nothing)
                    Dim LineCounter As Integer
                    LineCounter = 1
                    XmlWriter.Indentation = 5
                    XmlWriter.IndentChar = " "c
                    XmlWriter.WriteRaw(LINE1)
                    XmlWriter.WriteRaw(vbCrLf)
                    ' line2 carries the placeholder XXXXXXXXXX, which is replaced by the report id
                    ' looked up above.
                    XmlWriter.WriteRaw(line2.Replace("XXXXXXXXXX", str_rpt_id))
                    XmlWriter.WriteRaw(vbCrLf)
                    ' The first and last characters of the header spec are dropped, so "[A,B,C,]"
                    ' becomes "A,B,C,". A tag is emitted only when a comma follows its name, so
                    ' the spec must end every name, including the last, with a comma.
                    str_rpt_hdr = str_rpt_hdr.Substring(1, str_rpt_hdr.Length - 1)
                    str_rpt_hdr = str_rpt_hdr.Substring(0, str_rpt_hdr.Length - 1)
                    strtemp1 = "" : strtemp2 = ""
                    XmlWriter.WriteRaw("<HEADER>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    For i = 0 To str_rpt_hdr.Length - 1
                        strtemp1 = str_rpt_hdr.Substring(i, 1)
                        If Not strtemp1 = "," Then
                            strtemp2 = strtemp2 & strtemp1
                        Else
                            ' A name holding '?' loses its first character, and any '?' left
                            ' becomes a space in the tag, so "?AS?OF" is written as <AS OF>. The
                            ' Select below tests the text with its '?' still in place, so such a
                            ' name reaches the default-text path.
                            If strtemp2.IndexOf("?") >= 0 Then
                                strtemp2 = strtemp2.Substring(1, strtemp2.Length - 1)
                            End If
                            XmlWriter.WriteRaw("<" & strtemp2.Trim.Replace("?", " ") & ">")
                            ' This is the place to put the substitute values
                            Select Case strtemp2.Trim
                                ' Known names get fixed values: the report code, the description,
                                ' the institution code and name, and AS_AT for the period names.
                                ' Every other name takes the next of FIELDMAPPINGS_DEFAULTTEXT(1)
                                ' to (6) in order of appearance, with commas removed. A seventh or
                                ' later such name gets empty content.
                                Case "CALLREPORT_ID"
                                    XmlWriter.WriteRaw(rpt)
                                Case "CALLREPORT_DESC"
                                    Dim rpt_found As Boolean
                                    Dim r As Integer
                                    rpt_found = False
                                    For r = 1 To 40000
                                        ' Finds the description row for this report. Without one
                                        ' the user is told, the writer is closed and the function
                                        ' returns, leaving the XML unfinished on disk.
                                        If reports_desc(1, r).Trim = rpt.Trim Then
                                            XmlWriter.WriteRaw(reports_desc(2, r).Trim)
                                            rpt_found = True
                                            Exit For
                                        End If
                                    Next r
                                    If Not rpt_found Then
                                        MsgBox("Kindly setup this report in the description section of your ini file...")
                                        XmlWriter.Close()
                                        Exit Function
                                    End If
                                Case "INST_CODE", "BDC_HOTEL_CODE"
                                    XmlWriter.WriteRaw(INST_CODE)
                                Case "INST_NAME", "BDC_HOTEL_NAME"
                                    XmlWriter.WriteRaw(INST_NAME)
                                Case "AS_AT", "FOR_THE_PERIOD_ENDED", "FOR_THE_MONTH_OF", "FOR_THE_MONTH_ENDED", "FOR_THE_MONTH_ENDING", "FOR_MONTH_ENDED"
                                    XmlWriter.WriteRaw(AS_AT)
                                Case Else
                                    If LineCounter = 1 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", ""))
                                    If LineCounter = 2 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", ""))
                                    If LineCounter = 3 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", ""))
                                    If LineCounter = 4 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", ""))
                                    If LineCounter = 5 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", ""))
                                    If LineCounter = 6 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(6).Replace(",", ""))
                                    LineCounter = LineCounter + 1
                            End Select
                            XmlWriter.WriteRaw("</" & strtemp2.Trim.Replace("?", " ") & ">")
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                            strtemp1 = "" : strtemp2 = ""
                        End If
                    Next i
                    XmlWriter.WriteRaw("</HEADER>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'Now let us process the body area
                    XmlWriter.WriteRaw("<BODY>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'process the detail line 
                    strtemp1 = str_rpt_dtl.Substring(0, 1)
                    ' A detail spec of the form #NAME(...) wraps the whole body in <NAME>:
                    ' "#ROWS(A,B,)" gives tbp_strptr ROWS and leaves "A,B," as the spec, with the
                    ' parentheses removed.
                    If strtemp1 = "#" Then
                        'there is the presence of a tablename to process
                        dtl_parms = True
                        Try
                            strtemp2 = str_rpt_dtl.Substring(1, str_rpt_dtl.IndexOf("("c) - 1)
                            tbp_strptr = strtemp2
                            str_rpt_dtl = str_rpt_dtl.Substring(str_rpt_dtl.IndexOf("("c) + 1, str_rpt_dtl.Length - str_rpt_dtl.IndexOf("("c) - 2)

                        Catch
                            MsgBox("Missing control string in structured repitition structure...")
                        End Try

                    End If
                    If dtl_parms Then
                        XmlWriter.WriteRaw("<" & tbp_strptr & ">")
                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    End If

                    ix_loop = 1 'counter for getting the header file parameters
                    Dim tags(3, 40000) As String
                    tb_cntr = 1 ' define and initialise a table counter for detail purposes
                    strtemp1 = ""
                    Dim strTemp As String
                    strTemp = ""
                    ' Tokenises the detail spec on '(' and ','. A token ended by ',' is a leaf
                    ' filled from the next CSV column, numbered from 1 in tags(2). A token ended
                    ' by '(' opens a group, marked by a space in tags(2). The exception is <TAG>,
                    ' which takes a column number and uses that column's value as its element
                    ' name. A ')' stays inside its token and marks the leaf after which the open
                    ' group is closed. Example: "GRP(A,B),C," gives GRP as a group, then A=1, B)=2
                    ' and C=3.
                    For ctr = 0 To str_rpt_dtl.Length - 1
                        strTemp = str_rpt_dtl.Substring(ctr, 1)
                        If Not strTemp.Trim = "(" And Not strTemp.Trim = "," Then
                            strtemp1 = strtemp1 & strTemp
                        Else
                            tags(1, ix_loop) = strtemp1.Replace("(", " ").Trim
                            ' Tokens never hold '(' or ',' because those characters end them, so
                            ' both assignments give the same trimmed text.
                            tags(1, ix_loop) = strtemp1.Replace(",", " ").Trim
                            ' put in the routine that caters for the TAG constant in order to maintain
                            ' the correct placement of the values
                            If strTemp = "(" Then
                                If tags(1, ix_loop) = "<TAG>" Then
                                    tags(2, ix_loop) = tb_cntr.ToString
                                    tb_cntr = tb_cntr + 1
                                Else
                                    tags(2, ix_loop) = " "
                                End If
                            End If
                            If strTemp = "," Then
                                tags(2, ix_loop) = tb_cntr.ToString
                                tb_cntr = tb_cntr + 1
                            End If
                            strtemp1 = ""
                            ix_loop = ix_loop + 1
                        End If

                    Next
                    ' Writes the parsed tag table to the debug output only.
                    For ctr = 1 To ix_loop
                        Debug.WriteLine("INDEX = " & ctr & "  " & tags(1, ctr) & "  " & tags(2, ctr) & "  " & tags(2, ctr))
                    Next

                    ' ix_loop is one past the last token, so the line loop also visits an empty
                    ' slot; its tags(1) is Nothing and nothing is written for it.
                    chk_cntr = ix_loop

                    Dim ll2 As String
                    Dim kk2 As String
                    Dim np As String
                    Dim k As String
                    Dim x As Integer
                    Dim ct2 As Integer
                    Dim str_tbl_tag As String
                    ' File number 2 is also closed by the outer Catch, so an error while reading
                    ' does not leave the number in use.
                    FileOpen(2, CSVFILE, OpenMode.Input)
                    Do While Not EOF(2) 'detail line processing can start anywhere here
                        ll2 = LineInput(2) 'single line reading process
                        ' Prompt header lines start with '#' and carry no detail values, so they
                        ' are skipped.
                        If Mid(ll2.Trim, 1, 1) = "#" Then
                            GoTo 101
                        End If
                        ' For every tag the line is split again, and each value is stored in
                        ' tags(3) of the tag whose column number matches its position. Line
                        ' "10,20,30" with A=1, B=2 and C=3 gives A=10 and B=20 inside the loop,
                        ' and C=30 from the text after the last comma.
                        For ct = 1 To chk_cntr
                            jx = 1
                            np = ""
                            Debug.WriteLine(ll2)
                            For ix = 0 To ll2.Length - 1
                                k = ll2.Substring(ix, 1)
                                If Not k = "," Then
                                    np = np & k
                                Else
                                    'assign values to the detail values
                                    x = ix
                                    For ct2 = 1 To chk_cntr
                                        If Not tags(2, ct2) = "" Then
                                            If tags(2, ct2).Trim = jx.ToString.Trim Then
                                                tags(3, ct2) = np
                                            End If
                                        End If
                                    Next
                                    jx = jx + 1
                                    np = "" 'values has been assigned can progress to another?
                                End If
                            Next ix
                            ' This part is necessary only because the last field will not be reached by the delimited string actually assign the last field value
                            For ct2 = 1 To chk_cntr
                                If Not tags(2, ct2) = "" Then
                                    If tags(2, ct2).Trim = jx.ToString.Trim Then
                                        ' x is the position of the last comma, so the last field
                                        ' is the rest of the line after it.
                                        tags(3, ct2) = ll2.Substring(x + 1, ll2.Length - x - 1)
                                    End If
                                End If
                            Next
                            If tags(2, ct) Is Nothing Then
                                tags(2, ct) = " "
                            End If
                            ' Leaf tags are written as elements. A leaf whose name holds ')' has
                            ' the ')' turned into a space and is followed by the closing tag of
                            ' the most recent open group, so B) with 20 writes <B >20</B > and
                            ' then </GRP>.
                            If Not tags(2, ct) = " " And Not tags(1, ct) = "<TAG>" Then
                                If tags(1, ct).IndexOf(")") >= 0 Then  'place a check here which processes the (2) positional values in correct format
                                    XmlWriter.WriteRaw("<" & tags(1, ct).Replace(")", " ") & ">")
                                    If tags(3, ct) Is Nothing Or tags(3, ct) = "" Then
                                    Else
                                        XmlWriter.WriteRaw(tags(3, ct).Replace("&", "&amp;"))

                                    End If
                                    XmlWriter.WriteRaw("</" & tags(1, ct).Replace(")", " ") & ">")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    ' strtbl is a stack of closing tags with slot 0 at the bottom.
                                    ' Popping slot 0 empties it to "", while popping a higher slot
                                    ' blanks it to a space and moves ix_counter down. Popping an
                                    ' empty stack writes only a line break.
                                    If ix_counter >= 0 And Not strtbl(ix_counter) = " " Then
                                        str_tbl_tag = strtbl(ix_counter)
                                        If ix_counter = 0 Then
                                            strtbl(ix_counter) = ""
                                        Else
                                            strtbl(ix_counter) = " "
                                            ix_counter = ix_counter - 1
                                        End If
                                        XmlWriter.WriteRaw(str_tbl_tag)
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    End If
                                Else
                                    XmlWriter.WriteRaw("<" & tags(1, ct) & ">")
                                    XmlWriter.WriteRaw(tags(3, ct).Replace("&", "&amp;"))
                                    XmlWriter.WriteRaw("</" & tags(1, ct) & ">")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                End If
                            Else
                                ' A group opening: <TAG> writes an element named by its column
                                ' value, and any other group uses its own name. The matching
                                ' closing tag is pushed onto strtbl, into slot 0 when the stack is
                                ' empty and otherwise into the next slot up.
                                If Not tags(1, ct) Is Nothing Then
                                    If tags(1, ct) = "<TAG>" Then
                                        XmlWriter.WriteRaw("<" & tags(3, ct) & ">")
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    Else
                                        XmlWriter.WriteRaw("<" & tags(1, ct) & ">")
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    End If
                                    If ix_counter = 0 And strtbl(ix_counter) = "" Then
                                        If tags(1, ct) = "<TAG>" Then
                                            strtbl(ix_counter) = "</" & tags(3, ct) & ">"
                                        Else
                                            strtbl(ix_counter) = "</" & tags(1, ct) & ">"
                                        End If
                                    Else
                                        ix_counter = ix_counter + 1
                                        If tags(1, ct) = "<TAG>" Then
                                            strtbl(ix_counter) = "</" & tags(3, ct) & ">"
                                        Else
                                            strtbl(ix_counter) = "</" & tags(1, ct) & ">"
                                        End If
                                    End If

                                End If

                            End If
                            'check to see if the stack is empty so that we dont pop off everything
                            If ct = chk_cntr - 1 And Not strtbl(ix_counter) = " " Then
                                ' Runs only at the last real tag of a line with ix_counter at 0,
                                ' writing and clearing slot 0 once. A line's single outer group is
                                ' thereby closed before the next line; deeper stacks are left to
                                ' the ')' markers.
                                Do While ix_counter = 0

                                    str_tbl_tag = strtbl(ix_counter)
                                    If ix_counter = 0 Then
                                        strtbl(ix_counter) = ""
                                    Else
                                        strtbl(ix_counter) = " "
                                        ix_counter = ix_counter - 1
                                    End If
                                    XmlWriter.WriteRaw(str_tbl_tag.Replace(")", " "))
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    If ix_counter = 0 Then Exit Do
                                Loop
                            End If
                        Next ct
101:
                    Loop
                    FileClose(2)
                    ' Closes the wrapper opened from the #NAME detail spec.
                    If dtl_parms Then
                        XmlWriter.WriteRaw("</" & tbp_strptr & ">")
                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    End If
                    XmlWriter.WriteRaw("</BODY>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'Now process the footer file if present
                    If str_rpt_tbl = "NIL" Then
                        ' NIL in the footer entry means the report has no footer file.
                        GoTo end_of_report
                    End If
                    'the footer folder sits one level above the folder of the executing assembly
                    Dim footer_dir As String
                    ' The footer folder is the parent of the application's startup folder plus
                    ' \Footer, so a startup path of C:\App\bin gives C:\App\Footer. The file's
                    ' text is inserted into the XML as it is.
                    footer_dir = Application.StartupPath
                    footer_dir = footer_dir.Substring(0, footer_dir.LastIndexOf(IO.Path.DirectorySeparatorChar))
                    footer_dir = footer_dir & "\Footer"
                    If File.Exists(footer_dir & "\" & str_rpt_tbl) Then
                        Dim sr As StreamReader = System.IO.File.OpenText(footer_dir & "\" & str_rpt_tbl)
                        Dim str1 As String = sr.ReadToEnd()
                        XmlWriter.WriteRaw(str1)
                    Else
                        ' Without the named footer, the CSV is deleted, the writer is closed and
                        ' the function returns, leaving the unfinished XML in place.
                        MsgBox("Missing Footer file, pls specify a valid file in report configuration settion....")
                        Try
                            File.Delete(CSVFILE)
                        Catch
                            MsgBox("Error deleting unconculded file...")
                        End Try
                        XmlWriter.Close()
                        Exit Function
                    End If

end_of_report:
                    ' Writes the closing CALLREPORT tag, then closes the writer and the stream.
                    XmlWriter.WriteRaw("</CALLREPORT>")
                    XmlWriter.Close()

                    fsXML.Close()
                    MsgBox("Report successfully converted.....")
                ' In Type2 the CSV holds one or more sections, each a '#' prompt line followed by
                ' detail lines, as GenerateBreakDowns writes them. Each section becomes
                ' <NAME><HEADER>…</HEADER><BODY>…</BODY>footer</NAME>, where NAME comes from the
                ' header spec, so the footer is repeated for every section.
                Case "Type2"
                    'Attempt to open the required file for conversion
                    Dim strtbl(40000) As String
                    Dim ix_counter As Integer
                    Dim str As String
                    Dim str2 As String
                    Dim strHdr, strDtl, strFtr As String
                    Dim ct, ix As Integer
                    Dim fsXML As FileStream
                    Dim lcounter, chk_cntr As Integer
                    Dim str_rpt_tbl As String
                    Dim dtl_parms As Boolean
                    Dim tb_cntr, ctr, ix_loop, jx, li_cntr As Integer
                    Dim li_ctbl As Integer
                    Dim tbp_strptr As String
                    Dim dtlcntr As Integer
                    'Load the parameters .. fixed
                    ix_counter = 0
                    Dim header_exist As Boolean = False
                    Dim i As Integer
                    Dim str_rpt_id, str_rpt_hdr, str_rpt_dtl As String
                    Dim strval, delimstr, currline, outputstr, input_cntl1 As String
                    str_rpt_id = rpt.Trim & ",0"
                    str_rpt_hdr = rpt.Trim & ",1"
                    str_rpt_dtl = rpt.Trim & ",2"
                    str_rpt_tbl = rpt.Trim & ",3"
                    For i = 1 To 40000
                        If Not reports_parm(1, i) = "" Then
                            If reports_parm(1, i).Trim = str_rpt_id.Trim Then
                                str_rpt_id = reports_parm(2, i).Trim
                            End If
                            If reports_parm(1, i).Trim = str_rpt_hdr.Trim Then
                                str_rpt_hdr = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_dtl.Trim Then
                                str_rpt_dtl = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_tbl.Trim Then
                                str_rpt_tbl = reports_parm(2, i)
                            End If
                        End If
                    Next
                    strtemp1 = str_rpt_hdr.Substring(0, 1)
                    ' For this type the header spec starts with #NAME(, so "#SECTION(A,B,)" gives
                    ' input_cntl1 SECTION and keeps "(A,B,)", which the two Substring calls below
                    ' reduce to "A,B,". Without '(' the Substring throws and only a message is
                    ' shown.
                    If strtemp1 = "#" Then
                        'there is the presence of a tablename to process
                        dtl_parms = True
                        Try
                            strtemp2 = str_rpt_hdr.Substring(1, str_rpt_hdr.IndexOf("("c) - 1)
                            input_cntl1 = strtemp2
                            str_rpt_hdr = str_rpt_hdr.Substring(str_rpt_hdr.IndexOf("("c), str_rpt_hdr.Length - str_rpt_hdr.IndexOf("("c))
                        Catch
                            MsgBox("Missing control string in structured repitition structure...")
                        End Try
                    End If

                    ' Now open the file csvfile and transfer to the xmloutput file
                    Dim strt As String
                    Dim strt2, strt2_tb As String
                    strt = DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & Trim(rpt) & ".xml"
                    ' The .CSV extension differs only in case from the name saveAsCSV uses, which
                    ' names the same file on a case-insensitive file system.
                    strt2_tb = DataSubdirectory() & "\CSVUpload\" & Trim(rpt) & ".CSV" ' the first record is the mandatory header record for this sort of reporting
                    If File.Exists(strt) Then
                        File.Delete(strt)
                    End If
                    ' CreateDirectory does nothing when the folder already exists, so no existence
                    ' test is needed.
                    Directory.CreateDirectory(Directory.GetParent(strt).FullName)
                    fsXML = New FileStream(strt, FileMode.CreateNew)
                    Dim XmlWriter As New XmlTextWriter(fsXML, Nothing)

                    XmlWriter.Indentation = 5
                    XmlWriter.IndentChar = " "c
                    XmlWriter.WriteRaw(LINE1)
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    XmlWriter.WriteRaw(line2.Replace("XXXXXXXXXX", str_rpt_id))
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    str_rpt_hdr = str_rpt_hdr.Substring(1, str_rpt_hdr.Length - 1)
                    str_rpt_hdr = str_rpt_hdr.Substring(0, str_rpt_hdr.Length - 1)
                    strtemp1 = "" : strtemp2 = ""
                    Dim li_hdr_param As Integer
                    li_hdr_param = 1
                    'always start from the top of the file
                    FileOpen(2, strt2_tb, OpenMode.Input)

                    ' Reads the first line ahead of the loop. An error from an empty file is
                    ' swallowed, and the loop then ends at once.
                    Try
                        str = LineInput(2)
                    Catch

                    End Try
                    Dim dx As Integer
                    Dim k As String
                    Dim ct2 As Integer
                    Dim str_tbl_tag As String
                    Do While Not EOF(2)
                        ' check the input layout so that if the line has a # it is a header record
                        If Mid(str.Trim, 1, 1) = "#" Then ' new header record found....
                            ' Keeps the text after the last '#' and splits it into up to six
                            ' values; a value is captured only when a comma follows it.
                            ' "#B1,,5000," gives p1 = B1, p2 = empty and p3 = 5000, matching the
                            ' code, blank and total that GenerateBreakDowns writes with three
                            ' prompt values.
                            str = Mid(str.Trim, str.LastIndexOf("#") + 2, str.Length)
                            str = str.Trim
                            Dim delimcounter As Integer
                            Dim pos, pos1 As Integer
                            Dim p1, p2, p3, p4, p5, p6 As String
                            delimcounter = 0
                            For pos = 0 To Len(str) - 1
                                If str.Trim.Substring(pos, 1) = "," Then 'look for up to the 6th delimiter in the file layouts
                                    delimcounter = delimcounter + 1
                                    If delimcounter = 1 Then p1 = str.Substring(0, pos) : pos1 = pos
                                    If delimcounter = 2 Then p2 = str.Substring(pos1 + 1, pos - pos1 - 1) : pos1 = pos
                                    If delimcounter = 3 Then p3 = str.Substring(pos1 + 1, pos - pos1 - 1) : pos1 = pos
                                    If delimcounter = 4 Then p4 = str.Substring(pos1 + 1, pos - pos1 - 1) : pos1 = pos
                                    If delimcounter = 5 Then p5 = str.Substring(pos1 + 1, pos - pos1 - 1) : pos1 = pos
                                    If delimcounter = 6 Then p6 = str.Substring(pos1 + 1, pos - pos1 - 1) : pos1 = pos
                                End If
                            Next
                            li_hdr_param = 1
                            XmlWriter.WriteRaw("<" & input_cntl1 & ">")
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                            XmlWriter.WriteRaw("<HEADER>")
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text

                            ' Same header tag loop as in Type1, but names are written without the
                            ' '?' replacement, and each unknown name takes the next prompt value,
                            ' p1 to p6, of this section instead of the default texts.
                            For i = 0 To str_rpt_hdr.Length - 1
                                strtemp1 = str_rpt_hdr.Substring(i, 1)
                                If Not strtemp1 = "," Then
                                    strtemp2 = strtemp2 & strtemp1
                                Else
                                    If strtemp2.IndexOf("?") >= 0 Then
                                        strtemp2 = strtemp2.Substring(1, strtemp2.Length - 1)
                                    End If
                                    XmlWriter.WriteRaw("<" & strtemp2 & ">")
                                    ' This is the place to put the substitute values
                                    Select Case strtemp2.Trim
                                        Case "CALLREPORT_ID"
                                            XmlWriter.WriteRaw(rpt.Trim)
                                        Case "CALLREPORT_DESC"
                                            Dim rpt_found As Boolean
                                            Dim r As Integer
                                            rpt_found = False
                                            For r = 1 To 40000
                                                If reports_desc(1, r).Trim = rpt.Trim Then
                                                    XmlWriter.WriteRaw(reports_desc(2, r).Trim)
                                                    rpt_found = True
                                                    Exit For
                                                End If
                                            Next r
                                            If Not rpt_found Then
                                                MsgBox("Kindly setup this report in the description section of your ini file...")
                                                FileClose(2)
                                                XmlWriter.Close()
                                                Exit Function
                                            End If
                                        Case "INST_CODE", "BDC_HOTEL_CODE"
                                            XmlWriter.WriteRaw(INST_CODE)
                                        Case "INST_NAME", "BDC_HOTEL_NAME"
                                            XmlWriter.WriteRaw(INST_NAME)
                                        Case "AS_AT", "FOR_THE_PERIOD_ENDED", "FOR_THE_MONTH_OF", "FOR_THE_MONTH_ENDED", "FOR_THE_MONTH_ENDING", "FOR_MONTH_ENDED"
                                            XmlWriter.WriteRaw(AS_AT)
                                        Case Else
                                            delimcounter = li_hdr_param
                                            If delimcounter = 1 Then XmlWriter.WriteRaw(p1)
                                            If delimcounter = 2 Then XmlWriter.WriteRaw(p2)
                                            If delimcounter = 3 Then XmlWriter.WriteRaw(p3)
                                            If delimcounter = 4 Then XmlWriter.WriteRaw(p4)
                                            If delimcounter = 5 Then XmlWriter.WriteRaw(p5)
                                            If delimcounter = 6 Then XmlWriter.WriteRaw(p6)
                                            li_hdr_param = li_hdr_param + 1
                                    End Select
                                    XmlWriter.WriteRaw("</" & strtemp2 & ">")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    strtemp1 = "" : strtemp2 = ""
                                End If
                            Next i
                            XmlWriter.WriteRaw("</HEADER>")
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                            ' header_exist makes <BODY> open only before the first detail line of
                            ' the section.
                            header_exist = True
                            ' Reads the section's detail lines until the next '#' line or the end
                            ' of the file. The '#' line stays in str, so the outer loop treats it
                            ' as the next header.
                            Do While Not EOF(2)
                                str = LineInput(2)
                                If Mid(str.Trim, 1, 1) = "#" Then
                                    Exit Do
                                End If
                                If header_exist = True Then
                                    XmlWriter.WriteRaw("<BODY>")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    header_exist = False
                                End If
                                Dim z, word_cnt As Integer
                                ' Dim with bounds inside the loop creates a fresh tag table for
                                ' each detail line, so values from the previous line cannot carry
                                ' over.
                                Dim tags(3, 40000) As String
                                Dim li_counter As Integer
                                z = 1 'counter for getting the header file parameters
                                li_counter = 1
                                strtemp1 = ""
                                currline = ""
                                ' Same tokenising as Type1 without the <TAG> form: a token ended
                                ' by ',' takes the next column number, and one ended by '(' opens
                                ' a group.
                                For i = 0 To str_rpt_dtl.Length - 1
                                    currline = str_rpt_dtl.Substring(i, 1)
                                    If Not currline.Trim = "(" And Not currline.Trim = "," Then
                                        strtemp1 = strtemp1 & currline
                                    Else
                                        tags(1, z) = strtemp1.Replace("(", " ").Trim
                                        If currline = "(" Then
                                            tags(2, z) = " "
                                        End If
                                        If currline = "," Then
                                            tags(2, z) = li_counter.ToString
                                            li_counter = li_counter + 1
                                        End If
                                        strtemp1 = ""
                                        z = z + 1
                                    End If
                                Next
                                word_cnt = z 'saves the count of the number of words in the system
                                ' Now replace input values from the csv with their values
                                For ctr = 1 To z
                                    ' Each tag is rendered after the line is split again, using
                                    ' the same stack of closing tags as Type1.
                                    jx = 1
                                    strFtr = "" ' break variable for the current line being processed
                                    Debug.WriteLine(str)
                                    For ix = 0 To str.Length - 1
                                        k = str.Substring(ix, 1)
                                        If Not k = "," Then
                                            strFtr = strFtr & k
                                        Else
                                            'assign values to the detail values
                                            dx = ix ' setup a point of reference to run the detail code.
                                            For ct2 = 1 To z
                                                If Not tags(2, ct2) = "" Then
                                                    If tags(2, ct2).Trim = jx.ToString.Trim Then
                                                        tags(3, ct2) = strFtr
                                                    End If
                                                End If
                                            Next
                                            jx = jx + 1
                                            strFtr = "" 'values has been assigned can progress to another?

                                        End If
                                    Next ix
                                    ' This part is necessary only because the last field will not be reached by the delimited string actually assign the last field value
                                    For ct2 = 1 To z
                                        If Not tags(2, ct2) = "" Then
                                            If tags(2, ct2).Trim = jx.ToString.Trim Then
                                                tags(3, ct2) = str.Substring(dx + 1, str.Length - dx - 1)
                                            End If
                                        End If
                                    Next
                                    If tags(2, ctr) Is Nothing Then
                                        tags(2, ctr) = " "
                                    End If
                                    If Not tags(2, ctr) = " " Then
                                        If tags(1, ctr).IndexOf(")") >= 0 Then  'place a check here which processes the (2) positional values in correct format
                                            XmlWriter.WriteRaw("<" & tags(1, ctr).Replace(")", " ") & ">")
                                            XmlWriter.WriteRaw(tags(3, ctr).Replace("&", "&amp;"))
                                            XmlWriter.WriteRaw("</" & tags(1, ctr).Replace(")", " ") & ">")
                                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                            If ix_counter >= 0 And Not strtbl(ix_counter) = " " Then
                                                str_tbl_tag = strtbl(ix_counter)
                                                If ix_counter = 0 Then
                                                    strtbl(ix_counter) = ""
                                                Else
                                                    strtbl(ix_counter) = " "
                                                    ix_counter = ix_counter - 1
                                                End If
                                                XmlWriter.WriteRaw(str_tbl_tag)
                                                XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                            End If
                                        Else
                                            XmlWriter.WriteRaw("<" & tags(1, ctr) & ">")
                                            XmlWriter.WriteRaw(tags(3, ctr).Replace("&", "&amp;"))
                                            XmlWriter.WriteRaw("</" & tags(1, ctr) & ">")
                                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                        End If
                                    Else
                                        If Not tags(1, ctr) Is Nothing Then
                                            XmlWriter.WriteRaw("<" & tags(1, ctr) & ">")
                                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                            If ix_counter = 0 And strtbl(ix_counter) = "" Then
                                                strtbl(ix_counter) = "</" & tags(1, ctr) & ">"
                                            Else
                                                ix_counter = ix_counter + 1
                                                strtbl(ix_counter) = "</" & tags(1, ctr) & ">"
                                            End If
                                        End If
                                    End If
                                    'check to see if the stack is empty so that we dont pop off everything
                                    If ctr = word_cnt - 1 And Not strtbl(ix_counter) = " " Then
                                        Do While ix_counter = 0

                                            str_tbl_tag = strtbl(ix_counter)
                                            If ix_counter = 0 Then
                                                strtbl(ix_counter) = ""
                                            Else
                                                strtbl(ix_counter) = " "
                                                ix_counter = ix_counter - 1
                                            End If

                                            XmlWriter.WriteRaw(str_tbl_tag.Replace(")", " "))
                                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                            If ix_counter = 0 Then Exit Do
                                        Loop
                                    End If
                                Next ctr
                            Loop
                        Else
                            ' Lines before the first header record are skipped.
                            str = LineInput(2)
                            Continue Do
                        End If

                        ' Closes the section's body, appends the footer unless it is NIL, and
                        ' closes the section's wrapper before the outer loop moves on to the next
                        ' header line.
                        XmlWriter.WriteRaw("</BODY>")
                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                        If str_rpt_tbl = "NIL" Then
                            GoTo end_of_report2
                        End If
                        'the footer folder sits one level above the folder of the executing assembly
                        Dim footer_dir As String
                        footer_dir = Application.StartupPath
                        footer_dir = footer_dir.Substring(0, footer_dir.LastIndexOf(IO.Path.DirectorySeparatorChar))
                        footer_dir = footer_dir & "\Footer"
                        If File.Exists(footer_dir & "\" & str_rpt_tbl) Then
                            Dim sr As StreamReader = System.IO.File.OpenText(footer_dir & "\" & str_rpt_tbl)
                            Dim str1 As String = sr.ReadToEnd()
                            XmlWriter.WriteRaw(str1)
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                        Else
                            MsgBox("Missing Footer file, pls specify a valid file in report configuration settion....")
                            FileClose(2)
                            XmlWriter.Close()
                            Exit Function
                        End If
end_of_report2:
                        XmlWriter.WriteRaw("</" & input_cntl1 & ">")
                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    Loop
                    FileClose(2)
                    ' The closing CALLREPORT tag is written once, after every section.
                    XmlWriter.WriteRaw("</CALLREPORT>")
                    XmlWriter.Close()

                    fsXML.Close()
                    MsgBox("Report successfully converted.....")
                ' Type3 uses the same header and detail rendering as Type1, without the #NAME
                ' wrapper or <TAG>. It adds a summary section built from the '##' lines saveAsCSV
                ' appends, and the user types in the values of its leaves.
                Case "Type3"
                    'Attempt to open the required file for conversion
                    Dim strtbl(40000) As String
                    Dim ix_counter As Integer
                    Dim str As String
                    Dim str2 As String
                    Dim strHdr, strDtl, strFtr As String
                    Dim ct, ix As Integer
                    Dim CSVFILE As String
                    Dim fsXML As FileStream
                    Dim lcounter, chk_cntr As Integer
                    Dim str_rpt_tbl As String
                    Dim tb_cntr, ctr, ix_loop, jx, li_cntr As Integer
                    'Load the parameters .. fixed
                    ix_counter = 0
                    Dim i As Integer
                    Dim str_rpt_id, str_rpt_hdr, str_rpt_dtl As String
                    Dim strval, delimstr, currline, outputstr, input_cntl1 As String
                    str_rpt_id = rpt.Trim & ",0"
                    str_rpt_hdr = rpt.Trim & ",1"
                    str_rpt_dtl = rpt.Trim & ",2"
                    str_rpt_tbl = rpt.Trim & ",3"
                    For i = 1 To 40000
                        If Not reports_parm(1, i) = "" Then
                            If reports_parm(1, i).Trim = str_rpt_id.Trim Then
                                str_rpt_id = reports_parm(2, i).Trim
                            End If
                            If reports_parm(1, i).Trim = str_rpt_hdr.Trim Then
                                str_rpt_hdr = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_dtl.Trim Then
                                str_rpt_dtl = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_tbl.Trim Then
                                str_rpt_tbl = reports_parm(2, i)
                            End If
                        End If
                    Next
                    strtemp1 = str_rpt_hdr.Substring(0, 1)
                    ' Now open the file csvfile and transfer to the xmloutput file
                    CSVFILE = DataSubdirectory() & "\CSVUpload\" & rpt.Trim & ".csv"

                    Dim strt As String
                    strt = DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & rpt.Trim & ".xml"
                    'First process the header area
                    If Not File.Exists(CSVFILE) Then
                        MsgBox("Pls save the required file and try again....")
                        Exit Function
                    End If
                    If File.Exists(strt) Then
                        File.Delete(strt)
                    End If
                    Dim LineCounter As Integer
                    Directory.CreateDirectory(Directory.GetParent(strt).FullName)
                    fsXML = New FileStream(strt.Trim, FileMode.CreateNew)
                    Dim XmlWriter As New XmlTextWriter(fsXML, Nothing)
                    LineCounter = 1
                    XmlWriter.Indentation = 5
                    XmlWriter.IndentChar = " "c
                    XmlWriter.WriteRaw(LINE1)
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    XmlWriter.WriteRaw(line2.Replace("XXXXXXXXXX", str_rpt_id))
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    str_rpt_hdr = str_rpt_hdr.Substring(1, str_rpt_hdr.Length - 1)
                    str_rpt_hdr = str_rpt_hdr.Substring(0, str_rpt_hdr.Length - 1)
                    strtemp1 = "" : strtemp2 = ""
                    XmlWriter.WriteRaw("<HEADER>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    For i = 0 To str_rpt_hdr.Length - 1
                        strtemp1 = str_rpt_hdr.Substring(i, 1)
                        If Not strtemp1 = "," Then
                            strtemp2 = strtemp2 & strtemp1
                        Else
                            If strtemp2.IndexOf("?") >= 0 Then
                                strtemp2 = strtemp2.Substring(1, strtemp2.Length - 1)
                            End If
                            XmlWriter.WriteRaw("<" & strtemp2.Trim.Replace("?", " ") & ">")
                            ' This is the place to put the substitute values
                            Select Case strtemp2.Trim
                                Case "CALLREPORT_ID"
                                    XmlWriter.WriteRaw(rpt)
                                Case "CALLREPORT_DESC"
                                    Dim rpt_found As Boolean
                                    Dim r As Integer
                                    rpt_found = False
                                    For r = 1 To 40000
                                        If reports_desc(1, r).Trim = rpt.Trim Then
                                            XmlWriter.WriteRaw(reports_desc(2, r).Trim)
                                            rpt_found = True
                                            Exit For
                                        End If
                                    Next r
                                    If Not rpt_found Then
                                        MsgBox("Kindly setup this report in the description section of your ini file...")
                                        XmlWriter.Close()
                                        Exit Function
                                    End If
                                Case "INST_CODE", "BDC_HOTEL_CODE"
                                    XmlWriter.WriteRaw(INST_CODE)
                                Case "INST_NAME", "BDC_HOTEL_NAME"
                                    XmlWriter.WriteRaw(INST_NAME)
                                Case "AS_AT", "FOR_THE_PERIOD_ENDED", "FOR_THE_MONTH_OF", "FOR_THE_MONTH_ENDED", "FOR_THE_MONTH_ENDING", "FOR_MONTH_ENDED"
                                    XmlWriter.WriteRaw(AS_AT)
                                Case Else
                                    If LineCounter = 1 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", ""))
                                    If LineCounter = 2 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", ""))
                                    If LineCounter = 3 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", ""))
                                    If LineCounter = 4 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", ""))
                                    If LineCounter = 5 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", ""))
                                    If LineCounter = 6 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(6).Replace(",", ""))
                                    LineCounter = LineCounter + 1
                            End Select
                            XmlWriter.WriteRaw("</" & strtemp2.Trim.Replace("?", " ") & ">")
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                            strtemp1 = "" : strtemp2 = ""
                        End If
                    Next i
                    XmlWriter.WriteRaw("</HEADER>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'Now let us process the body area
                    XmlWriter.WriteRaw("<BODY>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'now define the details record area....
                    Dim z, word_cnt As Integer
                    Dim tags(3, 40000) As String
                    Dim li_counter As Integer
                    z = 1 'counter for getting the header file parameters
                    li_counter = 1
                    strtemp1 = ""
                    currline = ""
                    For ctr = 0 To str_rpt_dtl.Length - 1
                        currline = str_rpt_dtl.Substring(ctr, 1)
                        If Not currline.Trim = "(" And Not currline.Trim = "," Then
                            strtemp1 = strtemp1 & currline
                        Else
                            tags(1, z) = strtemp1.Replace("(", " ").Trim
                            tags(1, z) = strtemp1.Replace(",", " ").Trim
                            If currline = "(" Then
                                tags(2, z) = " "
                            End If
                            If currline = "," Then
                                tags(2, z) = li_counter.ToString
                                li_counter = li_counter + 1
                            End If
                            strtemp1 = ""
                            z = z + 1
                        End If
                    Next
                    For ctr = 1 To z
                        Debug.WriteLine("INDEX = " & ctr & "  " & tags(1, ctr) & "  " & tags(2, ctr) & "  " & tags(2, ctr))
                    Next
                    chk_cntr = z

                    Dim ll2 As String
                    Dim np As String
                    Dim k As String
                    Dim x As Integer
                    Dim ct2 As Integer
                    Dim str_tbl_tag As String
                    FileOpen(2, CSVFILE, OpenMode.Input)
                    Do While Not EOF(2) 'detail line processing can start anywhere here
                        ll2 = LineInput(2) 'single line reading process
                        ' A single '#' line is a prompt header and is skipped. A '##' line starts
                        ' the summary, and ll2 keeps that line for the code after the loop.
                        If Mid(ll2.Trim, 1, 1) = "#" Then
                            If Mid(ll2.Trim, 1, 2) = "##" Then
                                ' a summary record has been reached
                                Exit Do
                            End If
                            GoTo 8080
                        End If
                        For ct = 1 To chk_cntr
                            jx = 1
                            np = ""
                            Debug.WriteLine(ll2)
                            For ix = 0 To ll2.Length - 1
                                k = ll2.Substring(ix, 1)
                                If Not k = "," Then
                                    np = np & k
                                Else
                                    'assign values to the detail values
                                    x = ix
                                    For ct2 = 1 To chk_cntr
                                        If Not tags(2, ct2) = "" Then
                                            If tags(2, ct2).Trim = jx.ToString.Trim Then
                                                tags(3, ct2) = np
                                            End If
                                        End If
                                    Next
                                    jx = jx + 1
                                    np = ""
                                End If
                            Next ix
                            ' the last field will not be reached by the delimited string so assign the last field value
                            For ct2 = 1 To chk_cntr
                                If Not tags(2, ct2) = "" Then
                                    If tags(2, ct2).Trim = jx.ToString.Trim Then
                                        tags(3, ct2) = ll2.Substring(x + 1, ll2.Length - x - 1)
                                    End If
                                End If
                            Next
                            If tags(2, ct) Is Nothing Then
                                tags(2, ct) = " "
                            End If
                            If Not tags(2, ct) = " " Then
                                If tags(1, ct).IndexOf(")") >= 0 Then
                                    XmlWriter.WriteRaw("<" & tags(1, ct).Replace(")", " ") & ">")
                                    If tags(3, ct) Is Nothing Or tags(3, ct) = "" Then
                                    Else
                                        XmlWriter.WriteRaw(tags(3, ct).Replace("&", "&amp;"))
                                    End If
                                    XmlWriter.WriteRaw("</" & tags(1, ct).Replace(")", " ") & ">")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    If ix_counter >= 0 And Not strtbl(ix_counter) = " " Then
                                        str_tbl_tag = strtbl(ix_counter)
                                        If ix_counter = 0 Then
                                            strtbl(ix_counter) = ""
                                        Else
                                            strtbl(ix_counter) = " "
                                            ix_counter = ix_counter - 1
                                        End If
                                        XmlWriter.WriteRaw(str_tbl_tag)
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    End If
                                Else
                                    XmlWriter.WriteRaw("<" & tags(1, ct) & ">")
                                    XmlWriter.WriteRaw(tags(3, ct).Replace("&", "&amp;"))
                                    XmlWriter.WriteRaw("</" & tags(1, ct) & ">")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                End If
                            Else
                                If Not tags(1, ct) Is Nothing Then
                                    XmlWriter.WriteRaw("<" & tags(1, ct) & ">")
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    If ix_counter = 0 And strtbl(ix_counter) = "" Then
                                        strtbl(ix_counter) = "</" & tags(1, ct) & ">"
                                    Else
                                        ix_counter = ix_counter + 1
                                        strtbl(ix_counter) = "</" & tags(1, ct) & ">"
                                    End If
                                End If
                            End If
                            'check to see if the stack is empty so that we dont pop off everything
                            If ct = chk_cntr - 1 And Not strtbl(ix_counter) = " " Then
                                Do While ix_counter = 0
                                    str_tbl_tag = strtbl(ix_counter)
                                    If ix_counter = 0 Then
                                        strtbl(ix_counter) = ""
                                    Else
                                        strtbl(ix_counter) = " "
                                        ix_counter = ix_counter - 1
                                    End If
                                    XmlWriter.WriteRaw(str_tbl_tag.Replace(")", " "))
                                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    If ix_counter = 0 Then Exit Do
                                Loop
                            End If
                        Next ct
8080:
                    Loop
                    ' a file that ends without a summary record has none to process
                    If Not Mid(Trim(ll2), 1, 2) = "##" Then GoTo 8082
                    ' process the summary records, the values are supplied by the user
8081:
                    ' Drops the two leading '#' and the final character, so "##S(A,B,)," leaves
                    ' "S(A,B,)".
                    ll2 = Mid(ll2.Trim, 3, ll2.Length - 3)
                    Dim sum_tags(30) As String
                    Dim sum_cnt As Integer
                    Dim sum_value As String
                    Dim y As Integer
                    sum_cnt = 0
                    For y = 1 To 30
                        sum_tags(y) = ""
                    Next y
                    ' In the summary spec, a name ended by '(' opens a group whose closing tag
                    ' goes into sum_tags, which has up to 30 slots. A name ended by ',' becomes a
                    ' leaf whose value is asked for in an InputBox titled with the report id. The
                    ' characters ')', '#', '(' and '?' are removed from names. "S(A,B,)" writes
                    ' <S>, asks for A and B, and closes </S> after the line.
                    For i = 0 To ll2.Length - 1
                        strtemp1 = ll2.Substring(i, 1)
                        If Not strtemp1 = "," And Not strtemp1 = "(" Then
                            strtemp2 = strtemp2 & strtemp1
                        Else
                            If strtemp1 = "(" Then
                                strtemp2 = strtemp2.Replace(")", "")
                                strtemp2 = strtemp2.Replace("#", "")
                                strtemp2 = strtemp2.Replace("(", "")
                                strtemp2 = strtemp2.Replace("?", "")
                                XmlWriter.WriteRaw("<" & strtemp2.Trim.Replace("?", " ") & ">")
                                XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                sum_cnt = sum_cnt + 1
                                sum_tags(sum_cnt) = "</" & strtemp2.Trim.Replace("?", " ") & ">"
                                strtemp2 = ""
                            End If
                            If strtemp1 = "," Then
                                strtemp2 = strtemp2.Replace(")", "")
                                strtemp2 = strtemp2.Replace("#", "")
                                strtemp2 = strtemp2.Replace("(", "")
                                strtemp2 = strtemp2.Replace("?", "")
                                XmlWriter.WriteRaw("<" & strtemp2.Trim.Replace("?", " ") & ">")
                                ' InputBox returns an empty string when the user cancels, so the
                                ' element is then written empty.
                                sum_value = InputBox("Please supply the value of " & strtemp2, str_rpt_id, "", -1, -1)
                                XmlWriter.WriteRaw(sum_value)
                                XmlWriter.WriteRaw("</" & strtemp2.Trim.Replace("?", " ") & ">")
                                XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                strtemp1 = ""
                                strtemp2 = ""
                            End If
                        End If
                    Next i
                    ' Groups are closed in reverse order of opening, after every leaf of the line
                    ' has been written.
                    If sum_cnt > 0 Then
                        For i = sum_cnt To 1 Step -1
                            If Not sum_tags(i) = "" Then
                                XmlWriter.WriteRaw(sum_tags(i))
                                XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                            End If
                            If i = 1 Then Exit For
                        Next i
                    End If
                    ' Every line after the first summary line must also start with '##', and each
                    ' is handled by jumping back to the summary parser. Any other line stops the
                    ' conversion with the writer closed.
                    Do While Not EOF(2)
                        ll2 = LineInput(2)
                        If Not Mid(ll2.Trim, 1, 2) = "##" Then
                            MsgBox("Unexpected Data in input file, a summary field expected but not found....")
                            FileClose(2)
                            XmlWriter.Close()
                            Exit Function
                        End If
                        GoTo 8081
                    Loop
8082:
                    FileClose(2)
                    XmlWriter.WriteRaw("</BODY>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'Now process the footer file if present
                    If str_rpt_tbl = "NIL" Then
                        GoTo end_of_report3
                    End If
                    'the footer folder sits one level above the folder of the executing assembly
                    Dim footer_dir As String
                    footer_dir = Application.StartupPath
                    footer_dir = footer_dir.Substring(0, footer_dir.LastIndexOf(IO.Path.DirectorySeparatorChar))
                    footer_dir = footer_dir & "\Footer"
                    If File.Exists(footer_dir & "\" & str_rpt_tbl) Then
                        Dim sr As StreamReader = System.IO.File.OpenText(footer_dir & "\" & str_rpt_tbl)
                        Dim str1 As String = sr.ReadToEnd()
                        XmlWriter.WriteRaw(str1)
                    Else
                        MsgBox("Missing Footer file, pls specify a valid file in report configuration settion....")
                        Try
                            File.Delete(CSVFILE)
                        Catch
                            MsgBox("Error deleting unconculded file...")
                        End Try
                        XmlWriter.Close()
                        Exit Function
                    End If

end_of_report3:
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    XmlWriter.WriteRaw("</CALLREPORT>")
                    XmlWriter.Close()

                    fsXML.Close()
                    MsgBox("Report successfully converted.....")
                ' Type4 (row-major): each CSV line holds one value per ROWMAJOR row, and the
                ' detail spec is rendered once for every row z. Column 1 gives ROWMAJOR_ROWID(z),
                ' column 2 gives ROWMAJOR_ROWDESC(z) and column 3 gives the z-th value on the
                ' line.
                Case "Type4"
                    'Attempt to open the required file for conversion
                    If M_RPTSET_NOOFROWMAJOR <= 0 Or IsNothing(M_RPTSET_NOOFROWMAJOR) Then
                        ' Reached when the row count, loaded from efass_rptset.noofrowmajor by
                        ' ResetGlobalVariables, is zero or less; the conversion stops before any
                        ' file is created.
                        MsgBox(" One of the required variable is not set, pls contact your system administrator...")
                        Exit Function
                    End If
                    Dim strtbl(40000) As String
                    Dim ix_counter As Integer
                    Dim str As String
                    Dim str2 As String
                    Dim strHdr, strDtl, strFtr As String
                    Dim ct, ix As Integer
                    Dim CSVFILE, strt As String
                    Dim fsXML As FileStream
                    Dim lcounter, chk_cntr As Integer
                    Dim str_rpt_tbl As String
                    Dim tb_cntr, ctr, ix_loop, jx, li_cntr As Integer
                    'Load the parameters .. fixed
                    ix_counter = 0
                    Dim i As Integer
                    Dim str_rpt_id, str_rpt_hdr, str_rpt_dtl As String
                    Dim strval, delimstr, currline, outputstr, input_cntl1 As String
                    str_rpt_id = rpt.Trim & ",0"
                    str_rpt_hdr = rpt.Trim & ",1"
                    str_rpt_dtl = rpt.Trim & ",2"
                    str_rpt_tbl = rpt.Trim & ",3"
                    For i = 1 To 40000
                        If Not reports_parm(1, i) = "" Then
                            If reports_parm(1, i).Trim = str_rpt_id.Trim Then
                                str_rpt_id = reports_parm(2, i).Trim
                            End If
                            If reports_parm(1, i).Trim = str_rpt_hdr.Trim Then
                                str_rpt_hdr = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_dtl.Trim Then
                                str_rpt_dtl = reports_parm(2, i)
                            End If
                            If reports_parm(1, i).Trim = str_rpt_tbl.Trim Then
                                str_rpt_tbl = reports_parm(2, i)
                            End If
                        End If
                    Next
                    strtemp1 = str_rpt_hdr.Substring(0, 1)
                    ' Now open the file csvfile and transfer to the xmloutput file
                    CSVFILE = DataSubdirectory() & "\CSVUpload\" & rpt.Trim & ".csv"
                    strt = DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & rpt.Trim & ".xml"

                    'First process the header area
                    If Not File.Exists(CSVFILE) Then
                        MsgBox("Pls save the required file and try again....")
                        Exit Function
                    End If
                    Dim LineCounter As Integer
                    If File.Exists(strt) Then
                        File.Delete(strt)
                    End If
                    Directory.CreateDirectory(Directory.GetParent(strt).FullName)
                    fsXML = New FileStream(strt.Trim, FileMode.CreateNew)
                    Dim XmlWriter As New XmlTextWriter(fsXML, Nothing)
                    LineCounter = 1
                    XmlWriter.Indentation = 5
                    XmlWriter.IndentChar = " "c
                    XmlWriter.WriteRaw(LINE1)
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    XmlWriter.WriteRaw(line2.Replace("XXXXXXXXXX", str_rpt_id))
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    str_rpt_hdr = str_rpt_hdr.Substring(1, str_rpt_hdr.Length - 1)
                    str_rpt_hdr = str_rpt_hdr.Substring(0, str_rpt_hdr.Length - 1)
                    strtemp1 = "" : strtemp2 = ""
                    XmlWriter.WriteRaw("<HEADER>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    For i = 0 To str_rpt_hdr.Length - 1
                        strtemp1 = str_rpt_hdr.Substring(i, 1)
                        If Not strtemp1 = "," Then
                            strtemp2 = strtemp2 & strtemp1
                        Else
                            If strtemp2.IndexOf("?") >= 0 Then
                                strtemp2 = strtemp2.Substring(1, strtemp2.Length - 1)
                            End If
                            XmlWriter.WriteRaw("<" & strtemp2.Trim.Replace("?", " ") & ">")
                            ' This is the place to put the substitute values
                            Select Case strtemp2.Trim
                                Case "CALLREPORT_ID"
                                    XmlWriter.WriteRaw(rpt)
                                Case "CALLREPORT_DESC"
                                    Dim rpt_found As Boolean
                                    Dim r As Integer
                                    rpt_found = False
                                    For r = 1 To 40000
                                        If reports_desc(1, r).Trim = rpt.Trim Then
                                            XmlWriter.WriteRaw(reports_desc(2, r).Trim)
                                            rpt_found = True
                                            Exit For
                                        End If
                                    Next r
                                    If Not rpt_found Then
                                        MsgBox("Kindly setup this report in the description section of your ini file...")
                                        XmlWriter.Close()
                                        Exit Function
                                    End If
                                Case "INST_CODE", "BDC_HOTEL_CODE"
                                    XmlWriter.WriteRaw(INST_CODE)
                                Case "INST_NAME", "BDC_HOTEL_NAME"
                                    XmlWriter.WriteRaw(INST_NAME)
                                Case "AS_AT", "FOR_THE_PERIOD_ENDED", "FOR_THE_MONTH_OF", "FOR_THE_MONTH_ENDED", "FOR_THE_MONTH_ENDING", "FOR_MONTH_ENDED"
                                    XmlWriter.WriteRaw(AS_AT)
                                Case Else
                                    If LineCounter = 1 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", ""))
                                    If LineCounter = 2 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", ""))
                                    If LineCounter = 3 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", ""))
                                    If LineCounter = 4 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", ""))
                                    If LineCounter = 5 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", ""))
                                    If LineCounter = 6 Then XmlWriter.WriteRaw(FIELDMAPPINGS_DEFAULTTEXT(6).Replace(",", ""))
                                    LineCounter = LineCounter + 1
                            End Select

                            XmlWriter.WriteRaw("</" & strtemp2.Trim.Replace("?", " ") & ">")
                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                            strtemp1 = "" : strtemp2 = ""
                        End If
                    Next i
                    XmlWriter.WriteRaw("</HEADER>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'Now let us process the body area
                    XmlWriter.WriteRaw("<BODY>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                    'process the detail line 

                    ix_loop = 1 'counter for getting the header file parameters
                    Dim tags(3, 40000) As String
                    tb_cntr = 1 ' define and initialise a table counter for detail purposes
                    strtemp1 = ""
                    Dim li_counter_disp As Integer
                    Dim strTemp As String
                    strTemp = ""
                    ' Same tokenising as Type3: each ',' assigns column numbers 1, 2, 3 in order,
                    ' and each '(' opens a group.
                    For ctr = 0 To str_rpt_dtl.Length - 1
                        strTemp = str_rpt_dtl.Substring(ctr, 1)
                        If Not strTemp.Trim = "(" And Not strTemp.Trim = "," Then
                            strtemp1 = strtemp1 & strTemp
                        Else
                            tags(1, ix_loop) = strtemp1.Replace("(", " ").Trim
                            tags(1, ix_loop) = strtemp1.Replace(",", " ").Trim
                            If strTemp = "(" Then
                                tags(2, ix_loop) = " "
                            End If
                            If strTemp = "," Then
                                tags(2, ix_loop) = tb_cntr.ToString()
                                tb_cntr = tb_cntr + 1
                            End If
                            strtemp1 = ""
                            ix_loop = ix_loop + 1
                        End If

                    Next
                    For ctr = 1 To ix_loop
                        Debug.WriteLine("INDEX = " & ctr & "  " & tags(1, ctr) & "  " & tags(2, ctr) & "  " & tags(2, ctr))
                    Next
                    chk_cntr = ix_loop
                    Dim ll2 As String
                    Dim kk2 As String
                    Dim np As String
                    Dim k As String
                    Dim z As Integer
                    Dim str_tbl_tag As String
                    Dim rec_cnt, strt_pos, end_pos As Integer
                    Dim Value As String
                    FileOpen(2, CSVFILE, OpenMode.Input)
                    Do While Not EOF(2) 'detail line processing can start anywhere here
                        ll2 = LineInput(2) 'single line reading process
                        rec_cnt = 0 ' initialise the counter which controls the header file record
                        strt_pos = 0 : end_pos = 0
                        ' Set the main loop start count for the rowmajor type report using table records
                        For z = 1 To M_RPTSET_NOOFROWMAJOR 'M_RPTSET_NOOFROWMAJOR set at RESET GLOBAL VARIABLES
                            Value = " "
                            ' Takes the next field off the front of the line, appending a comma
                            ' first so the last field has one too. "10,20,30" yields 10, then 20,
                            ' then 30. Once the fields run out, each extra pass adds another comma
                            ' and yields an empty value.
                            ll2 = ll2.Trim & ","
                            For i = 0 To ll2.Length - 1
                                k = ll2.Substring(i, 1)
                                If Not k = "," Then
                                    np = np & k
                                Else
                                    rec_cnt = rec_cnt + 1
                                    strt_pos = end_pos
                                    end_pos = i
                                    ' the end of the first field of the rowmajor structure has been reached
                                    Value = ll2.Trim.Substring(0, end_pos)
                                    ll2 = ll2.Trim.Substring(end_pos + 1, ll2.Length - end_pos - 1)
                                    Exit For
                                End If
                            Next
                            For ct = 1 To chk_cntr
                                jx = 1
                                np = ""
                                Debug.WriteLine(ll2)
                                If tags(2, ct) Is Nothing Then
                                    tags(2, ct) = " "
                                End If
                                If Not tags(2, ct) = " " Then
                                    'assign values to the detail values
                                    If CDbl(tags(2, ct)) = 1 Then
                                        ' The column number picks the value: 1 gives the row id, 2
                                        ' the row description and 3 the value taken from the line.
                                        tags(3, ct) = CStr(ROWMAJOR_ROWID(z))
                                    End If
                                    If CDbl(tags(2, ct)) = 2 Then
                                        tags(3, ct) = ROWMAJOR_ROWDESC(z)
                                    End If
                                    If CDbl(tags(2, ct)) = 3 Then
                                        tags(3, ct) = Value
                                    End If
                                    If tags(1, ct).IndexOf(")") >= 0 Then  'place a check here which processes the (2) positional values in correct format
                                        XmlWriter.WriteRaw("<" & tags(1, ct).Replace(")", " ") & ">")
                                        If tags(3, ct) Is Nothing Or tags(3, ct) = "" Then
                                        Else
                                            XmlWriter.WriteRaw(tags(3, ct).Replace("&", "&amp;"))
                                        End If
                                        XmlWriter.WriteRaw("</" & tags(1, ct).Replace(")", " ") & ">")
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                        If ix_counter >= 0 And Not strtbl(ix_counter) = " " Then
                                            str_tbl_tag = strtbl(ix_counter)
                                            If ix_counter = 0 Then
                                                strtbl(ix_counter) = ""
                                            Else
                                                strtbl(ix_counter) = " "
                                                ix_counter = ix_counter - 1
                                            End If
                                            XmlWriter.WriteRaw(str_tbl_tag)
                                            XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                        End If
                                    Else
                                        XmlWriter.WriteRaw("<" & tags(1, ct) & ">")
                                        XmlWriter.WriteRaw(tags(3, ct).Replace("&", "&amp;"))
                                        XmlWriter.WriteRaw("</" & tags(1, ct) & ">")
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                    End If
                                Else ' This is the part of code that handle the formatting in the xml
                                    If Not tags(1, ct) Is Nothing Then
                                        XmlWriter.WriteRaw("<" & tags(1, ct) & ">")
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                        If ix_counter = 0 And strtbl(ix_counter) = "" Then
                                            strtbl(ix_counter) = "</" & tags(1, ct) & ">"
                                        Else
                                            ix_counter = ix_counter + 1
                                            strtbl(ix_counter) = "</" & tags(1, ct) & ">"
                                        End If
                                    End If

                                End If
                                ' Closes a single outer group at the last tag in the same way as
                                ' the other types, here once per row-major row.
                                If ct = chk_cntr - 1 And Not strtbl(ix_counter) = " " Then
                                    Do While ix_counter = 0
                                        str_tbl_tag = strtbl(ix_counter)
                                        If ix_counter = 0 Then
                                            strtbl(ix_counter) = ""
                                        Else
                                            strtbl(ix_counter) = " "
                                            ix_counter = ix_counter - 1
                                        End If
                                        XmlWriter.WriteRaw(str_tbl_tag.Replace(")", " "))
                                        XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text
                                        If ix_counter = 0 Then Exit Do
                                    Loop
                                End If
                            Next ct
                        Next z
100:
                    Loop
                    FileClose(2)
                    XmlWriter.WriteRaw("</BODY>")
                    XmlWriter.WriteRaw(vbCrLf) ' always supply the vbcrlf char when writing large text

                    'Now process the footer file if present
                    If str_rpt_tbl = "NIL" Then
                        GoTo end_of_report4
                    End If
                    'the footer folder sits one level above the folder of the executing assembly
                    Dim footer_dir As String
                    footer_dir = Application.StartupPath
                    footer_dir = footer_dir.Substring(0, footer_dir.LastIndexOf(IO.Path.DirectorySeparatorChar))
                    footer_dir = footer_dir & "\Footer"
                    If File.Exists(footer_dir & "\" & str_rpt_tbl) Then
                        Dim sr As StreamReader = System.IO.File.OpenText(footer_dir & "\" & str_rpt_tbl)
                        Dim str1 As String = sr.ReadToEnd()
                        XmlWriter.WriteRaw(str1)
                    Else
                        MsgBox("Missing Footer file, pls specify a valid file in report configuration settion....")
                        Try
                            File.Delete(CSVFILE)
                        Catch
                            MsgBox("Error deleting unconculded file...")
                        End Try
                        XmlWriter.Close()
                        Exit Function
                    End If
end_of_report4:
                    ' after the footer the end of the current report is marked
                    XmlWriter.WriteRaw("</CALLREPORT>")
                    XmlWriter.Close()
                    fsXML.Close()
                    MsgBox("Report successfully converted.....")
                Case Else
                    MsgBox("Unknown report type, report cannot be converted....")
            End Select
        Catch ex As Exception
            ' Any exception is shown, and file number 2 is closed so a later conversion can open
            ' it again.
            MessageBox.Show(ex.Message)
            FileClose(2)
        End Try
    End Function
    ''' <summary>
    ''' Writes one breakdown section to the shared writer sW: a '#' prompt line built from the first
    ''' row's cbncode and total, then one CSV line per row. cur_no_of_breakdown counts the sections:
    ''' ResetGlobalVariables starts it at 1, and each call adds one before the check at the end.
    ''' With three breakdowns the calls take it to 2, 3 and 4, so the third call resets it and calls
    ''' closefile.
    ''' </summary>
    Function GenerateBreakDowns(ByVal rpt As String, ByVal datatable2 As DataTable, ByVal no_of_breakdown As Integer, ByVal fldVal As String)
        Dim cbncode As String
        Dim itemvalue, cbn_old_cd, itemdesc As String
        Dim retval As String
        Dim x As Integer

        ' A count of zero or less exits before anything is written or counted.
        If Val(no_of_breakdown) < 1 Then Exit Function
        cur_no_of_breakdown = cur_no_of_breakdown + 1
        If datatable2.Rows.Count > 0 Then
            ' The prompt values are fixed for breakdowns: the item code, an empty second value,
            ' and the total as a whole number (12345.6 becomes 12346). The table must therefore
            ' have cbncode and total columns.
            FIELDMAPPINGS_DEFAULTTEXT(1) = datatable2.Rows(0)("cbncode")
            FIELDMAPPINGS_DEFAULTTEXT(2) = ""
            FIELDMAPPINGS_DEFAULTTEXT(3) = Format(Val(datatable2.Rows(0)("total")), "###############0")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 1 Then
            retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 2 Then
            retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 3 Then
            retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 4 Then
            retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 5 Then
            retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 6 Then
            retval = "#" & FIELDMAPPINGS_DEFAULTTEXT(1).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(2).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(3).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(4).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(5).Replace(",", "") & "," & FIELDMAPPINGS_DEFAULTTEXT(6).Replace(",", "")
        End If
        sW.WriteLine(retval & ",")
        ' Same row walk as saveAsCSV: it stops at the first DBNull in column 0 or past the last
        ' row.
        For i = 0 To 10000000
            Try
                If IsDBNull(datatable2.Rows(i)(0)) Then
                    Exit For
                End If
            Catch
                Exit For
            End Try
            retval = ""
            itemvalue = ""
            ' Unlike saveAsCSV, this uses the row's first column as the code passed to
            ' getSignedValue.
            cbn_old_cd = datatable2.Rows(i)(0)
            ' Numeric fields before the last are formatted as in saveAsCSV, while date and other
            ' fields there are written as read; only the last field gets the date reformatting.
            For j = 1 To (M_RPTSET_NOOFDETAILS - 1)
                If Not IsDBNull(datatable2.Rows(i)(j - 1)) Then
                    If get_datatype(Trim(rpt), j) = "N" Then
                        itemvalue = datatable2.Rows(i)(j - 1)
                        'insert into consistent format
                        Try
                            If get_decimalpos(Trim(rpt), j) = 0 Then
                                itemvalue = Format(getSignedValue(Trim(rpt), cbn_old_cd, Val(itemvalue)), "###############0")
                            End If
                            If get_decimalpos(Trim(rpt), j) = 2 Then
                                itemvalue = Format(getSignedValue(Trim(rpt), cbn_old_cd, Val(itemvalue)), "###################0.00")
                            End If
                        Catch ex As Exception
                            MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & itemvalue)
                        End Try
                    Else
                        itemvalue = datatable2.Rows(i)(j - 1)
                    End If
                Else
                    itemvalue = " "
                End If
                itemvalue = itemvalue.Replace(",", "")
                retval = retval & itemvalue & ","
            Next
            If Not IsDBNull(datatable2.Rows(i)(M_RPTSET_NOOFDETAILS - 1)) Then
                itemvalue = datatable2.Rows(i)(M_RPTSET_NOOFDETAILS - 1)

                ' j equals M_RPTSET_NOOFDETAILS after the loop, so these lookups use the last
                ' field's position.
                If get_datatype(Trim(rpt), j) = "D" Then
                    'insert into consistent format
                    If IsDate(itemvalue) Then
                        Try
                            itemvalue = Format(Convert.ToDateTime(itemvalue, New System.Globalization.CultureInfo("en-GB")), "dd-MM-yyyy")
                        Catch ex As Exception
                            MsgBox("Error found during conversion of date (" & itemvalue & " ) to dd-mm-yyyy format..." & ex.Message)
                        End Try
                    Else
                        MsgBox("Invalid date found in date field " & itemvalue & " at pos " & j.ToString)
                    End If
                End If
                If get_datatype(Trim(rpt), j) = "N" Then
                    'insert into consistent format
                    Try
                        If get_decimalpos(Trim(rpt), j) = 0 Then
                            itemvalue = Format(getSignedValue(rpt, cbn_old_cd, Val(itemvalue)), "###############0")
                        End If
                        If get_decimalpos(Trim(rpt), j) = 2 Then
                            itemvalue = Format(getSignedValue(rpt, cbn_old_cd, Val(itemvalue)), "###################0.00")
                        End If
                    Catch ex As Exception
                        MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & itemvalue)
                    End Try

                End If
            Else
                itemvalue = " "
            End If
            itemvalue = itemvalue.Replace(",", "")
            retval = retval & itemvalue
            sW.WriteLine(retval)
        Next
        MsgBox(" Saved......")
        ' Once every breakdown section has been written, the counter returns to 1 and the output
        ' is closed; LoadFromDB calls closefile again after its loop.
        If cur_no_of_breakdown > no_of_breakdown Then
            MsgBox("Breakdown completed proceed with conversion...")
            cur_no_of_breakdown = 1
            closefile()
        End If
    End Function
    ''' <summary>
    ''' Finds the item codes that get breakdown sections. The report code is mapped to its summary
    ''' table and a fixed item code, and that item's amount becomes totalAmt. Item codes whose
    ''' amount lies strictly between ten percent of the total and the total itself are copied into
    ''' fldAray from index 0, leaving out that item and '21960'. Returns how many were copied.
    ''' </summary>
    Function getNoOfBreakdowns(ByVal RPT As String, ByRef fldAray() As String, ByRef totalAmt As Double) As Integer
        Dim cmdRsA As OleDbCommand
        Dim thresAmount As String
        Dim noOfRecs As Integer = 0
        Dim cmdRs As New OleDbCommand
        With cmdRs
            .Connection = New OleDbConnection(global_cnn_str)
            .CommandTimeout = 1000
            .Connection.Open()
        End With
        Dim rd As OleDbDataReader
        Dim glno As String
        ' Only the four breakdown codes are mapped; RPT then names the table queried below.
        Select Case RPT
            Case "MBR321"
                RPT = "MBR320"
                glno = "22900"
            Case "MBR311"
                RPT = "MBR310"
                glno = "11299"
            Case "DBR321"
                RPT = "DBR320"
                glno = "22900"
            Case "DBR311"
                RPT = "DBR310"
                glno = "11299"
        End Select
        With cmdRs
            .CommandText = "Select amount from " & RPT & " where item_code = '" & glno & "'"
            ' When no row matches, the result is Nothing, which converts to 0. Both queries below
            ' then ask for an amount above and below 0 at once, and no codes are returned.
            totalAmt = .ExecuteScalar
            thresAmount = totalAmt * 0.1
            ' The bounds flip for a negative total: a total of 1000 selects amounts in (100,
            ' 1000), and a total of -1000 selects amounts in (-1000, -100).
            If totalAmt < 0 Then
                .CommandText = "Select item_code from " & RPT & " where item_code <> '21960' and item_code <> '" & glno & "' and amount < " & thresAmount & " and amount > " & totalAmt
            Else
                .CommandText = "Select item_code from " & RPT & " where item_code <> '21960' and item_code <> '" & glno & "' and amount > " & thresAmount & " and amount < " & totalAmt
            End If

            rd = .ExecuteReader
            If rd.HasRows Then
                While rd.Read
                    ' fldAray must have room for every returned code; LoadFromDB passes an array
                    ' with 21 slots.
                    fldAray(noOfRecs) = rd("item_code")
                    noOfRecs = noOfRecs + 1
                End While
            End If
        End With
        Return noOfRecs
    End Function
    ''' <summary>
    ''' Appends the first column of every row returned by sqlStr to the combo box's items, after any
    ''' items already there. Any exception is caught without a message, keeping the items added up
    ''' to that point.
    ''' </summary>
    Function LoadCombo(ByRef listCtl As ComboBox, ByVal sqlStr As String)
        Dim rd As OleDbDataReader
        Try
            Dim cmd As New OleDbCommand
            With cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()
                .CommandText = sqlStr
                rd = .ExecuteReader
            End With
            If rd.HasRows Then
                While rd.Read
                    listCtl.Items.Add(rd(0))
                End While
            End If
            cmd.Connection.Close()
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds destTable: all its rows are deleted, then two ODBC queries run against the library
    ''' given by glib. The first selects current accounts with a negative balance or limit, and the
    ''' second selects loan deals joined to their account records. Each returned row is inserted
    ''' into destTable. Errors are shown in a message box, and rows inserted before an error stay in
    ''' the table.
    ''' </summary>
    Function PopulateProvisions(ByVal destTable As String, ByVal glib As String)
        Try
            Dim scab, scan, scas, sals As String

            Dim strsql As String
            Dim cmd As OleDbCommand

            cmd = New OleDbCommand
            With cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 10000
                .Connection.Open()
                ' Clearing comes first, so every run leaves only the rows of this run.
                .CommandText = "Delete from " & destTable
                .ExecuteNonQuery()
            End With

            For j As Integer = 1 To 2
                Dim ocmd As OdbcCommand
                Dim rd As OdbcDataReader
                Dim ird As OleDbDataReader
                ocmd = New OdbcCommand
                With ocmd
                    .Connection = New OdbcConnection(global_odbc_str)
                    .CommandTimeout = 10000
                    .Connection.Open()
                End With
                ' Both queries return their columns in the same order, so one insert builder
                ' serves both. The first gives a fixed 'OD' in column 4 and an empty column 7,
                ' while the second takes those two from v5dlp and otsdte. Each query divides the
                ' raw amount and balance by 100.
                If j = 1 Then
                    strsql = "SELECT scab,scan,scas,scshn,'OD',scodl/100 as amt, scbal/100 as bal, '',scled " & _
                        "FROM %db%.scpf WHERE scact='CA' and (scbal < -0 or scodl < -0) and scan not like '012%'"
                Else
                    strsql = "SELECT scab,scan,scas,scshn,v5dlp,otdla2/100 as amt, scbal/100 as bal,otsdte,v5mdt " & _
                        "FROM %db%.scpf,%db%.v5pf,%db%.otpf " & _
                        "WHERE scab=v5abd and scan=v5and and scas=v5asd and v5tdt='L' AND otdlr=v5dlr and otbrnm=v5brnm and otdlp=v5dlp and scbal < 0 "
                End If
                With ocmd
                    ' processSQLString receives the query with its %db% markers and glib, and its
                    ' result is what gets executed.
                    strsql = processSQLString(strsql, glib)
                    .CommandText = strsql
                    rd = .ExecuteReader()
                End With
                If rd.HasRows Then
                    While rd.Read
                        scab = rd!scan
                        scan = "0000"
                        scas = ""
                        ' Values are positional and must follow the order of the column list flds
                        ' below. Columns 0 and 3 have single quotes removed before they are placed
                        ' inside quoted literals.
                        sals = "'" & scan & "',"
                        sals = sals & "'" & rd.GetString(0).Replace("'", "") & "',"
                        sals = sals & "'" & rd.GetString(3).Replace("'", "") & "',"
                        sals = sals & "'" & rd.GetString(4) & "',"
                        sals = sals & "'" & scas & "',"
                        sals = sals & "'" & rd.GetDecimal(5) & "',"
                        sals = sals & "'" & rd.GetDecimal(6) & "',"
                        sals &= "'" & rd.Item(7) & "',"
                        sals &= "'" & rd.Item(8) & "',"

                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "Safe Risk" & "',"
                        sals = sals & "'" & "NO" & "',"
                        sals = sals & "'" & "NIL" & "',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "DL',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"

                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "Others',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & "NA',"
                        sals = sals & "'" & rd.GetString(1) & "'"

                        Dim flds As String = "10003,10001,10002" & _
                        ",30001,30002,30003,30004,30005" & _
                        ",30006,30007,30008,30009,30010" & _
                        ",30011,30012,30014,30015,30016" & _
                        ",30017,30018,30019,30020,30021" & _
                        ",30022,30023,30024,30025,30026" & _
                        ",30027,30028,30029,30030,30031"

                        ' One INSERT per source row, through the OLE DB command opened at the
                        ' start.
                        strsql = "Insert into " & destTable & " (" & flds & ") values(" & sals & ")"
                        With cmd
                            .CommandText = strsql
                            .ExecuteNonQuery()
                        End With
                    End While
                End If
                ' The reader and the ODBC connection are closed at the end of each of the two
                ' passes, and a new connection is opened for the next.
                rd.Close()
                ocmd.Connection.Close()
            Next
            cmd.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Classifies an exposure and turns reqd, passed by reference, into the provision required for
    ''' it. A zero or negative reqd gives P with a provision of 0, and an expiry still after cuRdate
    ''' gives P at 3 percent. Otherwise the days since the later of expDate and lastCreditDate
    ''' decide: 0 to 90 days gives P at 3 percent, 91 to 180 S at 10 percent and 181 to 365 D at 50
    ''' percent. Anything else gives L, with reqd left whole.
    ''' </summary>
    Function ClassifyAccounts(ByVal cuRdate As Date, ByVal expDate As Date, ByVal lastCreditDate As Date, ByRef reqd As Double) As String
        Dim classify As String
        If reqd <= 0 Then
            classify = "P"
            reqd = 0.0
        Else
            If DateTime.Compare(expDate, cuRdate) > 0 Then
                classify = "P"
                reqd = reqd * 0.03
            Else
                Dim dt As TimeSpan
                Dim noOfDays As Integer
                ' The later of the two dates is the reference, so a credit after expiry shortens
                ' the overdue period. With expiry 300 days and the last credit 200 days before
                ' cuRdate, 200 days count, giving D, and a reqd of 8000 becomes 4000.
                If (DateTime.Compare(expDate, lastCreditDate) > 0) Then
                    dt = cuRdate.Subtract(expDate)
                Else
                    dt = cuRdate.Subtract(lastCreditDate)
                End If
                ' A reference date after cuRdate gives negative days, which fall into no range and
                ' end as L.
                noOfDays = dt.Days
                If noOfDays >= 0 And noOfDays <= 90 Then
                    classify = "P"
                    reqd = reqd * 0.03
                ElseIf noOfDays >= 91 And noOfDays <= 180 Then
                    classify = "S"
                    reqd = reqd * 0.1
                ElseIf noOfDays >= 181 And noOfDays <= 365 Then
                    classify = "D"
                    reqd = reqd * 0.5
                Else
                    ' L has no multiplier, so the full reqd is required.
                    classify = "L"
                End If

            End If
        End If
        Return classify
    End Function
    ''' <summary>
    ''' Returns the classification already stored for this account in tblMonthlyProvisions, matched
    ''' on scan alone, and scales reqd, passed by reference, by that class's rate.
    ''' </summary>
    Function ClassifyLoanAccount(ByVal scab As String, ByVal scan As String, ByVal scas As String, ByRef reqd As Double) As String
        Dim classify As String
        Dim cnt As OdbcConnection = New OdbcConnection(global_sql_str)
        Dim cmd As OdbcCommand
        Dim strsql As String

        strsql = "select Classification from tblMonthlyProvisions where scan = ?"
        cmd = New OdbcCommand(strsql, cnt)
        ' The ODBC ? placeholder is bound by position, so this one parameter fills the only
        ' marker.
        cmd.Parameters.Add("@scan", OdbcType.VarChar).Value = scan & ""
        cmd.CommandTimeout = 1000000
        cnt.Open()
        classify = cmd.ExecuteScalar()
        ' When no row matches, the result is Nothing, which compares equal to "" in Visual Basic,
        ' so an account without a stored class is treated as P.
        If classify = "" Then
            classify = "P"
        End If
        ' P, S and D take 3, 10 and 50 percent; L or any other class leaves reqd unchanged.
        Select Case classify
            Case "P"
                reqd = reqd * 0.03
            Case "S"
                reqd = reqd * 0.1
            Case "D"
                reqd = reqd * 0.5
        End Select
        Return classify

    End Function
    ''' <summary>
    ''' Converts a 7-digit date of the form CYYMMDD, where C is added to 19 to give the century:
    ''' 1YYMMDD becomes 20YY-MM-DD and 0YYMMDD becomes 19YY-MM-DD. The values 0 and 9999999 and an
    ''' empty string mean no date, and they return the caller's fallback unchanged.
    ''' </summary>
    Function toDate(ByVal oDate As String, ByVal Dateifnull As Object)
        oDate = oDate.Trim
        If oDate = "0" Or oDate = "" Or oDate = "9999999" Then
            Return Dateifnull
        End If

        Dim rdate, dd, mm, yy As String
        ' Shorter values are padded with leading zeros to 7 digits, so a 6-digit YYMMDD reads as
        ' century 19.
        If oDate.Length < 7 Then oDate = oDate.PadLeft(7, "0"c)
        yy = (19 + Val(oDate.Substring(0, 1))).ToString.Trim & oDate.Substring(1, 2)
        mm = oDate.Substring(3, 2)
        dd = oDate.Substring(5, 2)
        rdate = yy & "-" & mm & "-" & dd
        Return Convert.ToDateTime(rdate)

    End Function
    ''' <summary>
    ''' Returns the sapod of the first row of a query that selects the account's rows with a
    ''' positive saama, ordered by sapod descending. When there is no row, defDate is converted to a
    ''' date instead.
    ''' </summary>
    Function getlastCreditDate(ByVal scab As String, _
     ByVal scan As String, _
     ByVal scas As String, _
     ByVal glib As String, _
     ByVal defDate As String) As Date
        Dim lc As Date
        Dim ocnn As OdbcConnection = New OdbcConnection(global_odbc_str)
        Dim ocmd As OdbcCommand
        Dim strsql As String

        Dim dd, mm, rdate, SAPOD As String
        Dim oDate As Double
        Dim ord As OdbcDataReader
        ' The three ? markers are filled in order by the parameters added below, and
        ' processSQLString is applied with glib before the command is built.
        strsql = "select sapod from %db%.sapf " & _
                 "where saama > 0 and saab = ?" & _
                 " and saan = ?" & _
                " and saas = ?" & _
                " order by sapod desc"
        strsql = processSQLString(strsql, glib)
        ocmd = New OdbcCommand(strsql, ocnn)
        ocmd.Parameters.Add("@saab", OdbcType.VarChar).Value = scab & ""
        ocmd.Parameters.Add("@saan", OdbcType.VarChar).Value = scan & ""
        ocmd.Parameters.Add("@saas", OdbcType.VarChar).Value = scas & ""
        ocnn.Open()
        ocmd.CommandTimeout = 1000000
        ord = ocmd.ExecuteReader
        If ord.HasRows Then
            ord.Read()
            SAPOD = ord.GetString(0)
            ' Uses the same CYYMMDD decoding as toDate but without padding, so SAPOD must have at
            ' least 7 characters.
            oDate = (19 + Val(SAPOD.Substring(0, 1)))
            rdate = oDate.ToString.Trim & SAPOD.Substring(1, 2)
            mm = SAPOD.Substring(3, 2)
            dd = SAPOD.Substring(5, 2)
            rdate = rdate & "-" & mm & "-" & dd
            lc = Convert.ToDateTime(rdate)
        Else
            lc = Convert.ToDateTime(defDate)
        End If
        ocnn.Close()
        Return lc
    End Function
    ''' <summary>
    ''' Widens bgnDate and expDate, both passed by reference, to the earliest start and the latest
    ''' maturity over all deals of the account with V5ARC not equal to A and V5TDT equal to L. The
    ''' caller sets the starting values, and rows only move them outward. On an error they keep what
    ''' they had reached.
    ''' </summary>
    Function GetLoanDates(ByVal scab As String, _
                ByVal scan As String, _
                ByVal scas As String, _
                ByRef bgnDate As Date, _
                ByRef expDate As Date, _
                ByVal glib As String)


        Dim ocnn As OdbcConnection = New OdbcConnection(global_odbc_str)
        Dim ocmd As OdbcCommand
        Dim strsql As String
        Dim sdate, edate As Date

        strsql = "SELECT OTSDTE,OTMDT FROM %db%.otpf, %db%.v5pf" & _
                 " where OTDLR = V5DLR AND OTDLP = V5DLP AND OTBRNM = V5BRNM" & _
                 " and not V5ARC = 'A' AND V5TDT = 'L' and v5abd = ?" & _
                 " and v5and = ? and v5asd = ?"
        strsql = processSQLString(strsql, glib)
        ocmd = New OdbcCommand(strsql, ocnn)
        ocmd.Parameters.Add("@v5abd", OdbcType.VarChar).Value = scab & ""
        ocmd.Parameters.Add("@v5and", OdbcType.VarChar).Value = scan & ""
        ocmd.Parameters.Add("@v5asd", OdbcType.VarChar).Value = scas & ""
        Dim ord As OdbcDataReader
        Try
            ocnn.Open()
            ord = ocmd.ExecuteReader
            If ord.HasRows Then
                While ord.Read
                    ' The fallbacks keep a missing date from moving the range: a missing start
                    ' becomes a far-future date that does not lower bgnDate, and a missing
                    ' maturity becomes a far-past date that does not raise expDate.
                    sdate = toDate(ord.GetString(0), "01/01/3099")
                    edate = toDate(ord.GetString(1), "01/01/1900")
                    If DateTime.Compare(sdate, bgnDate) < 0 Then
                        bgnDate = sdate
                    End If
                    If DateTime.Compare(edate, expDate) > 0 Then
                        expDate = edate
                    End If
                End While
            End If
            ocnn.Close()
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Tells whether tblMonthlyProvisions already holds a row for the account and run date. On an
    ''' error the message is shown and the function ends without a Return, giving the Boolean
    ''' default False.
    ''' </summary>
    Function CheckIfExists(ByVal scab As String, _
                           ByVal scan As String, _
                           ByVal scas As String, _
                           ByVal runDate As String) As Boolean
        Dim cnt As OdbcConnection = New OdbcConnection(global_sql_str)
        Dim cmd As OdbcCommand
        Dim strsql As String
        Dim result As Boolean
        Dim rd As OdbcDataReader
        strsql = "SELECT count(*) FROM tblMonthlyProvisions where " & _
                " scab = ?" & _
                " and scan = ?" & _
                " and scas = ?" & _
                " and rundate =?"

        Try
            ' SET DATEFORMAT dmy is sent on the same connection before the query, so the runDate
            ' string is read as day-month-year when compared with rundate.
            cmd = New OdbcCommand("SET DATEFORMAT dmy", cnt)
            cnt.Open()
            cmd.ExecuteNonQuery()
            cmd.CommandText = strsql
            cmd.Parameters.Add("@scab", OdbcType.VarChar).Value = scab & ""
            cmd.Parameters.Add("@scan", OdbcType.VarChar).Value = scan & ""
            cmd.Parameters.Add("@scas", OdbcType.VarChar).Value = scas & ""
            cmd.Parameters.Add("@rundate", OdbcType.VarChar).Value = runDate & ""
            ' DoEvents lets the window process pending messages before the query runs.
            System.Windows.Forms.Application.DoEvents()
            If cmd.ExecuteScalar > 0 Then
                result = True
            Else
                result = False
            End If
            cnt.Close()
            Return result
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the stored LastCreditDate for the account and run date, using the same dmy date
    ''' setting as CheckIfExists. When no row matches it returns Nothing; on an error a message is
    ''' shown and Nothing is returned.
    ''' </summary>
    Function GetLastCreditDateSql(ByVal scab As String, _
                          ByVal scan As String, _
                          ByVal scas As String, _
                          ByVal runDate As String)
        Dim cnt As OdbcConnection = New OdbcConnection(global_sql_str)
        Dim cmd As OdbcCommand
        Dim strsql As String
        Dim result As Object
        Dim rd As OdbcDataReader
        strsql = "SELECT LastCreditDate FROM tblMonthlyProvisions where " & _
                " scab = ?" & _
                " and scan = ?" & _
                " and scas = ?" & _
                " and rundate =?"
        Try
            cmd = New OdbcCommand("SET DATEFORMAT dmy", cnt)
            cnt.Open()
            cmd.ExecuteNonQuery()
            cmd.CommandText = strsql
            cmd.Parameters.Add("@scab", OdbcType.VarChar).Value = scab & ""
            cmd.Parameters.Add("@scan", OdbcType.VarChar).Value = scan & ""
            cmd.Parameters.Add("@scas", OdbcType.VarChar).Value = scas & ""
            cmd.Parameters.Add("@rundate", OdbcType.VarChar).Value = runDate & ""
            System.Windows.Forms.Application.DoEvents()
            result = cmd.ExecuteScalar
            cnt.Close()
            Return result
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Keeps only the first noOfRecs rows of rpt in the given order and deletes the rest: with 25
    ''' rows, noOfRecs 10 and desc True, rows 11 to 25 of the descending order are deleted. Each
    ''' surplus row is deleted by matching sl_no against that row's first column, so that column
    ''' must hold sl_no.
    ''' </summary>
    Public Function GetTopCustomers(ByVal rpt As String, _
                                    ByVal fldToOrder As String, _
                                    ByVal noOfRecs As Integer, _
                                    ByVal desc As Boolean)

        Dim cnn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim strSql As String
        strSql = "Select * from " & rpt & " order by " & fldToOrder
        If desc Then
            strSql = strSql & " desc"
        Else
            strSql = strSql & " asc"
        End If
        cnn = New OleDbConnection(global_cnn_str)
        cnn.Open()
        rd = utility.execute_reader(strSql, cnn)
        Dim recCnt As Integer
        Dim rc As Integer
        If rd.HasRows Then
            recCnt = 0
            While rd.Read
                recCnt = recCnt + 1
                If recCnt > noOfRecs Then
                    strSql = "delete from " & rpt & " where sl_no = '" & rd(0) & "'"
                    ' Deletes are issued through utility.execute_noaffected while the reader on
                    ' cnn is still open.
                    utility.execute_noaffected("", strSql)
                End If
            End While
        End If
        cnn.Close()

    End Function
    Public Function GetLoans(ByVal minValue As Double)

    End Function
    ''' <summary>
    ''' Loads everything a report needs into globals. Its efass_rptset row fills the M_RPTSET_*
    ''' settings, its EFASS_FIELDMAPPINGS rows fill the FIELDMAPPINGS_* arrays from index 1 in
    ''' fieldposition order, and its EFASS_ROWMAJOR rows fill the ROWMAJOR_* arrays from index 1. It
    ''' also deletes the report's old CSV and, for Type2, calls openfile. Errors are shown in a
    ''' message box, and the settings keep whatever was loaded so far.
    ''' </summary>
    Public Function ResetGlobalVariables(ByVal rpt As String)
        Dim cnn As OleDbConnection
        Dim rd1, rd As OleDbDataReader
        ' Breakdown sections are counted from 1 again for every report.
        cur_no_of_breakdown = 1
        cnn = New OleDbConnection(global_cnn_str)
        Try
            cnn.Open()
            ' The settings row is opened first, and RESET_GLOBAL, called next, runs before any
            ' value of the new report is assigned.
            rd = utility.execute_reader("select * from efass_rptset where rptcode = '" & Trim(rpt) & "'", cnn)
            'reinitialize the global variables
            RESET_GLOBAL()
            Try
                ' The old CSV is removed before openfile runs for Type2 below, so output starts
                ' empty; a failed delete is ignored.
                If File.Exists(DataSubdirectory() & "\CSVUpload\" & Trim(rpt) & ".csv") Then
                    File.Delete(DataSubdirectory() & "\CSVUpload\" & Trim(rpt) & ".csv")
                End If
            Catch ex As Exception

            End Try
            ' Only the first matching row is used, because the loop ends with Exit While after one
            ' pass. With no row, every setting keeps what RESET_GLOBAL left.
            While rd.Read()

                '======================================================================================================================
                If Not IsDBNull(rd!RPTSCHEMA) Then
                    ' Null text settings become a single space, except PASSWORD, which becomes an
                    ' empty string, and the screen displays, which become "None"; null counts
                    ' become 0. Other routines test for the space, for example the parameter
                    ' pointers in saveAsCSV.
                    M_RPTSET_RPTSCHEMA = rd!RPTSCHEMA
                Else
                    M_RPTSET_RPTSCHEMA = " "
                End If
                If Not IsDBNull(rd!EXTSOURCE) Then
                    M_RPTSET_EXTSOURCE = rd!EXTSOURCE
                Else
                    M_RPTSET_EXTSOURCE = " "
                End If
                If Not IsDBNull(rd!DATASOURCE) Then
                    M_RPTSET_DATASOURCE = rd!DATASOURCE
                Else
                    M_RPTSET_DATASOURCE = " "
                End If
                If Not IsDBNull(rd!USERID) Then
                    M_RPTSET_USERID = rd!USERID
                Else
                    M_RPTSET_USERID = " "
                End If
                If Not IsDBNull(rd!PASSWORD) Then
                    M_RPTSET_PASSWORD = rd!PASSWORD
                Else
                    M_RPTSET_PASSWORD = ""
                End If
                If Not IsDBNull(rd!SQLQUERY) Then
                    M_RPTSET_SQLQUERY = rd!SQLQUERY
                Else
                    M_RPTSET_SQLQUERY = " "
                End If

                If Not IsDBNull(rd!DATABASE) Then
                    M_RPTSET_DATABASE = rd!DATABASE
                Else
                    M_RPTSET_DATABASE = " "
                End If
                If Not IsDBNull(rd!RPT_TYPE) Then
                    M_RPTSET_RPT_TYPE = rd!RPT_TYPE
                    ' GenerateBreakDowns writes Type2 output through the shared writer, so the
                    ' file is opened here, before any rows are produced.
                    Select Case Trim(M_RPTSET_RPT_TYPE)
                        Case "Type2"
                            cur_no_of_breakdown = 1
                            openfile(Trim(rpt))
                        Case Else
                    End Select

                Else
                    M_RPTSET_RPT_TYPE = " "
                End If

                If Not IsDBNull(rd!NOOFDETAILS) Then
                    M_RPTSET_NOOFDETAILS = rd!NOOFDETAILS
                Else
                    M_RPTSET_NOOFDETAILS = 0
                End If
                If Not IsDBNull(rd!NOOFHEADERS) Then
                    M_RPTSET_NOOFHEADERS = rd!NOOFHEADERS
                Else
                    M_RPTSET_NOOFHEADERS = 0
                End If
                If Not IsDBNull(rd!SCREENDISPLAY1) Then
                    M_RPTSET_SCREENDISPLAY1 = rd!SCREENDISPLAY1
                Else
                    M_RPTSET_SCREENDISPLAY1 = "None"
                End If

                If Not IsDBNull(rd!SCREENDISPLAY2) Then
                    M_RPTSET_SCREENDISPLAY2 = rd!SCREENDISPLAY2
                Else
                    M_RPTSET_SCREENDISPLAY2 = "None"
                End If

                If Not IsDBNull(rd!noofpromptheader) Then
                    M_RPTSET_NOOFPROMPTHEADER = rd!noofpromptheader
                Else
                    M_RPTSET_NOOFPROMPTHEADER = 0
                End If

                If Not IsDBNull(rd!PrimaryTable) Then
                    M_RPTSET_PRIMARYTABLE = rd!PrimaryTable
                Else
                    M_RPTSET_PRIMARYTABLE = " "
                End If

                If Not IsDBNull(rd!HistoryTable) Then
                    M_RPTSET_HISTORYTABLE = rd!HistoryTable
                Else
                    M_RPTSET_HISTORYTABLE = " "
                End If
                If Not IsDBNull(rd!sec_Table) Then
                    M_RPTSET_SEC_TABLE = rd!sec_Table
                Else
                    M_RPTSET_SEC_TABLE = " "
                End If
                If Not IsDBNull(rd!ter_Table) Then
                    M_RPTSET_TER_TABLE = rd!ter_Table
                Else
                    M_RPTSET_TER_TABLE = " "
                End If
                If Not IsDBNull(rd!pri_tbl_parm_ptr) Then
                    M_RPTSET_PRI_TBL_PARM_PTR = rd!pri_tbl_parm_ptr
                Else
                    M_RPTSET_PRI_TBL_PARM_PTR = " "
                End If
                If Not IsDBNull(rd!sec_tbl_parm_ptr) Then
                    M_RPTSET_SEC_TBL_PARM_PTR = rd!sec_tbl_parm_ptr
                Else
                    M_RPTSET_SEC_TBL_PARM_PTR = " "
                End If

                If Not IsDBNull(rd!ter_tbl_parm_ptr) Then
                    M_RPTSET_TER_TBL_PARM_PTR = rd!ter_tbl_parm_ptr
                Else
                    M_RPTSET_TER_TBL_PARM_PTR = " "
                End If
                If Not IsDBNull(rd!noofrowmajor) Then
                    M_RPTSET_NOOFROWMAJOR = rd!noofrowmajor
                Else
                    M_RPTSET_NOOFROWMAJOR = 0
                End If
                Exit While
                '======================================================================================================================
            End While
            ' The same connection object is closed and reopened for each of the next two queries.
            rd.Close()
            cnn.Close()
            Dim i As Integer
            Dim j As Integer
            i = 1
            j = 0
            cnn.Open()
            ' Rows are stored in fieldposition order at indexes 1, 2, 3 and on, so index i is the
            ' i-th mapping rather than the position value itself.
            rd1 = utility.execute_reader("SELECT * FROM EFASS_FIELDMAPPINGS WHERE REPORTCODE = '" & Trim(rpt) & "'" & "  order by fieldposition ", cnn)
            While rd1.Read()
                '======================================================================================================================
                If Not IsDBNull(rd1!REPORTCODE) Then
                    FIELDMAPPINGS_REPORTCODE(i) = rd1!REPORTCODE
                Else
                    FIELDMAPPINGS_REPORTCODE(i) = " "
                End If
                If Not IsDBNull(rd1!FIELDPOSITION) Then
                    FIELDMAPPINGS_FIELDPOSITION(i) = rd1!FIELDPOSITION
                Else
                    FIELDMAPPINGS_FIELDPOSITION(i) = CInt(" ")
                End If
                If Not IsDBNull(rd1!DATA_TYPE) Then
                    FIELDMAPPINGS_DATATYPE(i) = rd1!DATA_TYPE
                Else
                    FIELDMAPPINGS_DATATYPE(i) = " "
                End If

                If Not IsDBNull(rd1!EDITABLE) Then
                    FIELDMAPPINGS_EDITABLE(i) = rd1!EDITABLE
                Else
                    FIELDMAPPINGS_EDITABLE(i) = " "
                End If

                If Not IsDBNull(rd1!DESCRIPTION) Then
                    FIELDMAPPINGS_DESCRIPTION(i) = rd1!DESCRIPTION
                Else
                    FIELDMAPPINGS_DESCRIPTION(i) = " "
                End If

                If Not IsDBNull(rd1!H_D_S_REGION) Then
                    FIELDMAPPINGS_H_D_S_REGION(i) = rd1!H_D_S_REGION
                Else
                    FIELDMAPPINGS_H_D_S_REGION(i) = " "
                End If
                If Not IsDBNull(rd1!DEFAULTTEXT) Then
                    FIELDMAPPINGS_DEFAULTTEXT(i) = rd1!DEFAULTTEXT
                Else
                    FIELDMAPPINGS_DEFAULTTEXT(i) = " "
                End If

                If Not IsDBNull(rd1!STATUS) Then
                    FIELDMAPPINGS_STATUS(i) = rd1!STATUS
                Else
                    FIELDMAPPINGS_STATUS(i) = " "
                End If
                If Not IsDBNull(rd1!SHOULDVALIDATE) Then
                    FIELDMAPPINGS_SHOULDVALIDATE(i) = rd1!SHOULDVALIDATE
                Else
                    FIELDMAPPINGS_SHOULDVALIDATE(i) = " "
                End If
                If Not IsDBNull(rd1!VALIDATETABLE) Then
                    FIELDMAPPINGS_VALIDATETABLE(i) = rd1!VALIDATETABLE
                Else
                    FIELDMAPPINGS_VALIDATETABLE(i) = " "
                End If

                If Not IsDBNull(rd1!VALIDATEFIELD) Then
                    FIELDMAPPINGS_VALIDATEFIELD(i) = rd1!VALIDATEFIELD
                Else
                    FIELDMAPPINGS_VALIDATEFIELD(i) = " "
                End If
                If Not IsDBNull(rd1!NOOFDECIMALS) Then
                    FIELDMAPPINGS_NOOFDECIMALS(i) = rd1!NOOFDECIMALS
                Else
                    FIELDMAPPINGS_NOOFDECIMALS(i) = 0
                End If

                If Not IsDBNull(rd1!ISFORMULA) Then
                    FIELDMAPPINGS_ISFORMULA(i) = rd1!ISFORMULA
                Else
                    FIELDMAPPINGS_ISFORMULA(i) = 0
                End If
                If Not IsDBNull(rd1!FORMULATYPE) Then
                    FIELDMAPPINGS_FORMULATYPE(i) = rd1!FORMULATYPE
                Else
                    FIELDMAPPINGS_FORMULATYPE(i) = 0
                End If
                If Not IsDBNull(rd1!FORMULAROW) Then
                    FIELDMAPPINGS_FORMULAROW(i) = rd1!FORMULAROW
                Else
                    FIELDMAPPINGS_FORMULAROW(i) = 0
                End If
                If Not IsDBNull(rd1!P_S_T_INDICATOR) Then
                    FIELDMAPPINGS_P_S_T_INDICATOR(i) = rd1!P_S_T_INDICATOR
                Else
                    FIELDMAPPINGS_P_S_T_INDICATOR(i) = 0
                End If
                If Trim(FIELDMAPPINGS_H_D_S_REGION(i)) = "S" Then
                    If Not IsDBNull(FIELDMAPPINGS_DEFAULTTEXT(i)) Then
                    End If
                End If
                ' Editable header mappings ('H' and 'Y') are copied down, in order, into slots 1
                ' to 6 of DESCRIPTION and DEFAULTTEXT, which become the prompt header values. If
                ' the first mapping is a detail field and the second and third are editable
                ' headers, slot 1 takes the second's text and slot 2 the third's. j never passes
                ' i, so a slot is overwritten only after its own row has been read. The other
                ' arrays keep their per-position values, and a seventh editable header is not
                ' copied.
                If Trim(FIELDMAPPINGS_H_D_S_REGION(i)) = "H" Then
                    If Trim(FIELDMAPPINGS_EDITABLE(i)) = "Y" Then
                        j = j + 1
                        If j <= 6 Then
                            FIELDMAPPINGS_DESCRIPTION(j) = FIELDMAPPINGS_DESCRIPTION(i)
                            FIELDMAPPINGS_DEFAULTTEXT(j) = FIELDMAPPINGS_DEFAULTTEXT(i)
                        End If
                    End If
                End If
                i = i + 1
            End While
            cnn.Close()
            i = 1
            cnn.Open()
            ' Row-major rows are stored from index 1 in the order the query returns them, and
            ' ConvertToXML's Type4 branch uses index z for the z-th value of each CSV line.
            rd1 = utility.execute_reader("SELECT * FROM EFASS_ROWMAJOR WHERE RPTCODE = '" & Trim(rpt) & "'", cnn)
            While rd1.Read()
                '======================================================================================================================
                If Not IsDBNull(rd1!RPTCODE) Then
                    ROWMAJOR_RPTCODE(i) = rd1!RPTCODE
                Else
                    ROWMAJOR_RPTCODE(i) = " "
                End If
                If Not IsDBNull(rd1!ROWID) Then
                    ROWMAJOR_ROWID(i) = rd1!ROWID
                Else
                    ROWMAJOR_ROWID(i) = 0
                End If
                If Not IsDBNull(rd1!ROWDESC) Then
                    ROWMAJOR_ROWDESC(i) = rd1!ROWDESC
                Else
                    ROWMAJOR_ROWDESC(i) = " "
                End If

                If Not IsDBNull(rd1!EDITABLE) Then
                    ROWMAJOR_EDITABLE(i) = rd1!EDITABLE
                Else
                    ROWMAJOR_EDITABLE(i) = " "
                End If

                If Not IsDBNull(rd1!SEQNO) Then
                    ROWMAJOR_SEQNO(i) = rd1!SEQNO
                Else
                    ROWMAJOR_SEQNO(i) = 0
                End If
                i += 1 'increment the step counter
            End While
            cnn.Close() ' This is the end of the closing read
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Function

End Module
