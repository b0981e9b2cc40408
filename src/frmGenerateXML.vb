' Builds regulatory report tables for the report codes the user ticks in a checked list, then
' loads each finished table through LoadFromDB. On load, the form fills one list with the distinct
' report codes from efass_rptset and another with the report groups from efass_rptgroup. Selecting
' a group ticks or unticks all of its member codes. Button1 can first load parameter input files,
' then sends each ticked code either through an Excel import or, by its converted code, through a
' chain of populate, round, total and cross-reference steps that each work on the table named
' after the report. Button2 reruns only the cross-reference step.
Partial Public Class frmGenerateXML
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmGenerateXML_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Resets the shared breakdown counter to 1 each time the form is shown, before any report
        ' is built.
        cur_no_of_breakdown = 1
        Dim mycnn As New OleDb.OleDbConnection(global_cnn_str)

        Dim rs As OleDb.OleDbDataReader
        mycnn.Open()
        ' Rows with a null rptcode are skipped, so the list holds only real codes. They arrive
        ' already sorted, so the list order matches the query order.
        rs = execute_reader("select distinct rptcode from efass_rptset ORDER BY RPTCODE", mycnn)
        While rs.Read
            If Not IsDBNull(rs!rptcode) Then
                clbName.Items.Add(rs!rptcode)
            End If
        End While
        rs.Close()
        rs = Nothing
        ' The first reader is closed and the connection is closed and reopened before the second
        ' query runs on the same connection object.
        mycnn.Close()
        mycnn.Open()
        rs = execute_reader("select * from efass_rptgroup ORDER BY setID", mycnn)
        If rs.HasRows Then
            While rs.Read
                If Not IsDBNull(rs!setID) Then
                    ' Each item is shown as "setID : Description".
                    ' clbrptGroup_SelectedIndexChanged later cuts the setID back out of this text
                    ' by position, so this format must stay in step with that code.
                    clbrptGroup.Items.Add(rs("setID") & " : " & rs("Description"))
                End If
            End While
        End If
        rs.Close()
        rs = Nothing
        mycnn.Close()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim data_source As String
        Dim mbr_code As String
        Dim library_name As String = TextBox1.Text
        ' The round-up text must parse as an Int32. Text such as "abc" throws before the cursor or
        ' any table changes. The same vRoundUp value is passed to every report in the loop.
        Dim vRoundUp As Integer = Convert.ToInt32(txtRoundUp.Text)
        Me.StatusBar1.Text = "Started "

        data_source = ""

        Dim MBR330Reportlibrary As String
        Dim MBR330Reportfilename As String
        Dim MBR330Reportmember As String
        Dim reporttype As String = ""
        MBR330Reportlibrary = ""
        MBR330Reportmember = ""
        MBR330Reportfilename = ""

        Me.Cursor = Cursors.WaitCursor
        ' Lets the form repaint the status bar and wait cursor before the long, blocking work
        ' below starts.
        Application.DoEvents()


        ' The three input files have fixed names and are loaded once, before any report is
        ' processed. Every report in the loop then sees the same loaded parameter data.
        If Me.chkLoadParameters.Checked Then
            Me.StatusBar1.Text = "Loading Parameters"
            loadGlobusData("*", DataSubdirectory() & "\inputs\EFASS.GLPL.20060901.txt", True, TypeOfData.GLPL)
            loadGlobusData("*", DataSubdirectory() & "\inputs\EFASS.CONT.20060901.txt", False, TypeOfData.ACCOUNT)
            MarkRecords("*", DataSubdirectory() & "\inputs\GLLINECONT.20060901.txt")
        End If

        For Each checkedReport As Object In Me.clbName.CheckedItems
            ' The ticked code is converted first because the Select Case below branches on the
            ' converted code, while the populate steps are called with the original code as the
            ' table name.
            mbr_code = convertDBRtoMBR(checkedReport.ToString)
            ' GetDataSource fills reporttype, data_source and the three MBR330 variables by
            ' reference. When it returns True, only the "EXCEL" type does any population here.
            ' Either way, LoadFromDB still runs for the report.
            If GetDataSource(checkedReport.ToString, reporttype, data_source, MBR330Reportlibrary, MBR330Reportfilename, MBR330Reportmember) Then
                Me.StatusBar1.Text = "Populating file for " & checkedReport.ToString
                Select Case reporttype
                    Case "EXCEL"
                        PopulateFromExcel(DataSubdirectory() & "\xls\" & data_source.Trim, checkedReport.ToString)
                        processCrossRefBreakdowns(checkedReport.ToString)
                    Case Else
                End Select
            Else
                Select Case mbr_code
                    ' String ranges compare character by character, not as numbers. For example,
                    ' "CRMS2000" falls inside "CRMS100" To "CRMS400" because '2' lies between '1'
                    ' and '4'. The first matching Case wins.
                    Case "CRMS100" To "CRMS400"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateCRMSTables(mbr_code, library_name)
                    Case "MBR330"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTableGlobus(mbr_code, library_name)
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                    Case "MBR331"
                        Me.StatusBar1.Text = "Populating file for " & checkedReport.ToString
                        Populate331(checkedReport.ToString, library_name)
                    Case "MBR338", "MBR250", "MBR335", "MMBR200"
                        Me.StatusBar1.Text = "Populating file for " & checkedReport.ToString
                    ' Two ranges share one case. For example, "MBR350" matches the first range and
                    ' "MBR359" matches the second. "MBR355" matches neither range, so it falls to
                    ' a later case or Case Else.
                    Case "MBR340" To "MBR353", "MBR358" To "MBR360"
                        Me.StatusBar1.Text = "Populating file for " & checkedReport.ToString
                        Populate34x(checkedReport.ToString, library_name, vRoundUp)
                    Case "MBR361" To "MBR368"
                        Me.StatusBar1.Text = "Populating file for " & checkedReport.ToString
                        Populate36x(checkedReport.ToString, library_name, vRoundUp)
                    Case "MBR450"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable450(mbr_code, library_name)
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                        ' This is the common pipeline: fill the config, fill the table, round the
                        ' config entries with vRoundUp, fill the rounded table, then resolve
                        ' cross-references. Every step is keyed by the report code, so each one
                        ' works on what the earlier steps wrote.
                        RoundupConfigEntries(checkedReport.ToString, vRoundUp)
                        PopulateTableRounded(checkedReport.ToString, vRoundUp)
                        ProcessCrossReference(checkedReport.ToString)
                    Case "MBR700"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable(mbr_code, library_name)
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                        RoundupConfigEntries(checkedReport.ToString, vRoundUp)
                        PopulateTableRounded(checkedReport.ToString, vRoundUp)
                        ' After the shared rounding steps, MBR700 also runs the MBR710 build and
                        ' records history. MBR710 ticked by itself runs only populateMBR710.
                        PopulateMBR700()
                        populateMBR710(vRoundUp)
                        PopulateHistoryTable(checkedReport.ToString)
                    Case "MBR710"
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        populateMBR710(vRoundUp)
                    Case "MBR800"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable800(mbr_code, library_name)
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                        RoundupConfigEntries(checkedReport.ToString, vRoundUp)
                        PopulateTableRounded(checkedReport.ToString, vRoundUp)
                        RecalculateTotals(checkedReport.ToString)
                        ProcessCrossReference(checkedReport.ToString)
                    Case "MBR1001" To "MBR1002"
                        Me.StatusBar1.Text = "Populating file for " & checkedReport.ToString
                        Populate100x(checkedReport.ToString, library_name, vRoundUp)
                    Case "QBR1200"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable1200(mbr_code, library_name, "")
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                        RoundupConfigEntries(checkedReport.ToString, vRoundUp)
                        PopulateTableRounded(checkedReport.ToString, vRoundUp)
                        RecalculateTotals(checkedReport.ToString)
                        ProcessCrossReference(checkedReport.ToString)
                    Case "QBR1210"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable1210(mbr_code, library_name, vRoundUp)
                    Case "QBR1220"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable1220(mbr_code, library_name, vRoundUp)
                        ' After its config table is built, this report also collects the top 50
                        ' customers ranked by the TOTAL column.
                        GetTopCustomers(mbr_code, "TOTAL", 50, True)
                    Case "QBR1300"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateTableByBranch1300(mbr_code, library_name, vRoundUp)
                    Case "QBR1310"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateTableByBranch1310(mbr_code, library_name, vRoundUp)
                    Case "QBR1600"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTable1600(mbr_code, library_name)
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                        RoundupConfigEntries(checkedReport.ToString, vRoundUp)
                        PopulateTableRounded(checkedReport.ToString, vRoundUp)
                        RecalculateTotals(checkedReport.ToString)
                        ProcessCrossReference(checkedReport.ToString)
                        ' After cross-references are resolved, TOTAL is overwritten as the sum of
                        ' three columns. For example, CREDITS 100, OTHER_ASSETS 20 and
                        ' OFF_BALANCE_SHEET_COMMITMENTS 5 give TOTAL 125. The ticked code is put
                        ' straight into the SQL as the table name.
                        execute_noaffected("", "UPDATE " & checkedReport.ToString & " SET TOTAL = CREDITS + OTHER_ASSETS + OFF_BALANCE_SHEET_COMMITMENTS ")
                    Case "QBR1700"
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateTable1700(mbr_code, library_name, vRoundUp, 50)
                    ' Case Else uses the Globus config builder and the full pipeline, with three
                    ' code-specific changes: MBR1000 and QBR1000 get a second rounded pass with
                    ' round-up 0, MBR300 skips the totals recalculation before cross-referencing,
                    ' and MBR1000 and QBR1000 recalculate totals again afterwards.
                    Case Else
                        Me.StatusBar1.Text = "Populating config file for " & checkedReport.ToString
                        PopulateConfigTableGlobus(mbr_code, library_name)
                        Me.StatusBar1.Text = "Populating the table for " & checkedReport.ToString
                        PopulateTable(checkedReport.ToString)
                        RoundupConfigEntries(checkedReport.ToString, vRoundUp)
                        PopulateTableRounded(checkedReport.ToString, vRoundUp)
                        If mbr_code = "MBR1000" Or mbr_code = "QBR1000" Then
                            PopulateTableRounded(checkedReport.ToString, 0)
                        End If
                        If mbr_code <> "MBR300" Then
                            RecalculateTotals(checkedReport.ToString)
                        End If
                        ProcessCrossReference(checkedReport.ToString)
                        If mbr_code = "MBR1000" Or mbr_code = "QBR1000" Then
                            RecalculateTotals(checkedReport.ToString)
                        End If
                End Select
            End If
            ' Officially load the data from the tables
            LoadFromDB(checkedReport.ToString)
        Next

        Me.Cursor = Cursors.Default

        Me.StatusBar1.Text = "Finished"
        ' The message box blocks until it is dismissed. The status text is cleared only after
        ' that.
        MsgBox("Finished")
        Me.StatusBar1.Text = ""
    End Sub

    Private Sub clbName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbName.SelectedIndexChanged

    End Sub

    Private Sub clbrptGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clbrptGroup.SelectedIndexChanged
        Dim setId As String
        ' Takes the first 12 characters of "setID : Description" as the set ID, which works only
        ' when setIDs are 12 characters wide. An item shorter than 12 characters makes Substring
        ' throw.
        setId = Me.clbrptGroup.SelectedItem.ToString.Substring(0, 12)
        Dim mycnn As New OleDb.OleDbConnection(global_cnn_str)
        Dim rs As OleDb.OleDbDataReader
        mycnn.Open()
        ' The set ID is passed as a positional OleDb parameter, so its text is never spliced into
        ' the SQL.
        Dim cmd As New OleDb.OleDbCommand("select distinct rptcode from efass_rptset where SETID = ?", mycnn)
        cmd.Parameters.AddWithValue("@SETID", setId)
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            While rs.Read
                If Not IsDBNull(rs!rptcode) Then
                    ' Each member code is ticked or unticked to match the group's current tick
                    ' state. FindString returns the first item that starts with the code. A code
                    ' missing from clbName gives -1, and SetItemChecked then throws.
                    Me.clbName.SetItemChecked(Me.clbName.FindString(CStr(rs("RPTCODE"))), Me.clbrptGroup.GetItemChecked(Me.clbrptGroup.SelectedIndex))
                End If
            End While
        End If
        ' Closing the connection also ends the open reader.
        mycnn.Close()
    End Sub

    Private Sub clbrptGroup_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles clbrptGroup.ItemCheck

    End Sub

    Private Sub CheckBox1_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoadParameters.CheckedChanged

    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        For Each checkedReport As Object In Me.clbName.CheckedItems
            ' Reruns only the cross-reference step for each ticked report. It does not repopulate
            ' or reload any table.
            ProcessCrossReference(checkedReport.ToString)
        Next
    End Sub
End Class
