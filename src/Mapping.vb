' Maintains two tables of a Jet database, field mappings and row-major report rows, through two
' parallel sets of controls on this form. refresh2 and refresh3 each open their own connection to
' efass.mdb under DataSubdirectory(), fill a new DataTable and bind it to DataGrid1 or DataGrid2;
' both run at load, and refresh3 also runs after a successful row-major add or delete. Selecting a
' grid cell copies that row into the edit controls, and the add and delete buttons build SQL text
' from those controls and pass it to execute_noaffected, whose numeric result decides which
' message is shown. The edit controls are the state shared between selection, clearing, adding and
' deleting.
Partial Public Class mapping
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub CMDREFRESH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDREFRESH.Click
        refresh3()
    End Sub
    Private Sub CMDREFRESH1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDREFRESH1.Click

        refresh2()
    End Sub
    ''' <summary>
    ''' Opens a new connection on each call, selects every column of efass_rowmajor and binds the
    ''' resulting DataTable to DataGrid2, replacing what the grid showed. Because select * is used,
    ''' the grid's column order is the table's own order, which DataGrid2_CurrentCellChanged reads
    ''' by position.
    ''' </summary>
    Function refresh3()

        Dim global_reporting_str As String
        Dim dataAdapter As New OleDb.OleDbDataAdapter
        Dim dataSet As New DataSet()
        Dim dataTable As New DataTable
        ' The database file is expected at Database\efass.mdb beneath the folder
        ' DataSubdirectory() returns, read through the Jet 4.0 OLE DB provider.
        global_reporting_str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DataSubdirectory() & "\Database\efass.mdb"
        ' Declared As Object, so Open and Close on it are resolved by late binding at run time.
        Dim global_reporting_cnn As Object = New OleDb.OleDbConnection(global_reporting_str)

        ' Open runs before the Try block, so if the file cannot be opened the exception leaves
        ' this method without the message box, and the Finally below does not run.
        global_reporting_cnn.Open()

        Dim selectString As String = "Select * from efass_rowmajor"

        Try

            dataAdapter.SelectCommand = New OleDb.OleDbCommand("select * from efass_rowmajor", global_reporting_cnn)
            dataAdapter.TableMappings.Add("Table", "efass_rowmajor")
            ' The connection is already open, so Fill loads every row into the table and leaves
            ' the connection open for the Finally block to close.
            dataAdapter.Fill(dataTable)
            DataGrid2.DataSource = dataTable
            dataAdapter.Dispose()
            ' The grid holds its own reference to the table, so clearing the local variable does
            ' not unbind the data.
            dataTable = Nothing


        Catch ex As Exception
            MsgBox("Error in application: " & ex.Message)

        Finally
            ' Closing in Finally releases the database file whether Fill succeeded or the error
            ' message was shown.
            global_reporting_cnn.Close()
        End Try
    End Function
    ''' <summary>
    ''' Follows the same pattern as refresh3 but lists sixteen columns explicitly, sorts by report
    ''' code, region and field position, and binds to DataGrid1. The order of this select list
    ''' defines cell indices 0 to 15 read by DataGrid1_CurrentCellChanged and matches the value
    ''' order of the insert in CMDADDNEW1_Click, so reordering it means changing both.
    ''' </summary>
    Function refresh2()

        Dim global_reporting_str As String
        Dim dataAdapter As New OleDb.OleDbDataAdapter
        Dim dataSet As New DataSet()
        Dim dataTable As New DataTable
        global_reporting_str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DataSubdirectory() & "\Database\efass.mdb"
        Dim global_reporting_cnn As OleDb.OleDbConnection = New OleDb.OleDbConnection(global_reporting_str)

        global_reporting_cnn.Open()

        Dim selectString As String = "select  REPORTCODE,FIELDPOSITION,DATA_TYPE,EDITABLE,DESCRIPTION,H_D_S_REGION"
        selectString += ",DEFAULTTEXT,SHOULDVALIDATE,VALIDATETABLE,VALIDATEFIELD,NOOFDECIMALS,ISFORMULA,FORMULATYPE"
        selectString += ",FORMULAROW,P_S_T_INDICATOR,STATUS from Efass_FieldMappings  order by reportcode,H_D_S_region,fieldposition"
        Try

            dataAdapter.SelectCommand = New OleDb.OleDbCommand(selectString, global_reporting_cnn)
            dataAdapter.TableMappings.Add("Table", "Efass_Fieldmappings")
            dataAdapter.Fill(dataTable)
            DataGrid1.DataSource = dataTable
            dataAdapter.Dispose()
            dataTable = Nothing
        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            global_reporting_cnn.Close()
        End Try


    End Function

    ''' <summary>
    ''' Builds one INSERT with sixteen values in the same column order as refresh2's select list.
    ''' Text values are quoted with each apostrophe doubled, so a description O'Neil becomes
    ''' 'O''Neil', and every value, including field position and decimals, is sent as quoted text.
    ''' DataGrid1 is not reloaded here; the new row appears after the next refresh2.
    ''' </summary>
    Private Sub CMDADDNEW1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDADDNEW1.Click
        ' An empty report code stops the handler before any SQL is built.
        If CBORPTCODE.Text = "" Then
            MsgBox("Field Code cannot be blank....")
            Exit Sub
        End If

        Dim strSQl As String
        strSQl = " INSERT INTO Efass_FieldMappings "
        strSQl = strSQl & "(REPORTCODE,FIELDPOSITION,DATA_TYPE,EDITABLE,DESCRIPTION,H_D_S_REGION,DEFAULTTEXT,   "
        strSQl = strSQl & " SHOULDVALIDATE,VALIDATETABLE,VALIDATEFIELD,NOOFDECIMALS,ISFORMULA,FORMULATYPE,FORMULAROW,P_S_T_INDICATOR,STATUS )"
        strSQl = strSQl & " VALUES ( "

        If IsDBNull(CBORPTCODE.Text) Then
            MsgBox("Report code cannot be blank....")
            Exit Sub

        Else
            strSQl = strSQl & "'" & Replace(CBORPTCODE.Text, "'", "''") & "', "
        End If

        If IsDBNull(TXTFPOS.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTFPOS.Text, "'", "''") & "', "

        End If
        If IsDBNull(CBODTYPE.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(CBODTYPE.Text, "'", "''") & "', "

        End If

        ' A ticked box becomes 'Y' and an unticked one 'N', the same letters
        ' DataGrid1_CurrentCellChanged tests when loading a row back.
        If CHKEDITABLE.Checked = True Then
            strSQl = strSQl & "'Y', "
        Else
            strSQl = strSQl & "'N', "
        End If
        If IsDBNull(TXTDESC.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTDESC.Text, "'", "''") & "', "

        End If
        If IsDBNull(CBOHDS.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(CBOHDS.Text, "'", "''") & "', "

        End If
        If IsDBNull(TXTDEFAULT.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTDEFAULT.Text, "'", "''") & "', "

        End If
        If CHKSVALIDATE.Checked = True Then
            strSQl = strSQl & "'Y', "
        Else
            strSQl = strSQl & "'N', "

        End If
        If IsDBNull(TXTVTABLE.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTVTABLE.Text, "'", "''") & "', "

        End If
        If IsDBNull(TXTVFIELD.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTVFIELD.Text, "'", "''") & "', "

        End If
        If IsDBNull(TXTNOOFDECIMAL.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTNOOFDECIMAL.Text, "'", "''") & "', "

        End If
        If CHKISFORMULA.Checked = True Then
            strSQl = strSQl & "'Y', "
        Else
            strSQl = strSQl & "'N', "
        End If

        If IsDBNull(TXTFTYPE.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTFTYPE.Text, "'", "''") & "', "

        End If

        If IsDBNull(TXTFROW.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTFROW.Text, "'", "''") & "', "

        End If

        If IsDBNull(TXTPST.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTPST.Text, "'", "''") & "', "

        End If
        If IsDBNull(CBOSTATUS.Text) Then
            ' The last value has no trailing comma, so the closing parenthesis added next
            ' completes the VALUES list.
            strSQl = strSQl & "' ' "
        Else
            strSQl = strSQl & "'" & Replace(CBOSTATUS.Text, "'", "''") & "' "

        End If


        strSQl = strSQl & " ) "

        Try
            ' Success means a result of exactly 1; any other value shows the failure message and
            ' writes the SQL to debug output, while an exception shows its message together with
            ' the full statement.
            i = execute_noaffected(global_cnn_str, strSQl)
            If i = 1 Then
                MsgBox("Record Saved...")
            Else
                MsgBox("Could not update record...")
                System.Diagnostics.Debug.Write(strSQl)

            End If
        Catch ex As Exception
            MsgBox("Error ( " & ex.Message & ") in Query ... " & strSQl)

        End Try
    End Sub

    Private Sub CMDCLOSE1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE1.Click
        Me.Close()

    End Sub

    Private Sub CMDCLOSE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()

    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub DataGrid1_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid1.Navigate

    End Sub

    ''' <summary>
    ''' Copies the selected DataGrid1 row into the edit controls by position, 0 for report code
    ''' through 15 for status, following refresh2's select list. Null cells are skipped, so a
    ''' control keeps whatever it held from the previously selected row; a row with a null
    ''' description, for example, leaves the earlier description in TXTDESC. Column 3 is read
    ''' through ToString, so a null editable flag reads as empty and unchecks the box, while null
    ''' flags in columns 7 and 11 leave those boxes unchanged.
    ''' </summary>
    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
        Dim RowIndex As Integer
        Dim celValue As String

        RowIndex = DataGrid1.CurrentRowIndex
        celValue = DataGrid1.Item(RowIndex, 0)
        CBORPTCODE.Text = DataGrid1.Item(RowIndex, 0)

        If Not IsDBNull(DataGrid1.Item(RowIndex, 1)) Then
            TXTFPOS.Text = DataGrid1.Item(RowIndex, 1)
        End If

        If Not IsDBNull(DataGrid1.Item(RowIndex, 2)) Then
            CBODTYPE.Text = DataGrid1.Item(RowIndex, 2)

        End If

        If DataGrid1.Item(RowIndex, 3).ToString = "Y" Then
            CHKEDITABLE.Checked = True
        Else
            CHKEDITABLE.Checked = False
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 4)) Then
            TXTDESC.Text = DataGrid1.Item(RowIndex, 4)
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 5)) Then
            CBOHDS.Text = DataGrid1.Item(RowIndex, 5)
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 6)) Then
            TXTDEFAULT.Text = DataGrid1.Item(RowIndex, 6)
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 7)) Then
            If DataGrid1.Item(RowIndex, 7) = "Y" Then
                CHKSVALIDATE.Checked = True
            Else
                CHKSVALIDATE.Checked = False
            End If

        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 8)) Then
            TXTVTABLE.Text = DataGrid1.Item(RowIndex, 8)
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 9)) Then
            TXTVFIELD.Text = DataGrid1.Item(RowIndex, 9)
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 10)) Then
            TXTNOOFDECIMAL.Text = DataGrid1.Item(RowIndex, 10)

        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 11)) Then
            If DataGrid1.Item(RowIndex, 11) = "Y" Then
                CHKISFORMULA.Checked = True
            Else
                CHKISFORMULA.Checked = False
            End If
        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 12)) Then
            TXTFTYPE.Text = DataGrid1.Item(RowIndex, 12)

        End If
        If Not IsDBNull(DataGrid1.Item(RowIndex, 13)) Then

            TXTFROW.Text = DataGrid1.Item(RowIndex, 13)
        End If

        If Not IsDBNull(DataGrid1.Item(RowIndex, 14)) Then
            TXTPST.Text = DataGrid1.Item(RowIndex, 14)

        End If


        If Not IsDBNull(DataGrid1.Item(RowIndex, 15)) Then CBOSTATUS.Text = DataGrid1.Item(RowIndex, 15)

    End Sub

    Private Sub CMDCLEAR1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLEAR1.Click
        clear_mapping()
    End Sub
    ''' <summary>
    ''' Resets every field-mapping control to empty or unchecked and re-enables the report code box,
    ''' so the next add starts from a blank form rather than from the last selected row.
    ''' </summary>
    Function clear_mapping()
        CBORPTCODE.Enabled = True
        CBORPTCODE.Text = ""
        TXTFPOS.Text = ""
        CBODTYPE.Text = ""
        CHKEDITABLE.Checked = False
        TXTDESC.Text = ""
        CBOHDS.Text = ""
        TXTDEFAULT.Text = ""
        CHKSVALIDATE.Checked = False
        TXTVTABLE.Text = ""
        TXTVFIELD.Text = ""
        TXTNOOFDECIMAL.Text = ""
        CHKISFORMULA.Checked = False
        TXTFTYPE.Text = ""
        TXTFROW.Text = ""
        TXTPST.Text = ""
        CBOSTATUS.Text = ""

    End Function

    ''' <summary>
    ''' Checks that a report code is present and then reloads DataGrid1 from the database; no SQL
    ''' statement is built here.
    ''' </summary>
    Private Sub CMDSAVE1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDSAVE1.Click
        If CBORPTCODE.Text = "" Then
            MsgBox("Field Code cannot be blank....")
            Exit Sub
        End If

        refresh2()

    End Sub

    ''' <summary>
    ''' Deletes field-mapping rows matching the report code, field position and region currently in
    ''' the controls, and reloads DataGrid1 only when the result shows at least one row.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If CBORPTCODE.Text = "" Then
            MsgBox("Field Code cannot be blank....")
            Exit Sub
        End If


        Dim strsql As String
        Dim h As Long

        strsql = "delete from Efass_FieldMappings where "
        strsql = strsql & " reportcode = '" & Replace(CBORPTCODE.Text, "'", "''") & "'"
        ' Field position goes in unquoted through Val, which reads the leading number: "12" gives
        ' 12, "12a" gives 12, and an empty box gives 0.
        strsql = strsql & " and fieldposition = " & Val(TXTFPOS.Text)
        strsql = strsql & " and h_d_s_region  = '" & Replace(CBOHDS.Text, "'", "''") & "'"

        h = execute_noaffected("", strsql)

        ' Any result of 1 or more counts as success, so a key matching several rows still reports
        ' a deletion.
        If h >= 1 Then
            refresh2()
            MsgBox(" Record deleted...")
        Else
            MsgBox(" Could not delete record....")
        End If


    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged


    End Sub

    ''' <summary>
    ''' Fills both grids when the form opens, field mappings first and then row-major rows; each
    ''' call opens and closes its own connection.
    ''' </summary>
    Private Sub mapping_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        refresh2()
        refresh3()
    End Sub

    Private Sub CMDCLEAR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLEAR.Click
        clr_rowmjr()
    End Sub

    Private Sub DataGrid2_Navigate(ByVal sender As Object, ByVal ne As System.Windows.Forms.NavigateEventArgs) Handles DataGrid2.Navigate

    End Sub

    ''' <summary>
    ''' Copies the selected DataGrid2 row into the row-major controls by position: 0 report code, 1
    ''' row id, 2 description, 3 editable flag, 4 sequence number, the same order the insert in
    ''' CMDADDNEW_Click writes. Because refresh3 selects every column, these indices follow the
    ''' table's own column order. Null cells leave the previous value in place, except column 3,
    ''' where a null reads as empty and unchecks the box.
    ''' </summary>
    Private Sub DataGrid2_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.CurrentCellChanged
        Dim RowIndex As Integer
        Dim celValue As String

        RowIndex = DataGrid2.CurrentRowIndex
        celValue = DataGrid2.Item(RowIndex, 0)
        TXTRPTCODE.Text = DataGrid2.Item(RowIndex, 0)


        If Not IsDBNull(DataGrid2.Item(RowIndex, 1)) Then
            TXTROWID.Text = DataGrid2.Item(RowIndex, 1)
        End If
        If Not IsDBNull(DataGrid2.Item(RowIndex, 2)) Then
            TXTROWDESC.Text = DataGrid2.Item(RowIndex, 2)
        End If

        If DataGrid2.Item(RowIndex, 3).ToString = "Y" Then
            CHKEDIT.Checked = True
        Else
            CHKEDIT.Checked = False
        End If

        If Not IsDBNull(DataGrid2.Item(RowIndex, 4)) Then
            TXTSEQNO.Text = DataGrid2.Item(RowIndex, 4)
        End If

    End Sub
    ''' <summary>
    ''' Clears the five row-major controls so a new row can be entered without values left from the
    ''' last selection.
    ''' </summary>
    Function clr_rowmjr()
        TXTRPTCODE.Text = ""
        TXTROWID.Text = ""
        TXTROWDESC.Text = ""
        CHKEDIT.Checked = False
        TXTSEQNO.Text = ""

    End Function

    ''' <summary>
    ''' Inserts one row-major row from the controls, quoting and apostrophe-doubling the three text
    ''' values, turning the check box into 'Y' or 'N' and appending the sequence number unquoted. On
    ''' a result of exactly 1 it reloads DataGrid2 before the confirmation, so the new row is
    ''' already visible.
    ''' </summary>
    Private Sub CMDADDNEW_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDADDNEW.Click
        If TXTRPTCODE.Text = "" Then
            MsgBox("Report Code cannot be blank....")
            Exit Sub
        End If

        Dim strSQl As String
        strSQl = " INSERT INTO Efass_RowMajor "
        strSQl = strSQl & "(RPTCODE,rowid,rowdesc,editable,seqno )"
        strSQl = strSQl & " VALUES ( "

        If IsDBNull(TXTRPTCODE.Text) Then
            MsgBox("Report code cannot be blank....")
            Exit Sub

        Else
            strSQl = strSQl & "'" & Replace(TXTRPTCODE.Text, "'", "''") & "', "
        End If

        If IsDBNull(TXTROWID.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTROWID.Text, "'", "''") & "', "

        End If
        If IsDBNull(TXTROWDESC.Text) Then
            strSQl = strSQl & "' ', "
        Else
            strSQl = strSQl & "'" & Replace(TXTROWDESC.Text, "'", "''") & "', "

        End If
        If CHKEDIT.Checked = True Then
            strSQl = strSQl & "'Y', "
        Else
            strSQl = strSQl & "'N', "
        End If

        ' The sequence number is numeric in the SQL: Val turns "5" into 5, "5x" into 5 and an
        ' empty box into 0.
        If Not IsDBNull(TXTSEQNO.Text) Then
            strSQl = strSQl & Val(TXTSEQNO.Text)
        Else
            strSQl = strSQl & 1
        End If

        strSQl = strSQl & " ) "

        Try
            i = execute_noaffected(global_cnn_str, strSQl)
            If i = 1 Then
                refresh3()
                MsgBox("Record Saved...")
            Else
                MsgBox("Could not update record...")
                System.Diagnostics.Debug.Write(strSQl)

            End If
        Catch ex As Exception
            MsgBox("Error ( " & ex.Message & ") in Query ... " & strSQl)

        End Try

    End Sub

    ''' <summary>
    ''' Deletes row-major rows matching report code, row id and sequence number; row id is compared
    ''' as quoted text and sequence number as a Val number, so an empty sequence box matches seqno
    ''' 0. Any result of 1 or more reloads DataGrid2; otherwise the statement is written to debug
    ''' output.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If TXTRPTCODE.Text = "" Then
            MsgBox("Report Code cannot be blank....")
            Exit Sub
        End If

        Dim strsql As String
        Dim h As Long

        strsql = "delete from Efass_rowMajor where "
        strsql = strsql & " rptcode = '" & Replace(TXTRPTCODE.Text, "'", "''") & "'"
        strsql = strsql & " and rowid = '" & Replace(TXTROWID.Text, "'", "''") & "'"
        strsql = strsql & " and seqno = " & Val(TXTSEQNO.Text)

        h = execute_noaffected("", strsql)

        If h >= 1 Then
            refresh3()
            MsgBox(" Record deleted...")
        Else
            MsgBox(" Could not delete record....")
            System.Diagnostics.Debug.Write(strsql)
        End If
    End Sub
End Class
