''' <summary>
''' Lets the user open an ODBC connection from a data source name, user ID and password, then check
''' a typed table name or load that table into a grid. Button1_Click sets up and opens the shared
''' connection once; the lost-focus check on the table-name box needs it open and says so otherwise.
''' The refresh button does not test the connection itself, so any failure, including a closed
''' connection, surfaces as a message from its Catch.
''' </summary>
Public Class EfassObjects
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

#Region "Recordset"

    ''' <summary>
    ''' Shared by every handler and opened only by Button1_Click.
    ''' </summary>
    Public cn_odbc As New System.Data.Odbc.OdbcConnection
    Public cmd_odbc As New System.Data.Odbc.OdbcCommand
    Public data_adapter As New System.Data.Odbc.OdbcDataAdapter
    Public data_table As New DataTable
    Public str_conn As String

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' OdbcConnection rejects a new ConnectionString while open, so a second click stops here.
        If cn_odbc.State = ConnectionState.Open Then
            MsgBox("Connection already established...")
            Exit Sub
        End If
        If txtdatasource.Text = "" Then
            MsgBox("Please specify the datasource....")
            Exit Sub
        End If

        If txtuserid.Text = "" Then
            MsgBox("User ID cannot be null....")
            Exit Sub
        End If

        ' The password is not trimmed, so its spaces are kept; source "Sales " and user "u1" give
        ' "DSN=Sales;UID='u1';PWD='...';".
        str_conn = "DSN=" & txtdatasource.Text.Trim & ";UID='" & txtuserid.Text.Trim & "';PWD='" & txtpassword.Text & "';" ' 20070801

        cn_odbc.ConnectionString = str_conn
        cn_odbc.ConnectionTimeout = 99999
        Try
            System.Diagnostics.Debug.Write("DSN=" & txtdatasource.Text.Trim)
            cn_odbc.Open()
            If cn_odbc.State = ConnectionState.Open Then
                MsgBox("Connection established ....")
            End If
        Catch ex As Exception
            ' The connection stays closed, so the button can simply be clicked again.
            MsgBox("Unable to open connection to database, error message:  " & Chr(13) & Chr(10) & ex.Message)

            Exit Sub
        End Try


    End Sub

    Private Sub EfassObjects_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txtname_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtname.LostFocus

        If cn_odbc.State <> ConnectionState.Open Then 'Check for closed connection
            MsgBox("Connection not active...")
            Exit Sub
        End If

        If txtname.Text <> "" Then
            Try

                Dim cmd As New System.Data.Odbc.OdbcCommand

                ' The count is never read; running the statement only lets an unknown table raise
                ' the exception reported below.
                cmd.CommandText = " select  count(*) from " & txtname.Text
                cmd.Connection = cn_odbc
                Dim i As Integer = cmd.ExecuteNonQuery

            Catch ex As Exception
                MsgBox("Table not found error ..." & Chr(13) & Chr(10) & ex.Message)
            End Try
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If txtname.Text.Trim = "" Then
            MsgBox("Unable to refresh data- blank table name...")
            Exit Sub
        End If

        ' The name is trimmed here but passed untrimmed to TableMappings below.
        Dim sSQL As String = "select * from " & txtname.Text.Trim
        Dim daMaster As New System.Data.Odbc.OdbcDataAdapter

        Dim cmMaster As New System.Data.Odbc.OdbcCommand(sSQL, cn_odbc)
        Dim ds As New DataSet
        Try
            Dim dt As New DataTable
            daMaster.SelectCommand = cmMaster
            daMaster.TableMappings.Add("Table", txtname.Text)
            daMaster.Fill(dt)
            ' Each refresh binds a new DataTable, replacing whatever the grid showed before.
            DataGrid1.DataSource = dt
        Catch s As Exception
            MsgBox(s.Message)
        Finally
        End Try

 
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Closes only this form; the handlers above do nothing else on exit.
        Me.Close()
    End Sub
End Class
