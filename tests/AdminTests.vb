''' <summary>
''' Drives the administration windows of FRM_EFASS_MAIN as a user would. Each test opens a window
''' through a menu item of the main form, fills its controls and clicks its buttons. It then checks
''' the controls, the rows that Rows reads back with filldataset on global_cnn_str, and the texts
''' gathered in the inherited Messages list. Some tests first change the data with
''' execute_noaffected, adding rows with empty columns or a second validation table, so the window
''' has those cases to show. WhenShown lets a test fill in a modal window that a click opens, while
''' that click is still waiting.
''' </summary>
Public Class AdminTests
    Inherits TestData

    Private ReadOnly Main As New FRM_EFASS_MAIN

    ''' <summary>
    ''' Main.Show runs before every click, and DoEvents handles the messages the click left queued.
    ''' The window then in CurrentForm must be an MDI child of Main, or the test fails here.
    ''' </summary>
    Private Function Opened(ByVal item As MenuItem) As Form
        Main.Show()
        item.PerformClick()
        Application.DoEvents()
        Assert.Same(Main, CurrentForm.MdiParent)
        Return CurrentForm
    End Function

    Private Function Rows(ByVal sql As String) As DataRowCollection
        Return filldataset(global_cnn_str, sql, "t").Tables(0).Rows
    End Function

    ' Acts on a modal window of type T once it shows, and closes nothing else.
    Private Sub WhenShown(Of T As Form)(ByVal act As Action(Of T))
        ' This is a Windows Forms timer, so Tick runs on the UI thread and keeps firing inside a
        ' modal window's message loop. Every 100 ms it looks for a visible T and stops at the
        ' first one, so act runs once.
        Dim watch As New Timer With {.Interval = 100}
        AddHandler watch.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible)
                                   If shown Is Nothing Then Return
                                   watch.Stop()
                                   act(shown)
                               End Sub
        watch.Start()
    End Sub

    <Fact>
    Public Sub ReportAdminAddsThenSavesAReturn()
        Dim f As SetUp = CType(Opened(Main.MenuItem7), SetUp)
        ' Clicked twice so the check below can show that a second click does not add QUARTERLY to
        ' the set list again. The items keep their trailing spaces, so the match is on "QUARTERLY
        ' ".
        f.Button4.PerformClick()
        f.Button4.PerformClick()
        Assert.Single(f.CBOSETID.Items.Cast(Of Object).Where(Function(o) o.ToString() = "QUARTERLY   "))
        f.TXTCODE.Text = "MBR999"
        f.TXTRPTDESC.Text = "TEST RETURN"
        f.CBOSETID.SelectedItem = "QUARTERLY   "
        Assert.Equal("Quarterly returns", f.lblsetid.Text)
        f.TXTRPTTYPE.Text = "Type1"
        f.txtnoofdetails.Text = "3"
        ' Button5 adds the return and Button2 saves the new description, each adding one "Record
        ' Saved..." message. The stored row must then hold RENAMED RETURN, with the other fields
        ' as typed.
        f.Button5.PerformClick()
        f.TXTRPTDESC.Text = "RENAMED RETURN"
        f.Button2.PerformClick()
        Assert.Equal(New String() {"Record Saved...", "Record Saved..."}, Messages.ToArray())
        Dim saved As DataRow = Rows("select * from efass_rptset where rptcode = 'MBR999'")(0)
        Assert.Equal("RENAMED RETURN|QUARTERLY   |Type1|3", saved("RPT_DESC") & "|" & saved("SETID") & "|" & saved("RPT_TYPE") & "|" & saved("NOOFDETAILS"))
        ' The grid's empty new-entry row shows a blank code.
        f.DataGrid1.CurrentCell = New DataGridCell(CType(f.DataGrid1.DataSource, DataTable).Rows.Count, 0)
        Assert.Equal("", f.TXTCODE.Text)
    End Sub

    <Fact>
    Public Sub SetAndTypeDefinitionShowsGroupsAndTypes()
        Dim f As setup2 = CType(Opened(Main.MenuItem8), setup2)
        Assert.Equal(2, CType(f.DataGrid1.DataSource, DataTable).Rows.Count)
        Assert.Equal(4, CType(f.DataGrid2.DataSource, DataTable).Rows.Count)
    End Sub

    <Fact>
    Public Sub MappingRulesAddsAndDeletesFieldMappingsAndRows()
        ' Both inserts leave every column they do not list empty, giving the rows with null fields
        ' that the grid checks at the end pick out.
        execute_noaffected("", "insert into EFASS_FIELDMAPPINGS (REPORTCODE, FIELDPOSITION, DESCRIPTION, H_D_S_REGION) values ('MBR100', 9, 'NULLS', 'D')")
        execute_noaffected("", "insert into EFASS_ROWMAJOR (RPTCODE, ROWID, ROWDESC, SEQNO) values ('MBR410', '50', 'NULL ROW', 5)")
        Dim f As mapping = CType(Opened(Main.MenuItem255), mapping)
        f.CBORPTCODE.Text = "MBR100"
        f.TXTFPOS.Text = "4"
        f.CBODTYPE.Text = "N"
        f.TXTDESC.Text = "EXTRA"
        f.CBOHDS.Text = "D"
        f.TXTNOOFDECIMAL.Text = "0"
        f.CMDADDNEW1.PerformClick()
        Assert.Equal(1, Rows("select * from EFASS_FIELDMAPPINGS where REPORTCODE = 'MBR100' and FIELDPOSITION = 4 and DESCRIPTION = 'EXTRA'").Count)
        f.Button1.PerformClick()
        Assert.Equal(0, Rows("select * from EFASS_FIELDMAPPINGS where REPORTCODE = 'MBR100' and FIELDPOSITION = 4").Count)
        f.TabControl1.SelectedIndex = 1
        f.TXTRPTCODE.Text = "MBR410"
        f.TXTROWID.Text = "40"
        f.TXTROWDESC.Text = "PLACEMENTS"
        f.TXTSEQNO.Text = "4"
        f.CMDADDNEW.PerformClick()
        Assert.Equal(1, Rows("select * from EFASS_ROWMAJOR where RPTCODE = 'MBR410' and ROWID = '40' and SEQNO = 4").Count)
        f.Button2.PerformClick()
        Assert.Equal(0, Rows("select * from EFASS_ROWMAJOR where RPTCODE = 'MBR410' and ROWID = '40'").Count)
        ' Rows whose EDITABLE and STATUS are null show as not editable.
        Dim mappings As DataTable = CType(f.DataGrid1.DataSource, DataTable)
        ' The grid row is found by the row's index in its table, which matches only while the grid
        ' shows the table unsorted.
        f.DataGrid1.CurrentCell = New DataGridCell(mappings.Rows.IndexOf(mappings.Select("DESCRIPTION = 'NULLS'")(0)), 0)
        Assert.Equal("NULLS", f.TXTDESC.Text)
        Assert.False(f.CHKEDITABLE.Checked)
        Dim layout As DataTable = CType(f.DataGrid2.DataSource, DataTable)
        f.DataGrid2.CurrentCell = New DataGridCell(layout.Rows.IndexOf(layout.Select("ROWDESC = 'NULL ROW'")(0)), 0)
        Assert.Equal("NULL ROW", f.TXTROWDESC.Text)
    End Sub

    <Fact>
    Public Sub GlMappingAddsThroughTheModifyWindowAndDeletes()
        Dim f As frmMappings = CType(Opened(Main.MenuItem257), frmMappings)
        ' The report grid gets focus before any report is chosen.
        f.GetType().GetMethod("dtgRPT_GotFocus", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, New Object() {f.dtgRPT, EventArgs.Empty})
        Assert.StartsWith("Error pls check the base table if it exist...", Messages.Single())
        Messages.Clear()
        f.cboname.SelectedItem = "MBR900"
        Assert.Equal(5, CType(f.DataGrid1.DataSource, DataTable).Rows.Count)
        Assert.Equal(3, CType(f.dtgRPT.DataSource, DataTable).Rows.Count)
        ' Registered before btnAdd is clicked, because that click only returns once the modal
        ' window it opens is closed.
        WhenShown(Of frmMappingsModify)(Sub(m)
                                             m.txtSeqNo.Text = "6"
                                             m.txtRptCode.Text = "3001"
                                             m.cmbrpttype.Text = "L"
                                             m.txtCBNCode.Text = "20"
                                             m.btnSave.PerformClick()
                                         End Sub)
        f.btnAdd.PerformClick()
        Assert.Equal(1, Rows("select * from EFASS_CONFIG where RPT = 'MBR900' and RPTCODE = '3001' and CBNCODE = '20' and RPTTYPE = 'L'").Count)
        ' Show All reloads the full list, so the added mapping is its last row. Button1 then
        ' deletes the selected row, and MBR900 is back to its five mappings.
        f.btnShowAll.PerformClick()
        Dim added As Integer = CType(f.DataGrid1.DataSource, DataTable).Rows.Count - 1
        f.DataGrid1.CurrentCell = New DataGridCell(added, 0)
        f.Button1.PerformClick()
        Assert.Equal(0, Rows("select * from EFASS_CONFIG where RPTCODE = '3001'").Count)
        Assert.Equal(5, Rows("select * from EFASS_CONFIG where RPT = 'MBR900'").Count)
    End Sub

    <Fact>
    Public Sub EfassObjectsConnectsAndShowsACoreBankingTable()
        Dim f As EfassObjects = CType(Opened(Main.MenuItem258), EfassObjects)
        f.txtdatasource.Text = "kaplink"
        ' With a data source but no user ID, the connect button stops with a message.
        f.Button1.PerformClick()
        Assert.Equal("User ID cannot be null....", Messages.Last())
        f.txtuserid.Text = "efass"
        f.txtpassword.Text = "efass"
        f.Button1.PerformClick()
        Assert.Equal("Connection established ....", Messages.Last())
        f.txtname.Text = "capf"
        f.Button3.PerformClick()
        Assert.Equal("MARINA BRANCH", CType(f.DataGrid1.DataSource, DataTable).Rows(1)("cabrn"))
    End Sub

    <Fact>
    Public Sub NewWindowsListTheirTables()
        ' Points one field mapping at EFASS_CODETABLE so that it joins the distinct tables the
        ' window lists.
        execute_noaffected("", "update EFASS_FIELDMAPPINGS set VALIDATETABLE = 'EFASS_CODETABLE' where REPORTCODE = 'MBR150' and FIELDPOSITION = 1")
        Dim v As validation = CType(Opened(Main.MenuItem256), validation)
        ' Setting SelectedIndex raises SelectedIndexChanged, whose handler loads the chosen table
        ' with SELECT * into DataGrid1.
        v.CBOTABLE.SelectedIndex = 0
        Assert.Equal("EFASS_ACCOUNTTYPES", v.CBOTABLE.Text)
        Assert.Equal(3, CType(v.DataGrid1.DataSource, DataTable).Rows.Count)
        ' A validation table without a DESC column shows all its columns.
        v.CBOTABLE.SelectedIndex = 1
        Assert.Equal(6, CType(v.DataGrid1.DataSource, DataTable).Rows.Count)
        Dim rates As frmExchangeRates = CType(Opened(Main.mnuExchRate), frmExchangeRates)
        Assert.Equal(1500.0, CType(rates.DataGrid1.DataSource, DataTable).Rows(1)("Rate"))
        Dim setups As frmSetups = CType(Opened(Main.mnuSetup), frmSetups)
        Assert.Equal(6, CType(setups.DataGrid1.DataSource, DataTable).Rows.Count)
    End Sub
End Class
