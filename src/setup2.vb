' Shows two tables of a Microsoft Access database in grids on a setup form. On load, each table is
' read whole through its own OLE DB data adapter into a separate DataTable, which becomes the
' DataSource of DataGrid1 or DataGrid2. The two close buttons simply close the form.
Imports System.Data.odbc
Imports System.Data.OleDb
Public Class setup2
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' CMDCLOSE and CMDCLOSE1 behave identically.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE.Click
        Me.Close()
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDCLOSE1.Click
        Me.Close()
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub setup2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cnn_str As String
        ' The path comes from DataSubdirectory(), so efass.mdb must sit in its Database subfolder.
        ' The Jet 4.0 provider only loads in a 32-bit process.
        cnn_str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source= " & DataSubdirectory() & "\Database\efass.mdb"
        Dim myConn As Object = New OleDbConnection(cnn_str)
        Dim myDataAdapter As New OleDbDataAdapter
        Dim myDataTable As New DataTable
        myConn.Open()

        With myDataAdapter
            .SelectCommand = New OleDbCommand("SELECT * FROM Efass_rptgroup", myConn)
            .UpdateCommand = New OleDbCommand("SELECT * FROM Efass_rptgroup", myConn)
            .TableMappings.Add("Table", "data_table")
            .Fill(myDataTable)
            ' The grid keeps its own reference to the table, so setting the local variable to
            ' Nothing afterwards leaves the grid's rows in place.
            Me.DataGrid1.DataSource = myDataTable
            .Dispose()
            myDataTable = Nothing
        End With

        Dim myConn2 As Object = New OleDbConnection(cnn_str)
        Dim myDataAdapter2 As New OleDbDataAdapter
        Dim myDataTable2 As New DataTable
        myConn2.Open()

        With myDataAdapter2
            ' This query runs on myConn, which is still open here because it is closed only after
            ' both fills.
            .SelectCommand = New OleDbCommand("SELECT * FROM rpt_type", myConn)
            .UpdateCommand = New OleDbCommand("SELECT * FROM rpt_type", myConn2)
            .TableMappings.Add("Table", "data_table2")
            .Fill(myDataTable2)
            Me.DataGrid2.DataSource = myDataTable2
            .Dispose()
            myDataTable2 = Nothing
        End With
        myConn.Close()
        myConn2.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDREFRESH1.Click

    End Sub

    Private Sub CMDREFRESH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMDREFRESH.Click

    End Sub
End Class
