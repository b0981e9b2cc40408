' Lists the rows of the efass_rptset table in a grid, copies whichever row the user moves to into
' a set of edit fields, and writes the fields back either as an UPDATE keyed on the report code
' (Button2) or as a new row via an INSERT (Button5). The grid is filled on load and on Button1
' from the Jet file efass.mdb under DataSubdirectory(), while saves and lookups go through
' global_cnn_str with execute_noaffected and execute_reader. Selecting a row locks the code field,
' and Button4 clears every field, unlocks the code for a new entry and refills the set-id list
' from Efass_rptgroup. Picking a set id shows its description in lblsetid. Every typed value
' reaches the database as literal SQL text built by concatenation, with SqlText doubling embedded
' quotes.
Imports System.Data.OleDb
Partial Public Class SetUp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Jet 4.0 connection text pointing at Database\efass.mdb below DataSubdirectory(); it is
    ''' rebuilt on every grid load, and the same field is overwritten by the refresh button.
    ''' </summary>
    Private connect_string As String
    Private db_connection As OleDbConnection
    ''' <summary>
    ''' Adapter and table used only by the initial load; the refresh button declares locals with the
    ''' same names, so each refresh starts from a fresh adapter and an empty table.
    ''' </summary>
    Private data_adapter As OleDbDataAdapter = New OleDbDataAdapter()
    Private data_set As DataSet = New DataSet()
    Private data_table As DataTable = New DataTable()
    ''' <summary>
    ''' Shared statement text: the load and refresh handlers set it to the select text, and Button5
    ''' rebuilds it as the full INSERT statement before executing it.
    ''' </summary>
    Private ssql1 As String

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a '...' SQL literal, e.g. O'Brien
    ''' becomes O''Brien and the literal reads 'O''Brien'.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

    ''' <summary>
    ''' Opens the database file and fills the grid with every efass_rptset row in table column
    ''' order, which the row-selection handler relies on when it reads cells by index.
    ''' </summary>
    Private Sub SetUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        connect_string = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DataSubdirectory() & "\Database\efass.mdb"
        db_connection = New OleDbConnection(connect_string)
        db_connection.Open()
        ssql1 = "Select * from efass_rptset"
        Try
            data_adapter.SelectCommand = New OleDb.OleDbCommand("SELECT * FROM efass_rptset", db_connection)
            data_adapter.UpdateCommand = New OleDb.OleDbCommand("SELECT * FROM efass_rptset", db_connection)
            data_adapter.TableMappings.Add("Table", "efass_rptset")
            ' The adapter maps the "Table" source to efass_rptset, and the rows land in
            ' data_table, which the grid then displays.
            data_adapter.Fill(data_table)
            ' The grid holds its own reference to the table, so clearing the field two lines below
            ' does not empty the grid.
            DataGrid1.DataSource = data_table
            data_adapter.Dispose()
            data_table = Nothing
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Reloads the grid from the database so rows added or changed by Button2 or Button5 become
    ''' visible; the statements are the same as on load.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim data_adapter As OleDbDataAdapter = New OleDbDataAdapter()
        Dim data_set As DataSet = New DataSet()
        Dim data_table As DataTable = New DataTable()
        connect_string = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DataSubdirectory() & "\Database\efass.mdb"
        db_connection = New OleDbConnection(connect_string)

        db_connection.Open()
        ssql1 = "Select * from efass_rptset"
        Try
            data_adapter.SelectCommand = New OleDb.OleDbCommand("SELECT * FROM efass_rptset", db_connection)
            data_adapter.UpdateCommand = New OleDb.OleDbCommand("SELECT * FROM efass_rptset", db_connection)
            data_adapter.TableMappings.Add("Table", "efass_rptset")
            data_adapter.Fill(data_table)
            DataGrid1.DataSource = data_table
            data_adapter.Dispose()
            data_table = Nothing
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Closes the form without saving anything still in the edit fields.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub

    ''' <summary>
    ''' Saves the edit fields over the existing row whose trimmed RPTCODE equals the trimmed code
    ''' field, building one UPDATE statement in the same column order the grid shows.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim res As Integer
        Dim ssql As String
        ' Only a completely empty code stops the save; a code of spaces still runs the UPDATE,
        ' which then matches on the empty trimmed code.
        If TXTCODE.Text = "" Then
            MsgBox("Nothing to save....")
        Else
            ' Each text column is added as name = 'escaped value', followed by a comma; a field
            ' containing a single space (which is how the row loader shows a null cell) is written
            ' back as a single space.
            ssql = " Update efass_rptset  Set "

            If IsDBNull(TXTRPTDESC.Text) Then
                ssql = ssql & "rpt_desc = ' ', "
            Else
                ssql = ssql & "rpt_desc = '" & SqlText(TXTRPTDESC.Text) & "', "
            End If

            If IsDBNull(TXTSCHEMA.Text) Then
                ssql = ssql & "rptschema = ' ', "
            Else
                ssql = ssql & "rptschema = '" & SqlText(TXTSCHEMA.Text) & "', "
            End If

            If IsDBNull(TXTRSB.Text) Then
                ssql = ssql & "  rpt_rsb = ' ', "
            Else
                ssql = ssql & "  rpt_rsb = '" & SqlText(TXTRSB.Text) & "', "
            End If

            If IsDBNull(TXTMO.Text) Then
                ssql = ssql & "  rpt_mo = ' ', "
            Else
                ssql = ssql & "  rpt_mo = '" & SqlText(TXTMO.Text) & "', "
            End If

            If IsDBNull(CBOSETID.Text) Then
                ssql = ssql & "  setid = ' ', "
            Else
                ssql = ssql & "  setid = '" & SqlText(CBOSETID.Text) & "', "
            End If

            If IsDBNull(TXTEXTSOURCE.Text) Then
                ssql = ssql & "  extsource = ' ', "
            Else
                ssql = ssql & "  extsource = '" & SqlText(TXTEXTSOURCE.Text) & "', "
            End If

            If IsDBNull(TXTDATASOURCE.Text) Then
                ssql = ssql & "  datasource = ' ', "
            Else
                ssql = ssql & "  datasource = '" & SqlText(TXTDATASOURCE.Text) & "', "
            End If

            If IsDBNull(TXTUSERID.Text) Then
                ssql = ssql & "  userid = ' ', "
            Else
                ssql = ssql & "  userid = '" & SqlText(TXTUSERID.Text) & "', "
            End If

            If IsDBNull(TXTPASSWORD.Text) Then
                ssql = ssql & "  [password] = ' ', "
            Else
                ssql = ssql & "  [password] = '" & SqlText(TXTPASSWORD.Text) & "', "
            End If

            If IsDBNull(TXTSQLQUERY.Text) Then
                ssql = ssql & "  SQLQUERY = ' ', "
            Else
                ssql = ssql & "  SQLQUERY = '" & SqlText(TXTSQLQUERY.Text) & "', "
            End If

            If IsDBNull(TXTDATABASE.Text) Then
                ssql = ssql & "  [DATABASE] = ' ', "
            Else
                ssql = ssql & "  [DATABASE] = '" & SqlText(TXTDATABASE.Text) & "', "
            End If

            If IsDBNull(TXTRPTTYPE.Text) Then
                ssql = ssql & " RPT_TYPE = ' ', "
            Else
                ssql = ssql & " RPT_TYPE = '" & SqlText(TXTRPTTYPE.Text) & "', "
            End If

            ' Numeric columns: a blank or all-space field becomes 0, otherwise Val takes the
            ' leading number, e.g. "12" gives 12, "7 rows" gives 7 and "abc" gives 0, so the SQL
            ' always receives a numeric literal here.
            If IsDBNull(txtnoofdetails.Text) Or Trim(txtnoofdetails.Text) = "" Then
                ssql = ssql & " NOOFDETAILS = 0 , "
            Else
                ssql = ssql & " NOOFDETAILS = " & Val(txtnoofdetails.Text) & ", "
            End If

            If IsDBNull(txtnoofheaders.Text) Or Trim(txtnoofheaders.Text) = "" Then
                ssql = ssql & " NOOFHEADERS = 0  , "
            Else
                ssql = ssql & " NOOFHEADERS = " & Val(txtnoofheaders.Text) & ", "
            End If

            If IsDBNull(TXTSCREEN1.Text) Then
                ssql = ssql & " SCREENDISPLAY1 = ' ', "
            Else
                ssql = ssql & " SCREENDISPLAY1 = '" & SqlText(TXTSCREEN1.Text) & "', "
            End If

            If IsDBNull(TXTSCREEN2.Text) Then
                ssql = ssql & " SCREENDISPLAY2 = ' ', "
            Else
                ssql = ssql & " SCREENDISPLAY2 = '" & SqlText(TXTSCREEN2.Text) & "', "
            End If

            If IsDBNull(TXTPROMPTHEADER.Text) Or Trim(TXTPROMPTHEADER.Text) = "" Then
                ssql = ssql & " NOOFPROMPTHEADER = 0 , "
            Else
                ssql = ssql & " NOOFPROMPTHEADER = " & Val(TXTPROMPTHEADER.Text) & ", "
            End If

            If IsDBNull(TXTPRYTABLE.Text) Then
                ssql = ssql & " PRIMARYTABLE = ' ', "
            Else
                ssql = ssql & " PRIMARYTABLE = '" & SqlText(TXTPRYTABLE.Text) & "', "
            End If

            If IsDBNull(TXTHISTTABLE.Text) Then
                ssql = ssql & " HISTORYTABLE = ' ', "
            Else
                ssql = ssql & " HISTORYTABLE = '" & SqlText(TXTHISTTABLE.Text) & "', "
            End If

            If IsDBNull(TXTSECTABLE.Text) Then
                ssql = ssql & " SEC_TABLE = ' ', "
            Else
                ssql = ssql & " SEC_TABLE = '" & SqlText(TXTSECTABLE.Text) & "', "
            End If

            If IsDBNull(TXTTERTABLE.Text) Then
                ssql = ssql & " TER_TABLE = ' ', "
            Else
                ssql = ssql & " TER_TABLE = '" & SqlText(TXTTERTABLE.Text) & "', "
            End If

            If IsDBNull(TXTPRYPTR.Text) Then
                ssql = ssql & " PRI_TBL_PARM_PTR = ' ', "
            Else
                ssql = ssql & " PRI_TBL_PARM_PTR = '" & SqlText(TXTPRYPTR.Text) & "', "
            End If

            If IsDBNull(TXTSECPTR.Text) Then
                ssql = ssql & " SEC_TBL_PARM_PTR = '', "
            Else
                ssql = ssql & " SEC_TBL_PARM_PTR = '" & SqlText(TXTSECPTR.Text) & "', "
            End If

            If IsDBNull(TXTTERPTR.Text) Then
                ssql = ssql & " TER_TBL_PARM_PTR = ' ', "
            Else
                ssql = ssql & " TER_TBL_PARM_PTR = '" & SqlText(TXTTERPTR.Text) & "', "
            End If

            ' The last assignment carries no trailing comma, because the WHERE clause follows
            ' directly.
            If IsDBNull(TXTROWMAJOR.Text) Or Trim(TXTROWMAJOR.Text) = "" Then
                ssql = ssql & " NOOFROWMAJOR =  0 "
            Else
                ssql = ssql & " NOOFROWMAJOR = " & Val(TXTROWMAJOR.Text)
            End If

            ' Both sides are trimmed, so a typed " R1 " matches a stored "R1 " and the WHERE reads
            ' TRIM(RPTCODE) = 'R1'.
            ssql = ssql & " WHERE  TRIM(RPTCODE) = '" & SqlText(Trim(Me.TXTCODE.Text)) & "'"

            Try
                ' The result is compared with 1: exactly one changed row counts as saved, while 0
                ' (no such code) or more than 1 shows the statement text and writes it to the
                ' debug output.
                res = execute_noaffected(global_cnn_str, ssql)
                If res = 1 Then
                    MsgBox("Record Saved...")
                Else
                    MsgBox("Could not update record..." & ssql)
                    Debug.Write(ssql)
                End If
            Catch ex As Exception
                MsgBox("Error encountered ( " & ex.Message & ") in your application...")
            End Try

        End If

    End Sub

    Private Sub DataGrid1_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid1.Navigate

    End Sub

    Private Sub DataGrid1_SystemColorsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.SystemColorsChanged

    End Sub

    ''' <summary>
    ''' Fires on every cell move, including moves within one row, and each time refills all edit
    ''' fields from the current row; column k of the grid is column k of efass_rptset because the
    ''' grid was filled with SELECT *.
    ''' </summary>
    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
        Dim i As Integer

        i = DataGrid1.CurrentRowIndex
        ' Column 0 holds the report code; appending "" makes the cell value a string before it
        ' goes into the code field.
        Dim reportcode As String = DataGrid1(i, 0) & ""
        TXTCODE.Text = reportcode
        ' The code field is locked once a row is chosen so that Button2 updates the same row that
        ' was loaded; clear_scr unlocks it again.
        TXTCODE.Enabled = False
        Dim m_dr As OleDb.OleDbDataReader

        ' A null cell is shown as a single space instead of being assigned directly to Text.
        If IsDBNull(DataGrid1(i, 1)) = True Then
            TXTRPTDESC.Text = " "
        Else
            TXTRPTDESC.Text = DataGrid1(i, 1)
        End If

        If IsDBNull(DataGrid1(i, 2)) = True Then
            TXTSCHEMA.Text = " "
        Else
            TXTSCHEMA.Text = DataGrid1(i, 2)
        End If

        If IsDBNull(DataGrid1(i, 3)) = True Then
            TXTRSB.Text = " "
        Else
            TXTRSB.Text = DataGrid1(i, 3)
        End If

        If IsDBNull(DataGrid1(i, 4)) = True Then
            TXTMO.Text = " "
        Else
            TXTMO.Text = DataGrid1(i, 4)
        End If

        If IsDBNull(DataGrid1(i, 5)) = True Then
            CBOSETID.Text = " "
        Else
            CBOSETID.Text = DataGrid1(i, 5)
        End If

        If IsDBNull(DataGrid1(i, 6)) = True Then
            TXTEXTSOURCE.Text = " "
        Else
            TXTEXTSOURCE.Text = DataGrid1(i, 6)
        End If

        If IsDBNull(DataGrid1(i, 7)) = True Then
            TXTDATASOURCE.Text = " "
        Else
            TXTDATASOURCE.Text = DataGrid1(i, 7)
        End If

        If IsDBNull(DataGrid1(i, 8)) = True Then
            TXTUSERID.Text = " "
        Else
            TXTUSERID.Text = DataGrid1(i, 8)
        End If

        If IsDBNull(DataGrid1(i, 9)) = True Then
            TXTPASSWORD.Text = " "
        Else
            TXTPASSWORD.Text = DataGrid1(i, 9)
        End If

        If IsDBNull(DataGrid1(i, 10)) = True Then
            TXTSQLQUERY.Text = " "
        Else
            TXTSQLQUERY.Text = DataGrid1(i, 10)
        End If
        If IsDBNull(DataGrid1(i, 11)) = True Then
            TXTDATABASE.Text = " "
        Else
            TXTDATABASE.Text = DataGrid1(i, 11)
        End If

        If IsDBNull(DataGrid1(i, 12)) = True Then
            TXTRPTTYPE.Text = " "
        Else
            TXTRPTTYPE.Text = DataGrid1(i, 12)
        End If
        ' Columns 13, 14, 17 and 25 are the numeric ones; a null shows as " ", and the Trim test
        ' in both save handlers turns that space back into 0.
        If IsDBNull(DataGrid1(i, 13)) = True Then
            txtnoofdetails.Text = " "
        Else
            txtnoofdetails.Text = DataGrid1(i, 13)
        End If

        If IsDBNull(DataGrid1(i, 14)) = True Then
            txtnoofheaders.Text = " "
        Else
            txtnoofheaders.Text = DataGrid1(i, 14)
        End If

        If IsDBNull(DataGrid1(i, 15)) = True Then
            TXTSCREEN1.Text = " "
        Else
            TXTSCREEN1.Text = DataGrid1(i, 15)
        End If

        If IsDBNull(DataGrid1(i, 16)) = True Then
            TXTSCREEN2.Text = " "
        Else
            TXTSCREEN2.Text = DataGrid1(i, 16)
        End If

        If IsDBNull(DataGrid1(i, 17)) = True Then
            TXTPROMPTHEADER.Text = " "
        Else
            TXTPROMPTHEADER.Text = DataGrid1(i, 17)
        End If

        If IsDBNull(DataGrid1(i, 18)) = True Then
            TXTPRYTABLE.Text = " "
        Else
            TXTPRYTABLE.Text = DataGrid1(i, 18)
        End If

        If IsDBNull(DataGrid1(i, 19)) = True Then
            TXTHISTTABLE.Text = " "
        Else
            TXTHISTTABLE.Text = DataGrid1(i, 19)
        End If

        If IsDBNull(DataGrid1(i, 20)) = True Then
            TXTSECTABLE.Text = " "
        Else
            TXTSECTABLE.Text = DataGrid1(i, 20)
        End If


        If IsDBNull(DataGrid1(i, 21)) = True Then
            TXTTERTABLE.Text = " "
        Else
            TXTTERTABLE.Text = DataGrid1(i, 21)
        End If


        If IsDBNull(DataGrid1(i, 22)) = True Then
            TXTPRYPTR.Text = " "
        Else
            TXTPRYPTR.Text = DataGrid1(i, 22)
        End If

        If IsDBNull(DataGrid1(i, 23)) = True Then
            TXTSECPTR.Text = " "
        Else
            TXTSECPTR.Text = DataGrid1(i, 23)
        End If

        If IsDBNull(DataGrid1(i, 24)) = True Then
            TXTTERPTR.Text = " "
        Else
            TXTTERPTR.Text = DataGrid1(i, 24)
        End If
        If IsDBNull(DataGrid1(i, 25)) = True Then
            TXTROWMAJOR.Text = " "
        Else
            TXTROWMAJOR.Text = DataGrid1(i, 25)
        End If

    End Sub
    ''' <summary>
    ''' Resets the form for a new report: every edit field is emptied, the code field is unlocked,
    ''' lblsetid shows "-" and the set-id list is reloaded from Efass_rptgroup.
    ''' </summary>
    Function clear_scr()
        TXTCODE.Enabled = True
        TXTCODE.Text = ""
        TXTRPTDESC.Text = ""
        TXTSCHEMA.Text = ""
        TXTRSB.Text = ""
        TXTMO.Text = ""
        TXTEXTSOURCE.Text = ""
        TXTDATASOURCE.Text = ""
        TXTUSERID.Text = ""
        TXTPASSWORD.Text = ""
        TXTSQLQUERY.Text = ""
        TXTDATABASE.Text = ""
        TXTRPTTYPE.Text = ""
        CBOSETID.Text = ""
        lblsetid.Text = "-"
        txtnoofdetails.Text = ""
        txtnoofheaders.Text = ""
        TXTSCREEN1.Text = ""
        TXTSCREEN2.Text = ""
        TXTPROMPTHEADER.Text = ""
        TXTPRYTABLE.Text = ""
        TXTHISTTABLE.Text = ""
        TXTSECTABLE.Text = ""
        TXTTERTABLE.Text = ""
        TXTPRYPTR.Text = ""
        TXTSECPTR.Text = ""
        TXTTERPTR.Text = ""
        TXTROWMAJOR.Text = ""

        ' Opens its own connection on global_cnn_str for the set-id list, independent of the
        ' grid's connection to the file under DataSubdirectory().
        Dim cnn As New OleDbConnection(global_cnn_str)
        Dim dr As OleDbDataReader
        cnn.Open()
        dr = execute_reader("select setid,description from Efass_rptgroup", cnn)
        ' Items are cleared first so repeated clears do not add the same set ids again.
        CBOSETID.Items.Clear()
        While dr.Read
            ' Only the setid column is used; null set ids are skipped, and the description column
            ' selected alongside it is ignored here.
            If Not IsDBNull(dr(0)) Then
                CBOSETID.Items.Add(dr(0))
            End If
        End While

        cnn.Close()


    End Function

    ''' <summary>
    ''' Clears the form ready for a new report code, which Button5 then inserts.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        clear_scr()
    End Sub

    ''' <summary>
    ''' Inserts the edit fields as a new efass_rptset row using a VALUES list with no column names,
    ''' so the values must follow the table's column order exactly, the same order the grid shows by
    ''' index.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ssql1 = " INSERT INTO efass_rptset  VALUES ( "

        ' Unlike the UPDATE, the code is trimmed for this check, so a code of spaces only is
        ' rejected and nothing is executed.
        If IsDBNull(TXTCODE.Text) = True Or Trim(TXTCODE.Text) = "" Then
            MsgBox("Report code cannot be blank....")
        Else
            ' The code is stored as typed, surrounding spaces included; later updates still find
            ' it because they compare trimmed values.
            ssql1 = ssql1 & "'" & SqlText(TXTCODE.Text) & "', "
            If IsDBNull(TXTRPTDESC.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTRPTDESC.Text) & "', "
            End If

            If IsDBNull(TXTSCHEMA.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTSCHEMA.Text) & "', "
            End If


            If IsDBNull(TXTRSB.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTRSB.Text) & "', "
            End If

            If IsDBNull(TXTMO.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTMO.Text) & "', "
            End If


            If IsDBNull(CBOSETID.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(CBOSETID.Text) & "', "
            End If


            If IsDBNull(TXTEXTSOURCE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTEXTSOURCE.Text) & "', "
            End If

            If IsDBNull(TXTDATASOURCE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTDATASOURCE.Text) & "', "
            End If

            If IsDBNull(TXTUSERID.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTUSERID.Text) & "', "
            End If

            If IsDBNull(TXTPASSWORD.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTPASSWORD.Text) & "', "
            End If


            If IsDBNull(TXTSQLQUERY.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTSQLQUERY.Text) & "', "
            End If

            If IsDBNull(TXTDATABASE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTDATABASE.Text) & "', "
            End If

            If IsDBNull(TXTRPTTYPE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTRPTTYPE.Text) & "', "
            End If

            ' Same rule as in the UPDATE: blank gives 0, otherwise Val, e.g. "3.5" gives 3.5 and
            ' "x" gives 0.
            If IsDBNull(txtnoofdetails.Text) Or Trim(txtnoofdetails.Text) = "" Then
                ssql1 = ssql1 & " 0 , "
            Else
                ssql1 = ssql1 & Val(txtnoofdetails.Text) & ", "
            End If

            If IsDBNull(txtnoofheaders.Text) Or Trim(txtnoofheaders.Text) = "" Then
                ssql1 = ssql1 & " 0 , "
            Else
                ssql1 = ssql1 & Val(txtnoofheaders.Text) & ", "
            End If

            If IsDBNull(TXTSCREEN1.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTSCREEN1.Text) & "', "
            End If

            If IsDBNull(TXTSCREEN2.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTSCREEN2.Text) & "', "
            End If

            If IsDBNull(TXTPROMPTHEADER.Text) Or Trim(TXTPROMPTHEADER.Text) = "" Then
                ssql1 = ssql1 & " 0 , "
            Else
                ssql1 = ssql1 & Val(TXTPROMPTHEADER.Text) & ", "
            End If

            If IsDBNull(TXTPRYTABLE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTPRYTABLE.Text) & "', "
            End If

            If IsDBNull(TXTHISTTABLE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTHISTTABLE.Text) & "', "
            End If

            If IsDBNull(TXTSECTABLE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTSECTABLE.Text) & "', "
            End If

            If IsDBNull(TXTTERTABLE.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTTERTABLE.Text) & "', "
            End If

            If IsDBNull(TXTPRYPTR.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTPRYPTR.Text) & "', "
            End If

            If IsDBNull(TXTSECPTR.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTSECPTR.Text) & "', "
            End If

            If IsDBNull(TXTTERPTR.Text) Then
                ssql1 = ssql1 & "' ', "
            Else
                ssql1 = ssql1 & "'" & SqlText(TXTTERPTR.Text) & "', "
            End If
            ' NOOFROWMAJOR is the 26th value. CODEFLD and NOOFEXTRAFIELDS, which this screen does
            ' not show, follow it with 'CODE' and 0.
            If IsDBNull(TXTROWMAJOR.Text) Or Trim(TXTROWMAJOR.Text) = "" Then
                ssql1 = ssql1 & "  0 "
            Else

                ssql1 = ssql1 & Val(TXTROWMAJOR.Text)
            End If
            ' Closes the list, giving 28 values in all: 26 from the screen and the two fixed ones.
            ssql1 = ssql1 & ", 'CODE', 0 ) "
            Try

                ' A result of 1 is taken as the row being inserted; any other result shows a
                ' failure message, and errors such as a rejected insert arrive in the Catch with
                ' their message.
                i = execute_noaffected(global_cnn_str, ssql1)
                If i = 1 Then
                    MsgBox("Record Saved...")
                Else
                    MsgBox("Could not update record...")
                End If
            Catch ex As System.Exception
                MsgBox("Error message ( " & ex.Message & ")")
            End Try
        End If

    End Sub

    ''' <summary>
    ''' When a set id is chosen, looks up its description in Efass_rptgroup and shows it in
    ''' lblsetid.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBOSETID.SelectedIndexChanged
        Dim cnn As New OleDbConnection(global_cnn_str)
        Dim dr As OleDbDataReader
        cnn.Open()
        ' The selected set id is trimmed and escaped before it is placed in the WHERE literal,
        ' e.g. "G1 " matches setid 'G1'.
        dr = execute_reader("select description from Efass_rptgroup where setid =  '" & SqlText(CBOSETID.Text.Trim) & "'", cnn)
        ' Only the first non-null description is shown; if none is found, lblsetid keeps whatever
        ' text it had before.
        While dr.Read
            If Not IsDBNull(dr(0)) Then
                lblsetid.Text = dr(0)
                Exit While
            End If
        End While
        cnn.Close()

    End Sub


End Class
