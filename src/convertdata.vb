Imports System.IO
Imports Microsoft.Data.Odbc

''' <summary>
''' Form that lists report codes, loads one report's settings, field mappings and row mappings into
''' the shared M_RPTSET_, FIELDMAPPINGS_ and ROWMAJOR_ variables, and shows the report's data in
''' DataGrid1. The grid is filled either from the local table named after the code or from an
''' external source. The grid is then written out as a comma-separated upload file, which later
''' buttons convert to XML, validate and display.
''' </summary>
Public Class CONVERTDATA

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Fills cboname with every non-null distinct rptcode, in code order. IsListedReport checks
    ''' typed text against this list, so the list built here decides which codes the buttons accept.
    ''' </summary>
    Private Sub CONVERTDATA_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim conn As OleDb.OleDbConnection
        ' Starts the breakdown counter at the first breakdown before any report is chosen.
        cur_no_of_breakdown = 1
        conn = New OleDb.OleDbConnection(global_cnn_str) ' connection to get to efass_rptset 
        conn.Open()
        ' DISTINCT keeps a code that has several settings rows from appearing twice in the combo,
        ' and ORDER BY keeps the list sorted.
        Dim darpt As OleDb.OleDbDataReader = execute_reader("select distinct rptcode from efass_rptset ORDER BY RPTCODE", conn)
        While darpt.Read
            ' Null codes are skipped, so every combo item converts to a usable string in
            ' IsListedReport.
            If Not IsDBNull(darpt("rptcode")) Then
                Me.cboname.Items.Add(darpt("rptcode"))
            End If

        End While
        darpt = Nothing
        conn.Close()
        Return

    End Sub

    ''' <summary>
    ''' Main loader for a chosen report. The order matters: it resets the shared state and the
    ''' screen, deletes any earlier CSV for the code, and reads the first efass_rptset row into the
    ''' M_RPTSET_ variables. It then loads field mappings in position order and the row-major rows,
    ''' and finally binds the grid to the local table named after the code. The Save, Next and
    ''' download handlers all read what this leaves behind.
    ''' </summary>
    Private Sub cboname_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboname.SelectedIndexChanged
        Dim conn As OleDb.OleDbConnection
        Dim dr As OleDb.OleDbDataReader
        Dim dr2 As OleDb.OleDbDataReader
        Dim i, j As Integer
        ' Each new selection restarts the Type2 breakdown count at 1.
        cur_no_of_breakdown = 1

        Try


            conn = New OleDb.OleDbConnection(global_cnn_str) ' connection to get to efass_rptset 
            conn.Open()
            ' Doubling single quotes keeps a code that contains an apostrophe inside the SQL
            ' literal; a code O'X is sent as 'O''X'.
            dr = execute_reader("select * from efass_rptset where rptcode = '" & Trim(cboname.Text).Replace("'", "''") & "'", conn)

            ' Runs before the reader loop, so the values loaded below are the ones left in the
            ' shared variables afterwards.
            RESET_GLOBAL()
            lblcurrent.Text = ""
            ' The boxes are cleared to a single space rather than empty. A report whose column is
            ' null keeps that space, which is not equal to "" in later checks such as the data
            ' source test in Button7_Click_1.
            txtdatasource.Text = " " : txtuserid.Text = " " : txtpassword.Text = " "
            txtdatabase.Text = " " : lblname.Text = " " : lblscreen1.Text = " "
            txtscreen.Text = ""
            ' The screen count and Next stay disabled unless the RPT_TYPE check below finds a
            ' Type2 report.
            lblscreen.Enabled = False
            txtscreen.Enabled = False
            cmdnext.Enabled = False
            ' All six header slots start hidden; only editable H-region mappings found later make
            ' a slot visible.
            lblitem1.Visible = False : txtitem1.Visible = False
            lblitem2.Visible = False : txtitem2.Visible = False
            lblitem3.Visible = False : txtitem3.Visible = False
            lblitem4.Visible = False : txtitem4.Visible = False
            lblitem5.Visible = False : txtitem5.Visible = False
            lblitem6.Visible = False : txtitem6.Visible = False

            ' Removes the CSV left by an earlier run so the new upload starts from an empty file.
            ' The shared writer sW is closed first in case a previous Type2 selection still holds
            ' that file open. Its exception is swallowed because the writer may never have been
            ' opened or may already be closed.
            If File.Exists(DataSubdirectory() & "\CSVUpload\" & Trim(cboname.Text) & ".csv") Then
                Try
                    sW.Close()
                Catch ex As Exception
                End Try
                File.Delete(DataSubdirectory() & "\CSVUpload\" & Trim(cboname.Text) & ".csv")
            End If
            ' Only the first matching settings row is used (Exit While at the end). If no row
            ' matches, the variables keep what RESET_GLOBAL left and the screen stays cleared.
            While dr.Read
                ' Each column is null-checked the same way. Text settings fall back to a single
                ' space, counts fall back to 0, and screen displays fall back to "None".
                If Not IsDBNull(dr.Item("rpt_desc")) Then
                    lblname.Text = dr.Item("rpt_desc")
                    M_RPTSET_RPT_DESC = dr.Item("rpt_desc")
                Else
                    lblname.Text = "N/A"
                    M_RPTSET_RPT_DESC = " "
                End If
                If Not IsDBNull(dr.Item("RPTSCHEMA")) Then
                    M_RPTSET_RPTSCHEMA = dr.Item("RPTSCHEMA")
                Else
                    M_RPTSET_RPTSCHEMA = " "
                End If
                If Not IsDBNull(dr.Item("EXTSOURCE")) Then
                    M_RPTSET_EXTSOURCE = dr.Item("EXTSOURCE")
                Else
                    M_RPTSET_EXTSOURCE = " "
                End If
                If Not IsDBNull(dr.Item("DATASOURCE")) Then
                    M_RPTSET_DATASOURCE = dr.Item("DATASOURCE")
                    txtdatasource.Text = dr.Item("DATASOURCE")
                Else
                    M_RPTSET_DATASOURCE = " "
                End If
                If Not IsDBNull(dr.Item("USERID")) Then
                    M_RPTSET_USERID = dr.Item("USERID")
                    txtuserid.Text = dr.Item("USERID")
                Else
                    M_RPTSET_USERID = " "
                End If
                If Not IsDBNull(dr.Item("PASSWORD")) Then
                    M_RPTSET_PASSWORD = dr.Item("PASSWORD")
                    txtpassword.Text = dr.Item("PASSWORD")
                Else
                    M_RPTSET_PASSWORD = ""
                End If
                If Not IsDBNull(dr.Item("SQLQUERY")) Then
                    M_RPTSET_SQLQUERY = dr.Item("SQLQUERY")
                Else
                    M_RPTSET_SQLQUERY = " "
                End If
                If Not IsDBNull(dr.Item("DATABASE")) Then
                    M_RPTSET_DATABASE = dr.Item("DATABASE")
                    txtdatabase.Text = dr.Item("DATABASE")
                Else
                    M_RPTSET_DATABASE = " "
                End If
                ' After trimming, the type must equal "Type2" exactly (case-sensitive) to enable
                ' Next and the screen count; every other type leaves them disabled.
                If Not IsDBNull(dr.Item("RPT_TYPE")) Then
                    M_RPTSET_RPT_TYPE = dr.Item("RPT_TYPE")
                    If StrComp(Trim(M_RPTSET_RPT_TYPE), "Type2") <> 0 Then
                        cmdnext.Enabled = False
                    Else
                        cmdnext.Enabled = True
                        lblscreen.Enabled = True : txtscreen.Enabled = True ' enable only for type2 report

                        cur_no_of_breakdown = 1
                        ' cmdnext writes through sW without opening it, so this call must come
                        ' first. It runs only for Type2 and only after the old CSV was deleted
                        ' above, so the breakdowns go into a fresh file.
                        openfile(Trim(cboname.Text))

                    End If
                Else
                    M_RPTSET_RPT_TYPE = " "
                End If
                ' NOOFDETAILS is the number of grid columns written per row by Save and Next for
                ' the non-Type4 types.
                If Not IsDBNull(dr.Item("NOOFDETAILS")) Then
                    M_RPTSET_NOOFDETAILS = dr.Item("NOOFDETAILS")
                Else
                    M_RPTSET_NOOFDETAILS = 0
                End If
                If Not IsDBNull(dr.Item("NOOFHEADERS")) Then
                    M_RPTSET_NOOFHEADERS = dr.Item("NOOFHEADERS")
                Else
                    M_RPTSET_NOOFHEADERS = 0
                End If
                If Not IsDBNull(dr.Item("SCREENDISPLAY1")) Then
                    M_RPTSET_SCREENDISPLAY1 = dr.Item("SCREENDISPLAY1")
                Else
                    M_RPTSET_SCREENDISPLAY1 = "None"
                End If
                If Not IsDBNull(dr.Item("SCREENDISPLAY2")) Then
                    M_RPTSET_SCREENDISPLAY2 = dr.Item("SCREENDISPLAY2")
                Else
                    M_RPTSET_SCREENDISPLAY2 = "None"
                End If
                ' The prompt header count (1 to 6) decides how many txtitem values make up the
                ' leading # line of the CSV.
                If Not IsDBNull(dr.Item("noofpromptheader")) Then
                    M_RPTSET_NOOFPROMPTHEADER = dr.Item("noofpromptheader")
                Else
                    M_RPTSET_NOOFPROMPTHEADER = 0
                End If
                If Not IsDBNull(dr.Item("PrimaryTable")) Then
                    M_RPTSET_PRIMARYTABLE = dr.Item("PrimaryTable")
                Else
                    M_RPTSET_PRIMARYTABLE = " "
                End If
                If Not IsDBNull(dr.Item("HistoryTable")) Then
                    M_RPTSET_HISTORYTABLE = dr.Item("HistoryTable")
                Else
                    M_RPTSET_HISTORYTABLE = " "
                End If
                If Not IsDBNull(dr.Item("sec_Table")) Then
                    M_RPTSET_SEC_TABLE = dr.Item("sec_Table")
                Else
                    M_RPTSET_SEC_TABLE = " "
                End If
                If Not IsDBNull(dr.Item("ter_Table")) Then
                    M_RPTSET_TER_TABLE = dr.Item("ter_Table")
                Else
                    M_RPTSET_TER_TABLE = " "
                End If

                ' These pointers are matched against reports_parm when a Type3 save writes its
                ' extra ## lines; a null column gives " ", which skips that lookup.
                If Not IsDBNull(dr.Item("pri_tbl_parm_ptr")) Then
                    M_RPTSET_PRI_TBL_PARM_PTR = dr.Item("pri_tbl_parm_ptr")
                Else
                    M_RPTSET_PRI_TBL_PARM_PTR = " "
                End If
                If Not IsDBNull(dr.Item("sec_tbl_parm_ptr")) Then
                    M_RPTSET_SEC_TBL_PARM_PTR = dr.Item("sec_tbl_parm_ptr")
                Else
                    M_RPTSET_SEC_TBL_PARM_PTR = " "
                End If
                If Not IsDBNull(dr.Item("ter_tbl_parm_ptr")) Then
                    M_RPTSET_TER_TBL_PARM_PTR = dr.Item("ter_tbl_parm_ptr")
                Else
                    M_RPTSET_TER_TBL_PARM_PTR = " "
                End If
                ' NOOFROWMAJOR is the column count used by the Type4 export instead of
                ' NOOFDETAILS.
                If Not IsDBNull(dr.Item("noofrowmajor")) Then
                    M_RPTSET_NOOFROWMAJOR = dr.Item("noofrowmajor")
                Else
                    M_RPTSET_NOOFROWMAJOR = 0
                End If
                Exit While
            End While

            ' Closing the connection also closes the settings reader, so the same connection can
            ' be reopened for the next query.
            conn.Close()
            ' j is the 1-based slot in the FIELDMAPPINGS_ arrays, and i counts the editable header
            ' fields given a screen slot.
            j = 1
            i = 0
            conn.Open()
            ' Ordering by fieldposition makes slot j hold the j-th field in position order. The
            ' export loops use the same numbering when they pass column position j.
            dr2 = execute_reader("SELECT * FROM EFASS_FIELDMAPPINGS WHERE REPORTCODE = '" & Trim(cboname.Text).Replace("'", "''") & "'" & "  order by fieldposition ", conn)

            While dr2.Read
                If Not IsDBNull(dr2.Item("REPORTCODE")) Then
                    FIELDMAPPINGS_REPORTCODE(j) = dr2.Item("REPORTCODE")
                Else
                    FIELDMAPPINGS_REPORTCODE(j) = " "
                End If
                ' FIELDPOSITION falls back to a space while the numeric mapping columns below fall
                ' back to 0.
                If Not IsDBNull(dr2.Item("FIELDPOSITION")) Then
                    FIELDMAPPINGS_FIELDPOSITION(j) = dr2.Item("FIELDPOSITION")
                Else
                    FIELDMAPPINGS_FIELDPOSITION(j) = " "
                End If
                If Not IsDBNull(dr2.Item("DATA_TYPE")) Then
                    FIELDMAPPINGS_DATATYPE(j) = dr2.Item("DATA_TYPE")
                Else
                    FIELDMAPPINGS_DATATYPE(j) = " "
                End If
                If Not IsDBNull(dr2.Item("EDITABLE")) Then
                    FIELDMAPPINGS_EDITABLE(j) = dr2.Item("EDITABLE")
                Else
                    FIELDMAPPINGS_EDITABLE(j) = " "
                End If
                If Not IsDBNull(dr2.Item("DESCRIPTION")) Then
                    FIELDMAPPINGS_DESCRIPTION(j) = dr2.Item("DESCRIPTION")
                Else
                    FIELDMAPPINGS_DESCRIPTION(j) = " "
                End If
                If Not IsDBNull(dr2.Item("H_D_S_REGION")) Then
                    FIELDMAPPINGS_H_D_S_REGION(j) = dr2.Item("H_D_S_REGION")
                Else
                    FIELDMAPPINGS_H_D_S_REGION(j) = " "
                End If
                If Not IsDBNull(dr2.Item("DEFAULTTEXT")) Then
                    FIELDMAPPINGS_DEFAULTTEXT(j) = dr2.Item("DEFAULTTEXT")
                Else
                    FIELDMAPPINGS_DEFAULTTEXT(j) = " "
                End If
                If Not IsDBNull(dr2.Item("STATUS")) Then
                    FIELDMAPPINGS_STATUS(j) = dr2.Item("STATUS")
                Else
                    FIELDMAPPINGS_STATUS(j) = " "
                End If
                If Not IsDBNull(dr2.Item("SHOULDVALIDATE")) Then
                    FIELDMAPPINGS_SHOULDVALIDATE(j) = dr2.Item("SHOULDVALIDATE")
                Else
                    FIELDMAPPINGS_SHOULDVALIDATE(j) = " "
                End If
                If Not IsDBNull(dr2.Item("VALIDATETABLE")) Then
                    FIELDMAPPINGS_VALIDATETABLE(j) = dr2.Item("VALIDATETABLE")
                Else
                    FIELDMAPPINGS_VALIDATETABLE(j) = " "
                End If
                If Not IsDBNull(dr2.Item("VALIDATEFIELD")) Then
                    FIELDMAPPINGS_VALIDATEFIELD(j) = dr2.Item("VALIDATEFIELD")
                Else
                    FIELDMAPPINGS_VALIDATEFIELD(j) = " "
                End If
                If Not IsDBNull(dr2.Item("NOOFDECIMALS")) Then
                    FIELDMAPPINGS_NOOFDECIMALS(j) = dr2.Item("NOOFDECIMALS")
                Else
                    FIELDMAPPINGS_NOOFDECIMALS(j) = 0
                End If
                If Not IsDBNull(dr2.Item("ISFORMULA")) Then
                    FIELDMAPPINGS_ISFORMULA(j) = dr2.Item("ISFORMULA")
                Else
                    FIELDMAPPINGS_ISFORMULA(j) = 0
                End If
                If Not IsDBNull(dr2.Item("FORMULATYPE")) Then
                    FIELDMAPPINGS_FORMULATYPE(j) = dr2.Item("FORMULATYPE")
                Else
                    FIELDMAPPINGS_FORMULATYPE(j) = 0
                End If
                If Not IsDBNull(dr2.Item("FORMULAROW")) Then
                    FIELDMAPPINGS_FORMULAROW(j) = dr2.Item("FORMULAROW")
                Else
                    FIELDMAPPINGS_FORMULAROW(j) = 0
                End If
                If Not IsDBNull(dr2.Item("P_S_T_INDICATOR")) Then
                    FIELDMAPPINGS_P_S_T_INDICATOR(j) = dr2.Item("P_S_T_INDICATOR")
                Else
                    FIELDMAPPINGS_P_S_T_INDICATOR(j) = 0
                End If
                ' An S-region mapping's default text becomes the breakdown count shown in
                ' txtscreen; if several S rows exist, the last one read wins.
                If StrComp(Trim(FIELDMAPPINGS_H_D_S_REGION(j)), "S") = 0 Then
                    If Not IsDBNull(FIELDMAPPINGS_DEFAULTTEXT(j)) Then
                        txtscreen.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                    End If
                End If
                ' Editable H-region fields fill the header slots in the order they are read. For
                ' example, the third editable H row becomes lblitem3/txtitem3, and fields after
                ' the sixth get no slot.
                If StrComp(Trim(FIELDMAPPINGS_H_D_S_REGION(j)), "H") = 0 Then

                    If StrComp(Trim(FIELDMAPPINGS_EDITABLE(j)), "Y") = 0 Then
                        i = i + 1 ' increment header items
                        If i <= 6 Then

                            If i = 1 Then
                                lblitem1.Text = FIELDMAPPINGS_DESCRIPTION(j)
                                txtitem1.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                                lblitem1.Visible = True : txtitem1.Visible = True
                            End If
                            If i = 2 Then
                                lblitem2.Text = FIELDMAPPINGS_DESCRIPTION(j)
                                txtitem2.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                                lblitem2.Visible = True : txtitem2.Visible = True
                            End If
                            If i = 3 Then
                                lblitem3.Text = FIELDMAPPINGS_DESCRIPTION(j)
                                txtitem3.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                                lblitem3.Visible = True : txtitem3.Visible = True
                            End If
                            If i = 4 Then
                                lblitem4.Text = FIELDMAPPINGS_DESCRIPTION(j)
                                txtitem4.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                                lblitem4.Visible = True : txtitem4.Visible = True
                            End If
                            If i = 5 Then
                                lblitem5.Text = FIELDMAPPINGS_DESCRIPTION(j)
                                txtitem5.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                                lblitem5.Visible = True : txtitem5.Visible = True
                            End If
                            If i = 6 Then
                                lblitem6.Text = FIELDMAPPINGS_DESCRIPTION(j)
                                txtitem6.Text = FIELDMAPPINGS_DEFAULTTEXT(j)
                                lblitem6.Visible = True : txtitem6.Visible = True
                            End If
                            If i > 6 Then
                                MsgBox("No available Header Item to use  contact your administrator...")
                            End If

                        End If

                    End If

                End If
                ' j advances for every mapping row whatever its region, so array slots stay
                ' aligned with read order.
                j = j + 1
            End While
            conn.Close()
            ' Row-major arrays are also filled from slot 1, reusing j after the reset.
            j = 1
            conn.Open()
            ' now load up the row major for each report 

            dr2 = execute_reader("SELECT * FROM EFASS_ROWMAJOR WHERE RPTCODE = '" & Trim(cboname.Text).Replace("'", "''") & "'", conn)

            While dr2.Read
                If Not IsDBNull(dr2.Item("RPTCODE")) Then
                    ROWMAJOR_RPTCODE(j) = dr2.Item("RPTCODE")
                Else
                    ROWMAJOR_RPTCODE(j) = " "
                End If
                If Not IsDBNull(dr2.Item("ROWID")) Then
                    ROWMAJOR_ROWID(j) = dr2.Item("ROWID")
                Else
                    ROWMAJOR_ROWID(j) = 0
                End If
                If Not IsDBNull(dr2.Item("ROWDESC")) Then
                    ROWMAJOR_ROWDESC(j) = dr2.Item("ROWDESC")
                Else
                    ROWMAJOR_ROWDESC(j) = " "
                End If
                If Not IsDBNull(dr2.Item("EDITABLE")) Then
                    ROWMAJOR_EDITABLE(j) = dr2.Item("EDITABLE")
                Else
                    ROWMAJOR_EDITABLE(j) = " "
                End If
                If Not IsDBNull(dr2.Item("SEQNO")) Then
                    ROWMAJOR_SEQNO(j) = dr2.Item("SEQNO")
                Else
                    ROWMAJOR_SEQNO(j) = 0
                End If
                j = j + 1
            End While
            conn.Close()


        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
        ' Binds the grid to the local table whose name is the report code. A missing table only
        ' produces a message, and the grid keeps its previous source.
        Dim datacon As New OleDb.OleDbConnection(global_cnn_str)
        Dim datadap As New OleDb.OleDbDataAdapter
        Dim datatab As New DataTable
        datacon.Open()
        Try
            datadap.SelectCommand = New OleDb.OleDbCommand("Select * from " & Trim(cboname.Text), datacon)
            datadap.TableMappings.Add("Table", "data_table2")
            datadap.Fill(datatab)
            Me.DataGrid1.DataSource = datatab

        Catch


            MsgBox("Error pls check the base table if it exist..." & Err.Description)

        Finally
        End Try


        Return
    End Sub


    ''' <summary>
    ''' True only when the trimmed combo text equals a trimmed list item, using case-sensitive
    ''' ordinal comparison. Text " ABC " matches item "ABC" but "abc" does not, and blank text is
    ''' always refused. This stops handlers from acting on a code typed into the combo that was
    ''' never loaded.
    ''' </summary>
    Private Function IsListedReport() As Boolean
        Dim code As String = Trim(cboname.Text)
        If code = "" Then Return False
        For Each item As Object In cboname.Items
            If String.Equals(Trim(Convert.ToString(item)), code) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Closes the form.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
        Return
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsDBNull(M_RPTSET_EXTSOURCE) Then
            If StrComp(M_RPTSET_EXTSOURCE, "Y") <> 0 Then
                MsgBox("Please contact your administrator, this is not an external source item...")
                Return
            Else

            End If
        Else
            MsgBox("Please contact your administrator, this is not an external source item...")
            Return
        End If
    End Sub

    Private Sub txtitem1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtitem1.TextChanged

    End Sub

    ''' <summary>
    ''' Download handler: loads source data for the selected report into the grid. The EXCEL source
    ''' imports a workbook from the xls folder and processes breakdowns. Any other value is treated
    ''' as an ODBC DSN and queried with the stored SQL or a whole-table select.
    ''' </summary>
    Private Sub Button7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim MyConnection As OdbcConnection = New OdbcConnection()
        Dim MyCommand As New OdbcCommand
        Dim MysqlDa As New OdbcDataAdapter
        Dim SqlDa As New OdbcDataAdapter
        Dim datatab1 As New DataTable
        Dim mysqlcon As String
        If Not IsListedReport() Then
            MsgBox("Pls select a report...")
            Return
        End If
        ' Only a truly empty box is refused; a box holding the single space set by the loader
        ' passes and goes to the ODBC branch.
        If txtdatasource.Text = "" Then
            MsgBox("Pls specify data source...")
        Else


            ' The comparison is exact and case-sensitive, so only "EXCEL" takes the workbook path.
            If txtdatasource.Text = "EXCEL" Then
                PopulateFromExcel(DataSubdirectory() & "\xls\" & txtdatabase.Text, Trim(cboname.Text))
                Call processCrossRefBreakdowns(cboname.Text)
                ' Re-runs the selection handler so settings, mappings and the grid are reloaded
                ' from the table just populated. That handler also deletes the report's CSV and,
                ' for Type2, reopens it.
                cboname_SelectedIndexChanged(sender, e)

            Else  ' language w/c allow odbc to operate on the remaining types

                ' Builds an ODBC DSN string from the boxes after trimming; source SRC, user USR
                ' and password PW give "DSN=SRC;UID=USR; PWD=PW;".
                mysqlcon = "DSN=" & txtdatasource.Text.Trim & ";UID=" & txtuserid.Text.Trim & "; " & "PWD=" & txtpassword.Text.Trim & ";"
                MyConnection.ConnectionString = mysqlcon

                Try
                    MyConnection.Open()
                    ' A null SQLQUERY was stored as " ", which trims to "" and lands here. The
                    ' fallback select over the table named by the code is saved back into
                    ' M_RPTSET_SQLQUERY, so the fill below always has a query.
                    If M_RPTSET_SQLQUERY.Trim = "" Then
                        MyCommand.CommandText = "select * from " & Trim(cboname.Text)
                        SqlDa.SelectCommand = New OdbcCommand("select * from " & Trim(cboname.Text), MyConnection)
                        M_RPTSET_SQLQUERY = "select * from " & Trim(cboname.Text)

                    Else
                        MyCommand.CommandText = M_RPTSET_SQLQUERY
                        SqlDa.SelectCommand = New OdbcCommand(M_RPTSET_SQLQUERY, MyConnection)
                    End If

                    ' AddWithKey brings the source's key information into the DataSet table, which
                    ' is named after the report code.
                    Dim BulkDa As New OdbcDataAdapter(M_RPTSET_SQLQUERY, MyConnection)
                    BulkDa.MissingSchemaAction = MissingSchemaAction.AddWithKey
                    Dim dset As New DataSet()
                    BulkDa.Fill(dset, Trim(cboname.Text))
                    ' The grid is bound to the whole DataSet. Save and Next still read cells by
                    ' row and column through DataGrid1.Item.
                    Me.DataGrid1.DataSource = dset
                Catch
                    MsgBox("Error during data download..." & Err.Description)

                Finally
                    ' The Finally block shows "Finished..." and closes the connection after both
                    ' success and a reported error.
                    MsgBox("Finished...")
                    MyConnection.Close()


                End Try
            End If
        End If
    End Sub

    Private Sub txtpassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtpassword.TextChanged

    End Sub

    Private Sub DataGrid1_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid1.Navigate

    End Sub

    Private Sub DataGrid1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.TextChanged
    End Sub

    Private Sub DataGrid1_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.Enter
    End Sub

    ''' <summary>
    ''' Save handler: writes the grid to CSVUpload\&lt;code&gt;.csv, first an optional "#" prompt
    ''' line, then one comma-joined line per grid row with commas removed from every value. Types 1,
    ''' 2, 3 and 5 use NOOFDETAILS columns with date, numeric and validation handling, and Type3
    ''' also appends "##" lines. Type4 writes NOOFROWMAJOR raw columns. Any other type writes
    ''' nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim myfilenamec, myfilename, str_text, str_text2 As String
        ' This local writer shadows the shared sW, so the file handle opened here is separate from
        ' the one used by cmdnext.
        Dim sW As IO.StreamWriter


        If StrComp(cboname.Text, "") = 0 Or Not IsListedReport() Then
            MsgBox("Pls specify a report and retry...")
            Return
        End If

        ResetGlobalVariables(Trim(cboname.Text)) ' reset the global variable so we make sure that the valuations are coming in.

        ' make provision for type 1 report

        If StrComp(M_RPTSET_RPT_TYPE, "Type1") = 0 Or _
            StrComp(M_RPTSET_RPT_TYPE, "Type2") = 0 Or _
            StrComp(M_RPTSET_RPT_TYPE, "Type3") = 0 Or _
            StrComp(M_RPTSET_RPT_TYPE, "Type5") = 0 _
            Then


            ' The path is built from the trimmed code, the same one the selection handler deletes
            ' and openfile uses.
            myfilenamec = DataSubdirectory() & "\CSVUpload\" & Trim(cboname.Text) & ".csv"

            ' For Type2 the shared writer opened by the selection handler is closed first, so the
            ' delete and CreateText on the same file below are not blocked by an open handle.
            If StrComp(M_RPTSET_RPT_TYPE, "Type2") = 0 Then
                closefile()
            End If


            ' Every save replaces the file completely; earlier content is never appended to.
            If File.Exists(myfilenamec) Then
                File.Delete(myfilenamec)
            End If
            sW = File.CreateText(myfilenamec)

            ' now write the headers and write the text
            ' handcode for noofpromptheader

            If M_RPTSET_NOOFPROMPTHEADER = 1 Then
                ' Each prompt value has its commas removed so it stays one field; with a count of
                ' 2, items "A,1" and "B" produce "#A1,B", written below with a trailing comma as
                ' "#A1,B,".
                str_text = "#" & txtitem1.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 2 Then
                str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 3 Then
                str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 4 Then
                str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "")
            End If

            If M_RPTSET_NOOFPROMPTHEADER = 5 Then
                str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "") & "," & txtitem5.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 6 Then
                str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "") & "," & txtitem5.Text.Replace(",", "") & "," & txtitem6.Text.Replace(",", "")
            End If
            ' With a count of 0 no prompt line is written and the file starts with data rows.
            If M_RPTSET_NOOFPROMPTHEADER > 0 Then
                sW.WriteLine(str_text & ",")
            Else

            End If


            Dim str_temp, str_temp2 As String
            i = 0
            ' Rows are read until cell (i, 0) is null or reading it throws past the last row; the
            ' 10000000 bound is only an upper cap.
            Do
                Try
                    If IsDBNull(DataGrid1.Item(i, 0)) Then
                        Exit Do

                    End If
                Catch exc As Exception ' handle other errors
                    Exit Do
                End Try

                str_text = ""
                str_temp2 = ""
                ' The first column of the row is kept in str_temp and passed to getSignedValue as
                ' context for every numeric field in that row.
                str_temp = DataGrid1.Item(i, 0)

                ' Columns 0 to N-2 are written here, each using mapping position j = column + 1,
                ' and the last column is handled after the loop. With N = 4 the loop writes grid
                ' columns 0, 1 and 2 as positions 1, 2 and 3.
                For j = 1 To M_RPTSET_NOOFDETAILS - 1

                    If Not IsDBNull(DataGrid1.Item(i, j - 1)) Then

                        str_temp2 = DataGrid1.Item(i, j - 1)
                        ' Date fields are parsed day-first with the en-GB culture and rewritten as
                        ' dd-MM-yyyy. Text that is not a date is reported and written unchanged.
                        If StrComp(get_datatype(Trim(cboname.Text), j), "D") = 0 Then ' take care of date fields
                            If IsDate(str_temp2) Then

                                Try
                                    str_temp2 = Format(Convert.ToDateTime(str_temp2, New System.Globalization.CultureInfo("en-GB")), "dd-MM-yyyy")

                                Catch ex As Exception
                                    MsgBox("Error found during conversion of date (" & str_temp2 & " ) to dd-mm-yyyy format..." & ex.Message)
                                End Try
                            Else
                                MsgBox("Invalid date found in date field " & str_temp2 & " at pos " & j.ToString)
                            End If
                        End If
                        ' Numeric fields go through getSignedValue, then Format without grouping.
                        ' With 0 decimals the result is an integer, and with 2 decimals 1234.567
                        ' becomes "1234.57". Val turns non-numeric text into 0, and a decimal
                        ' count other than 0 or 2 leaves the text as read.
                        If StrComp(get_datatype(Trim(cboname.Text), j), "N") = 0 Then
                            Try
                                If get_decimalpos(Trim(cboname.Text), j) = 0 Then
                                    str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###############0")
                                End If
                                If get_decimalpos(Trim(cboname.Text), j) = 2 Then
                                    str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###################0.00")
                                End If
                            Catch ex As Exception
                                MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & str_temp2)
                            End Try

                        End If
                        ' A failed item_validate only warns; the row is still written.
                        If item_validate(Trim(cboname.Text), str_temp2, j) = False Then
                            MsgBox("Invalid data in input...")
                        End If
                    Else

                        ' A null cell becomes a single space, so the row keeps its column count.
                        str_temp2 = " "

                    End If
                    ' Removing commas keeps each value in its own column; "1,234" is written as
                    ' "1234".
                    str_temp2 = str_temp2.Replace(",", "")
                    str_text = str_text & str_temp2 & ","
                Next


                ' When the For loop above ends, j equals N, so the type and decimal lookups below
                ' use position N for the last grid column N-1. With N = 1 the loop does not run
                ' and j is also 1.
                If Not IsDBNull(DataGrid1.Item(i, M_RPTSET_NOOFDETAILS - 1)) Then

                    str_temp2 = DataGrid1.Item(i, M_RPTSET_NOOFDETAILS - 1)
                    If StrComp(get_datatype(Trim(cboname.Text), j), "D") = 0 Then ' take care of date fields
                        If IsDate(str_temp2) Then

                            Try
                                str_temp2 = Format(Convert.ToDateTime(str_temp2, New System.Globalization.CultureInfo("en-GB")), "dd-MM-yyyy")

                            Catch ex As Exception
                                MsgBox("Error found during conversion of date (" & str_temp2 & " ) to dd-mm-yyyy format..." & ex.Message)
                            End Try
                        Else
                            MsgBox("Invalid date found in date field " & str_temp2 & " at pos " & j.ToString)
                        End If
                    End If
                    If StrComp(get_datatype(Trim(cboname.Text), j), "N") = 0 Then
                        Try
                            If get_decimalpos(Trim(cboname.Text), j) = 0 Then
                                str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###############0")
                            End If
                            If get_decimalpos(Trim(cboname.Text), j) = 2 Then
                                str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###################0.00")
                            End If
                        Catch ex As Exception
                            MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & str_temp2)
                        End Try

                    End If
                    If item_validate(Trim(cboname.Text), str_temp2, M_RPTSET_NOOFDETAILS) = False Then
                    End If
                Else

                    str_temp2 = " "

                End If
                str_temp2 = str_temp2.Replace(",", "")
                str_text = str_text & str_temp2


                ' The last value gets no trailing comma, unlike the prompt line.
                sW.WriteLine(str_text)
                i = i + 1
            Loop Until i > 10000000

            ' Type3 adds one "##" line for each of the secondary and tertiary pointers. Each line
            ' holds the second element of the first reports_parm entry, among indexes 1 to 40000,
            ' whose trimmed first element equals the pointer.
            If StrComp(M_RPTSET_RPT_TYPE, "Type3") = 0 Then
                ' for type 3 we need to write another line to the csvfile which is the
                ' adjustment piece.
                ' first determine what table code to use
                Dim j As Integer
                ' " " is what the loader stores for a null pointer, so a report without that table
                ' skips the lookup.
                If StrComp(M_RPTSET_SEC_TBL_PARM_PTR, " ") <> 0 Then
                    '  find the alternate table and write the out put
                    j = 1
                    Do
                        If StrComp(reports_parm(1, j), "") <> 0 Then
                            If StrComp(reports_parm(1, j).Trim, M_RPTSET_SEC_TBL_PARM_PTR) = 0 Then
                                ' The pointer variable is replaced by the looked-up value before
                                ' it is written.
                                M_RPTSET_SEC_TBL_PARM_PTR = reports_parm(2, j).Trim
                                sW.WriteLine("##" & M_RPTSET_SEC_TBL_PARM_PTR.Trim)
                                Exit Do
                            End If
                        End If
                        j = j + 1
                    Loop Until j > 40000

                End If
                If StrComp(M_RPTSET_TER_TBL_PARM_PTR, " ") <> 0 Then
                    '  find the alternate table and write the out put
                    j = 1
                    Do
                        If StrComp(reports_parm(1, j), "") <> 0 Then
                            If StrComp(reports_parm(1, j).Trim, M_RPTSET_TER_TBL_PARM_PTR) = 0 Then
                                M_RPTSET_TER_TBL_PARM_PTR = reports_parm(2, j).Trim
                                sW.WriteLine("##" & M_RPTSET_TER_TBL_PARM_PTR.Trim)
                                Exit Do
                            End If
                        End If
                        j = j + 1
                    Loop Until j > 40000

                End If
            End If
            ' The message appears before Flush and Close, so the file on disk is complete only
            ' after the writer is closed on the next lines.
            MsgBox(" Saved......")
            sW.Flush()
            sW.Close()

        End If
        ' Type4 builds the file from the row-major column count and writes cells as they are, with
        ' no date, numeric or validation handling.
        If StrComp(M_RPTSET_RPT_TYPE, "Type4") = 0 Then ' uses row major for data interchange
            myfilename = DataSubdirectory() & "\CSVUpload\" & Trim(cboname.Text) & ".csv"
            If File.Exists(myfilename) Then
                File.Delete(myfilename)
            End If
            Dim sW2 As IO.StreamWriter
            Dim str_temp2 As String
            ' Like the other types, Type4 deletes any existing file and creates a new one on each
            ' save.
            sW2 = File.CreateText(myfilename)

            ' now write the headers and write the text
            ' handcode for noofpromptheader

            If M_RPTSET_NOOFPROMPTHEADER = 1 Then
                str_text2 = "#" & txtitem1.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 2 Then
                str_text2 = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 3 Then
                str_text2 = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 4 Then
                str_text2 = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "")
            End If

            If M_RPTSET_NOOFPROMPTHEADER = 5 Then
                str_text2 = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "") & "," & txtitem5.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER = 6 Then
                str_text2 = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "") & "," & txtitem5.Text.Replace(",", "") & "," & txtitem6.Text.Replace(",", "")
            End If
            If M_RPTSET_NOOFPROMPTHEADER > 0 Then
                sW2.WriteLine(str_text2 & ",")
            Else

            End If

            i = 0
            Do
                Try
                    If IsDBNull(DataGrid1.Item(i, 0)) Then
                        Exit Do

                    End If
                Catch exc As Exception ' handle other errors
                    Exit Do
                End Try

                str_text2 = ""
                str_temp2 = ""

                ' Same split as above: columns 0 to NOOFROWMAJOR-2 in the loop, then the last
                ' column after it.
                For j = 1 To M_RPTSET_NOOFROWMAJOR - 1

                    If Not IsDBNull(DataGrid1.Item(i, j - 1)) Then

                        str_temp2 = DataGrid1.Item(i, j - 1)

                    Else

                        str_temp2 = " "

                    End If
                    str_temp2 = str_temp2.Replace(",", "")
                    str_text2 = str_text2 & str_temp2 & ","
                Next


                If Not IsDBNull(DataGrid1.Item(i, M_RPTSET_NOOFROWMAJOR - 1)) Then

                    str_temp2 = DataGrid1.Item(i, M_RPTSET_NOOFROWMAJOR - 1)

                Else

                    str_temp2 = " "

                End If
                str_temp2 = str_temp2.Replace(",", "")
                str_text2 = str_text2 & str_temp2


                ' One line per grid row; reading stops at the first null or unreadable first cell.
                sW2.WriteLine(str_text2)
                i = i + 1
            Loop Until i > 10000000

            MsgBox(" Saved......")
            sW2.Flush()
            sW2.Close()

        End If

    End Sub

    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
    End Sub

    Private Sub txtscreen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtscreen.TextChanged
        If Val(txtscreen.Text) = 1 Then
        End If
    End Sub

    ''' <summary>
    ''' Next handler for Type2 breakdowns: appends a prompt line and the current grid rows to the
    ''' CSV that the selection handler opened through sW. It then clears the prompts and reloads the
    ''' grid for the next breakdown, and after the last breakdown it closes the file.
    ''' </summary>
    Private Sub cmdnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnext.Click
        Dim str_text, str_temp, str_temp2 As String
        If Not IsListedReport() Then
            MsgBox("Pls select a report...")
            Return
        End If
        ' The count comes from txtscreen; Val of an empty or non-numeric box is 0, so Next is
        ' refused unless there are at least two breakdowns.
        If Val(txtscreen.Text) <= 1 Then
            MsgBox("You cannot advance beyond this breakdown , because no of breakdown is not more than 1...")
            Return
        End If
        ' With a count of 3, the first press shows "2 / 3", and the third press raises the counter
        ' to 4, which passes the check at the end and closes the file after three written blocks.
        cur_no_of_breakdown = cur_no_of_breakdown + 1
        lblcurrent.Text = cur_no_of_breakdown.ToString & " / " & txtscreen.Text
        If M_RPTSET_NOOFPROMPTHEADER = 1 Then
            str_text = "#" & txtitem1.Text.Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 2 Then
            str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 3 Then
            str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 4 Then
            str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 5 Then
            str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "") & "," & txtitem5.Text.Replace(",", "")
        End If
        If M_RPTSET_NOOFPROMPTHEADER = 6 Then
            str_text = "#" & txtitem1.Text.Replace(",", "") & "," & txtitem2.Text.Replace(",", "") & "," & txtitem3.Text.Replace(",", "") & "," & txtitem4.Text.Replace(",", "") & "," & txtitem5.Text.Replace(",", "") & "," & txtitem6.Text.Replace(",", "")
        End If

        ' The prompt line is written whatever the prompt count is, unlike Save, which skips it
        ' when the count is 0.
        sW.WriteLine(str_text & ",")

        i = 0
        Do
            Try
                If IsDBNull(DataGrid1.Item(i, 0)) Then
                    Exit Do

                End If
            Catch exc As Exception ' handle other errors
                Exit Do
            End Try

            str_text = ""
            str_temp2 = ""
            str_temp = DataGrid1.Item(i, 0)

            ' Inside the loop only numeric fields are reformatted; other values, dates included,
            ' are written as read.
            For j = 1 To M_RPTSET_NOOFDETAILS - 1

                If Not IsDBNull(DataGrid1.Item(i, j - 1)) Then
                    If StrComp(get_datatype(Trim(cboname.Text), j), "N") = 0 Then ' take care of numeric format
                        str_temp2 = DataGrid1.Item(i, j - 1)
                        Try
                            If get_decimalpos(Trim(cboname.Text), j) = 0 Then
                                str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###############0")
                            End If
                            If get_decimalpos(Trim(cboname.Text), j) = 2 Then
                                str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###################0.00")
                            End If
                        Catch ex As Exception
                            MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & str_temp2)
                        End Try

                    Else
                        ' Keep this value and default to this if not numeric for now
                        str_temp2 = DataGrid1.Item(i, j - 1)
                    End If
                Else

                    str_temp2 = " "

                End If
                str_temp2 = str_temp2.Replace(",", "")
                str_text = str_text & str_temp2 & ","
            Next


            ' j equals NOOFDETAILS after the loop, so the last column is checked for both date and
            ' numeric formatting at that position.
            If Not IsDBNull(DataGrid1.Item(i, M_RPTSET_NOOFDETAILS - 1)) Then

                str_temp2 = DataGrid1.Item(i, M_RPTSET_NOOFDETAILS - 1)
                If StrComp(get_datatype(Trim(cboname.Text), j), "D") = 0 Then ' take care of date fields
                    If IsDate(str_temp2) Then

                        Try
                            str_temp2 = Format(Convert.ToDateTime(str_temp2, New System.Globalization.CultureInfo("en-GB")), "dd-MM-yyyy")

                        Catch ex As Exception
                            MsgBox("Error found during conversion of date (" & str_temp2 & " ) to dd-mm-yyyy format..." & ex.Message)
                        End Try
                    Else
                        MsgBox("Invalid date found in date field " & str_temp2 & " at pos " & j.ToString)
                    End If
                End If
                If StrComp(get_datatype(Trim(cboname.Text), j), "N") = 0 Then
                    Try
                        If get_decimalpos(Trim(cboname.Text), j) = 0 Then
                            str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###############0")
                        End If
                        If get_decimalpos(Trim(cboname.Text), j) = 2 Then
                            str_temp2 = Format(getSignedValue(Trim(cboname.Text), str_temp, Val(str_temp2)), "###################0.00")
                        End If
                    Catch ex As Exception
                        MsgBox("Unexpected data - numeric value expected at position " & j.ToString & " val = " & str_temp2)
                    End Try

                End If
            Else

                str_temp2 = " "

            End If
            str_temp2 = str_temp2.Replace(",", "")
            str_text = str_text & str_temp2


            ' Lines go to the shared writer and stay buffered until closefile runs at the end of
            ' the breakdowns.
            sW.WriteLine(str_text)
            i = i + 1
        Loop Until i > 10000000
        MsgBox(" Saved......")

        ' Prompts are cleared so the next breakdown's header values are typed fresh.
        txtitem1.Text = ""
        txtitem2.Text = ""
        txtitem3.Text = ""
        txtitem4.Text = ""
        txtitem5.Text = ""
        txtitem6.Text = ""

        ' Reloads the grid from the local table named by the code, ready for the next breakdown's
        ' data.
        Dim datacon As New OleDb.OleDbConnection(global_cnn_str)
        Dim datadap As New OleDb.OleDbDataAdapter
        Dim datatab As New DataTable
        datacon.Open()
        Try
            datadap.SelectCommand = New OleDb.OleDbCommand("Select * from " & Trim(cboname.Text), datacon)
            datadap.TableMappings.Add("Table", "data_table2")
            datadap.Fill(datatab)
            Me.DataGrid1.DataSource = datatab
        Catch

            MsgBox("Error pls check the base table if it exist..." & Err.Description)

        Finally
        End Try
        ' Val("3") = 3, so the file is closed once the counter passes the breakdown count. The
        ' counter then returns to 1 and Next is disabled, which makes Button2 skip the save.
        If cur_no_of_breakdown > Val(txtscreen.Text) Then
            MsgBox("Breakdown completed proceed with conversion...")
            cur_no_of_breakdown = 1
            cmdnext.Enabled = False
            lblcurrent.Text = ""
            closefile()


        Else

        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' convert the data into xml 
        If Not IsListedReport() Then
            MsgBox("Pls select a report...")
            Return
        End If
        ' save the data first before convert, but not over the breakdowns that >>Next has completed
        If StrComp(M_RPTSET_RPT_TYPE, "Type2") <> 0 Or cmdnext.Enabled Then Call Button1_Click(sender, e)
        ' ConvertToXML receives the combo text as shown, without the trimming the other handlers
        ' apply to the code.
        ConvertToXML(cboname.Text)

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' validate the xml against its schema 
        If Not IsListedReport() Then
            MsgBox("Pls select a report...")
            Return
        End If
        Dim xmlFile As String
        ' The XML is looked up in a folder named by AS_AT under XMLOutput, the same path Button6
        ' displays.
        xmlFile = DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & cboname.Text.Trim & ".xml"
        Dim tr As New Xml.XmlTextReader(xmlFile)
        ' Creating an XmlValidatingReader
        Dim xvr As New Xml.XmlValidatingReader(tr)


        Dim xmlDoc As New Xml.XmlDocument()

        Me.Cursor = Cursors.WaitCursor
        Me.Refresh()


        Dim schemaFile As String
        Try
            ' The schema file name comes from the report's RPTSCHEMA setting and is added for the
            ' empty target namespace. A failure to add it is reported, and loading still goes
            ' ahead.
            schemaFile = DataSubdirectory() & "\SCHEMAS\" & M_RPTSET_RPTSCHEMA & ".xsd"

            xvr.Schemas.Add("", schemaFile)
        Catch exc As Exception
            MsgBox(exc.Message)
        End Try




        Try
            ' Loading the document pulls every node through the validating reader, so the whole
            ' file is checked. With no validation handler attached, the first schema error is
            ' raised as an exception and reported in the catch.
            xmlDoc.Load(xvr)
            MsgBox("XML File Succesfully vaildated......")

        Catch exc As Exception
            MsgBox("Error during Validation of schema...." & Err.Description)

        End Try
        ' The cursor is restored after both outcomes because the load error is caught above.
        Me.Cursor = Cursors.Default
        tr.Close()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' view the xml data
        If StrComp(cboname.Text, "") = 0 Or Not IsListedReport() Then
            MsgBox("Pls select a report...")
            Return
        End If

        Dim myfilename As String
        myfilename = DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & cboname.Text.Trim & ".xml"
        ' A missing file is reported before ReadXml, which would otherwise throw.
        If File.Exists(myfilename) = False Then
            MsgBox("File cannot be located...")
            Return
        End If


        Dim ds As New DataSet()
        ' ReadXml infers tables from the XML structure, and the grid shows the resulting DataSet.
        ds.ReadXml(DataSubdirectory() & "\XMLOutput\" & AS_AT & "\" & cboname.Text.Trim & ".xml")
        Me.DataGrid1.DataSource = ds


    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        ' The selected code is passed to the sample form through the shared SampleReportName
        ' before that form is created and shown.
        SampleReportName = cboname.Text
        CurrentForm = New sample()
        CurrentForm.Show()

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

End Class
