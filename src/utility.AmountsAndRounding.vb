' Reads account names and balances from a ledger library over ODBC, and rescales report figures
' held in an OLE DB config table. The ODBC helpers fill the %db% marker through processSQLString
' with the given library. GetSelectionSql and GetSelectionSqlCount build a filtered sum or count
' query by appending parseUSParam output for each dot-terminated criterion. RoundupConfigEntries
' scales the non-total config rows by a power of ten and then calls GetRoundedTotals, which
' rescales the total rows and applies a rounding difference on rows flagged deffield. Each
' database routine opens its own connection from a global connection string and shows exceptions
' in a message box instead of raising them.
Option Strict Off
Option Explicit On 

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Microsoft.Vbe.Interop
Partial Module utility


    '<summary>
    'This function is used to get the saving or current account  name
    'given the account number
    'depending on the import system library 
    '</summary>
    '<param name="BasicNo"></param> account number
    '<param name="glib"></param> library name
    Public Function getAccountName(ByVal BasicNo As String, ByVal glib As String)
        ' If opening or querying fails, the message is shown and the function returns Nothing,
        ' because getAccountName is never assigned.
        Try
            Dim oCmd As New OdbcCommand, sqlStr As String
            oCmd.Connection = New OdbcConnection(global_odbc_str)
            oCmd.CommandTimeout = 100000

            oCmd.Connection.Open()
            With oCmd

                sqlStr = "Select scshn from %db%.scpf where scan = ?"

                ' processSQLString fills the %db% marker from glib, so the same query can run
                ' against whichever library is passed in.
                sqlStr = processSQLString(sqlStr, glib)

                .CommandText = sqlStr
                ' ODBC binds ? markers by position, so the parameter name is only a label and the
                ' order of Add calls must match the markers.
                .Parameters.Add(New OdbcParameter("scan", BasicNo))

                getAccountName = CStr(.ExecuteScalar)

            End With
            oCmd.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function


    Public Function getAmount(ByVal sqlStr As String)
        Try
            Dim oCmd As New OdbcCommand

            oCmd.Connection = New OdbcConnection(global_odbc_str)
            oCmd.CommandTimeout = 10000000

            Try
                oCmd.Connection.Open()
            Catch ex As Exception
                ' State 0 is ConnectionState.Closed, so a failed open is retried only once; a
                ' second failure falls to the outer handler.
                If oCmd.Connection.State = 0 Then oCmd.Connection.Open()
            End Try
            With oCmd
                .CommandText = sqlStr
                ' Lets the form process pending messages before a query that may take a long time.
                System.Windows.Forms.Application.DoEvents()
                Dim dr As OdbcDataReader
                dr = .ExecuteReader
                getAmount = 0
                If dr.HasRows Then
                    If dr.Read Then
                        Try
                            dr.GetString(0)
                        Catch ex As Exception
                        End Try

                        If Not dr.IsDBNull(0) Then
                            ' Decimal columns are read directly. Other types are read as text and
                            ' parsed with Val, which keeps only the leading number, so "12.5abc"
                            ' gives 12.5 and non-numeric text gives 0.
                            If dr.Item(0).GetType.Name = "Decimal" Then
                                getAmount = dr.GetDecimal(0)
                            Else
                                getAmount = Val(dr.GetString(0))
                            End If
                        End If

                    End If
                End If
                dr.Close()
            End With

            oCmd.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' A Sunday goes back two days to Friday, and the Saturday check then no longer matches. A
    ''' Saturday goes back one day. Weekdays are returned unchanged, and holidays are not
    ''' considered.
    ''' </summary>
    Public Function GetLastWorkingDay(ByVal theDate As Date) As Date

        If theDate.DayOfWeek = DayOfWeek.Sunday Then
            theDate = theDate.AddDays(-2)
        End If

        If theDate.DayOfWeek = DayOfWeek.Saturday Then
            theDate = theDate.AddDays(-1)
        End If

        Return theDate

    End Function

    ''' <summary>
    ''' Matches the specific row id or the '-1' row, and ExecuteScalar keeps whichever row comes
    ''' first. A missing or null sign forces the amount positive, and "-" negates amt as given, so
    ''' -50 becomes 50. Any other sign leaves amt as it is.
    ''' </summary>
    Public Function getSignedValue(ByVal rpt As String, ByVal actualItem As String, ByVal amt As Double) As Double
        Dim strSQL As String, ocmd As New OleDbCommand, sign As Object

        Try
            ocmd.Connection = New OleDbConnection(global_cnn_str)
            ocmd.CommandTimeout = 10000000
            ocmd.Connection.Open()
            strSQL = "Select defsign from efass_rowmajor where rptcode = ? and (rowid = ? OR ROWID = '-1')"
            ocmd.CommandText = strSQL
            ocmd.Parameters.Add(New OleDbParameter("rptcode", rpt))
            ocmd.Parameters.Add(New OleDbParameter("rowid", actualItem))
            sign = ocmd.ExecuteScalar()
            ' OrElse stops at DBNull before the Nothing comparison runs.
            If Convert.IsDBNull(sign) OrElse sign = Nothing Then
                amt = Math.Abs(amt)
            ElseIf sign = "-" Then
                amt *= -1
            End If

            ocmd.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Return amt
    End Function

    ''' <summary>
    ''' Sums scbal plus scsuma divided by 100. The (1=1) clause gives each parseUSParam fragment a
    ''' WHERE clause to follow.
    ''' </summary>
    Public Function GetSelectionSql(ByVal USCriteria As String, ByVal glib As String)
        Dim sqlStr As String, ctr As Integer, ctr2 As Integer

        sqlStr = "select sum((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "
        sqlStr = processSQLString(sqlStr, glib)
        ctr = 0
        ' Criteria are dot-terminated segments, so "A.B." yields "A" then "B". Text after the last
        ' dot is ignored, and a string starting with a dot adds nothing because IndexOf returns 0.
        ctr2 = USCriteria.IndexOf(".")
        Do While ctr2 > 0
            sqlStr = sqlStr & parseUSParam(USCriteria.Substring(ctr, ctr2 - ctr))
            ctr = ctr2 + 1
            ctr2 = USCriteria.IndexOf(".", ctr2 + 1)
        Loop

        Return sqlStr

    End Function

    ''' <summary>
    ''' Same criterion parsing as GetSelectionSql, but counts the rows where the expression is not
    ''' null.
    ''' </summary>
    Public Function GetSelectionSqlCount(ByVal USCriteria As String, ByVal glib As String)
        Dim sqlStr As String, ctr As Integer, ctr2 As Integer

        sqlStr = "select count((scbal + scsuma)/100) as ama from %db%.scpf where (1=1) "
        sqlStr = processSQLString(sqlStr, glib)
        ctr = 0
        ctr2 = USCriteria.IndexOf(".")
        Do While ctr2 > 0
            sqlStr = sqlStr & parseUSParam(USCriteria.Substring(ctr, ctr2 - ctr))
            ctr = ctr2 + 1
            ctr2 = USCriteria.IndexOf(".", ctr2 + 1)
        Loop

        Return sqlStr

    End Function

    ''' <summary>
    ''' Processes only total rows (RPTType 'C') of the report, ordered by CBNCODE.
    ''' </summary>
    Public Function GetRoundedTotals(ByVal RPT As String, ByVal numberOfZeroes As Integer)
        Try
            Dim oCmd As New OleDb.OleDbCommand, strSQL As String, oDr As OleDbDataReader
            Dim x As Integer, y As Integer, oCmd2 As OleDbCommand, value As Object

            With oCmd
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandText = "SELECT * FROM EFASS_CONFIG WHERE RPTType = 'C' and RPT = ? ORDER BY CBNCODE"
                .Parameters.Add(New OleDbParameter("RPT", RPT))
                oDr = .ExecuteReader
            End With


            Dim divisor As Integer, ret As Object

            divisor = 1
            ' divisor is 10 to the power numberOfZeroes, so 3 gives 1000. Only 0 to 9 fit in an
            ' Integer.
            For x = 1 To numberOfZeroes
                divisor = divisor * 10
            Next

            If oDr.HasRows Then
                oCmd2 = New OleDbCommand
                oCmd2.Connection = New OleDbConnection(global_cnn_str)
                oCmd2.Connection.Open()

                Do While oDr.Read
                    ' x = 0 handles rptamt, and x = 1 to 8 handle amt0 to amt7.
                    For x = 0 To 8
                        With oCmd2
                            'get the amount per column
                            If x = 0 Then
                                ' Sums the rows whose cbncode equals this total row's rptcode,
                                ' giving the figure that ret is compared with below.
                                strSQL = "Select sum(rptamt) from efass_CONFIG where cbncode= ? and rpt = ?"
                                value = oDr.Item("rptamt")
                                If Convert.IsDBNull(value) Or value = Nothing Then value = 0
                                'Since MBR450 figures are not always in thousands
                                If Not RPT = "MBR450" Then
                                    ' For MBR450 the total's rptamt stays unscaled, while its amt
                                    ' columns are still divided.
                                    value = System.Math.Round(value / divisor)
                                End If
                            Else
                                strSQL = "Select sum(amt" & x - 1 & ") from efass_CONFIG where cbncode= ? and rpt = ?"
                                value = oDr.Item("amt" & x - 1)
                                If Convert.IsDBNull(value) Or value = Nothing Then value = 0
                                ' Math.Round uses banker's rounding by default, so 2500 / 1000 =
                                ' 2.5 becomes 2, while 3500 / 1000 becomes 4.
                                value = System.Math.Round(value / divisor)
                            End If

                            .CommandText = strSQL
                            .Parameters.Clear()
                            ' These two parameters stay on oCmd2 for the UPDATEs that follow, so
                            ' their order must match RPTcode then RPT.
                            .Parameters.Add(New OleDbParameter("cbncode", oDr.Item("rptcode")))
                            .Parameters.Add(New OleDbParameter("rpt", RPT))
                            ret = .ExecuteScalar
                            If Convert.IsDBNull(ret) Then ret = 0

                            If x = 0 Then
                                ' Writes the same rounded figure into both rptAMT and CBNAMT.
                                strSQL = "update efass_config SET rptAMT = " & value & ", CBNAMT = " & value & " where RPTcode = ? AND RPT = ?"
                            Else
                                strSQL = "update efass_config SET AMT" & x - 1 & " = " & value & " where RPTcode = ? AND RPT = ?"
                            End If
                            .CommandText = strSQL
                            .ExecuteNonQuery()

                            ' Adds value - ret to the same row's column. For example, a rounded
                            ' value of 10 with a summed ret of 9 adds 1.
                            If oDr.Item("deffield") = True Then
                                If x = 0 Then
                                    strSQL = "update efass_config SET rptAMT = rptAMT + " & value - ret & ", CBNAMT = CBNAMT + " & value - ret & " where RPTcode = ? AND RPT = ?"
                                Else
                                    strSQL = "update efass_config SET AMT" & x - 1 & " = AMT" & x - 1 & "+" & value - ret & " where RPTcode = ? AND RPT = ?"
                                End If
                                .CommandText = strSQL
                                .ExecuteNonQuery()

                            End If

                        End With

                    Next
                Loop
                oCmd2.Connection.Close()
            Else

            End If

            oDr.Close()
            oCmd.Connection.Close()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Maps the report code with convertDBRtoMBR and scales every non-total row in one UPDATE.
    ''' GetRoundedTotals then runs last, so its sums see the already-rounded detail rows.
    ''' </summary>
    Public Function RoundupConfigEntries(ByVal rpt As String, ByVal numberOfZeroes As Integer)
        rpt = convertDBRtoMBR(rpt)
        Dim x As Integer, oCmd As OleDbCommand, strSQL As String, retval As Object
        Dim divisor As String
        ' Built as text, "1" followed by the zeros (3 gives "1000"), and spliced into the SQL, so
        ' no Integer arithmetic is involved here.
        divisor = "1"
        For x = 1 To numberOfZeroes
            divisor = divisor & "0"
        Next

        Try
            oCmd = New OleDbCommand
            With oCmd
                .Connection = New OleDbConnection(global_cnn_str)
                .Connection.Open()
                .CommandTimeout = 10000
                Select Case rpt

                    'MBR450 keeps rptAMT in actual figures
                    Case "MBR450"
                        ' rptAMT keeps its actual figure and CBNAMT copies it, while AMT0 to AMT7
                        ' are divided and rounded.
                        strSQL = "update EFASS_CONFIG SET  rptAMT = rptAMT, CBNAMT = rptAMT "
                        For i = 0 To 7
                            strSQL &= ", AMT" & i.ToString.Trim & " = round(amt" & i.ToString.Trim & "/" & divisor & ") "
                        Next

                        strSQL &= " WHERE NOT(RPTType = 'C') and RPT = ?"
                    Case Else
                        'For remits and National Targets 
                        strSQL = "update EFASS_CONFIG SET  rptAMT = round(rptAMT/" & divisor & "), CBNAMT = round(rptAMT/" & divisor & ") "
                        For i = 0 To 7
                            strSQL &= ", AMT" & i.ToString.Trim & " = round(amt" & i.ToString.Trim & "/" & divisor & ") "
                        Next

                        strSQL &= " WHERE NOT(RPTType = 'C') and RPT = ?"

                End Select

                .CommandText = strSQL
                .Parameters.Add(New OleDbParameter("RPT", rpt))
                .ExecuteNonQuery()
                .Connection.Close()
            End With

        Catch ex As Exception
            ' Execution continues to GetRoundedTotals even when this update has failed.
            MsgBox(ex.Message)


        End Try

        'Coding below converts the totals amounts per column written to the Config table
        'to the same scale as the detailed lines, in thousands or millions for example

        GetRoundedTotals(rpt, numberOfZeroes)
    End Function


End Module
