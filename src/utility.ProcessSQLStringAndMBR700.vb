' Fills date placeholders in SQL text and fills two report tables from month-end figures.
' processSQLString takes a SQL template and returns it with a database-name token and many %...%
' date tokens replaced, all worked out from the shared AS_AT string and the YearBegins month.
' PopulateMBR700 copies the previous run's closing balances from MBR700_Hist into MBR700 as
' opening balances, then recomputes the average of opening and closing. populateMBR710 reads
' AVERAGE_OPENING_AND_CLOSING_BALANCE, which PopulateMBR700 writes, along with other MBR700
' figures and one configuration value, and writes naira and percent cells of MBR710. Each table
' routine opens its own connections from global_cnn_str and shows any error in a message box
' instead of raising it.
Imports e_FASS_Interface.Module1
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Messaging
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data
Imports Microsoft.VisualBasic


Imports System.Security.Principal
Imports System.EnterpriseServices
Imports Microsoft.Win32
Imports System.Web.Mail


Partial Module utility

    ''' <summary>
    ''' AS_AT must hold at least 10 characters, with the day at positions 0-1, the month at 3-4 and
    ''' a four-digit year at 6-9 (for example 15/03/2024). A shorter string throws
    ''' ArgumentOutOfRangeException and an impossible date makes Convert.ToDateTime throw; neither
    ''' is caught here. The examples below use AS_AT 15/03/2024 and YearBegins 01.
    ''' </summary>
    Public Function processSQLString(ByVal sqlstr As String, ByVal datbase As String) As String
        ' Only the matching DSN gets the real database name. Otherwise only the form %db%. with
        ' its dot is removed, so a bare %db% would stay in the text.
        If global_odbc_str = "DSN=bravodex" Then
            sqlstr = sqlstr.Replace("%db%", datbase)
        Else
            sqlstr = sqlstr.Replace("%db%.", "")
        End If

        Dim tmpdate As Date
        Dim prev_month_end As Date
        Dim monthrtmp As String

        monthrtmp = " 1" & AS_AT.Substring(8, 2) & AS_AT.Substring(3, 2) & AS_AT.Substring(0, 2) & " "

        ' This parses the as-at date itself. prev_month_end holds it for the %currentdate+N%
        ' tokens until it is reassigned further down.
        monthrtmp = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & AS_AT.Substring(0, 2)
        tmpdate = Convert.ToDateTime(monthrtmp)
        prev_month_end = tmpdate

        ' This yields 20240315 plus a trailing space, wrapped in quotes. The fixed 20 plus the
        ' last two year digits rebuilds the year only for 2000-2099.
        monthrtmp = "20" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        ' The closing % right after the name keeps this token from matching the longer
        ' %currentdate+Nd% tokens, so replacing it first does not disturb them.
        sqlstr = sqlstr.Replace("%currentdate%", "'" & monthrtmp & "'")

        ' The offsets count from the as-at date, so +30 days gives '20240414 '.
        tmpdate = prev_month_end.AddDays(30)
        monthrtmp = "20" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%currentdate+30d%", "'" & monthrtmp & "'")

        tmpdate = prev_month_end.AddDays(90)
        monthrtmp = "20" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%currentdate+90d%", "'" & monthrtmp & "'")

        tmpdate = prev_month_end.AddDays(180)
        monthrtmp = "20" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%currentdate+180d%", "'" & monthrtmp & "'")

        ' AddYears keeps the month and day, except that 29 February becomes 28 February in a
        ' non-leap year.
        tmpdate = prev_month_end.AddYears(1)
        monthrtmp = "20" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%currentdate+1yr%", "'" & monthrtmp & "'")

        tmpdate = prev_month_end.AddYears(3)
        monthrtmp = "20" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%currentdate+3yr%", "'" & monthrtmp & "'")

        ' From here on, dates use an unquoted form: a 1, then the two-digit year, month and day.
        ' %beginofmonth% becomes ' 1240301 ', with spaces on both sides.
        monthrtmp = " 1" & AS_AT.Substring(8, 2) & AS_AT.Substring(3, 2) & "01 "
        sqlstr = sqlstr.Replace("%beginofmonth%", monthrtmp)

        ' The first of the month minus one day is the last day of the previous month, 2024-02-29,
        ' which prev_month_end now holds.
        monthrtmp = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & "01"
        tmpdate = Convert.ToDateTime(monthrtmp)
        tmpdate = tmpdate.AddDays(-1)
        prev_month_end = tmpdate


        ' GetLastWorkingDay is called three times on the same date, once for each field. This
        ' token gets no leading space.
        monthrtmp = "1" & GetLastWorkingDay(prev_month_end).Year.ToString.Substring(2, 2) & GetLastWorkingDay(prev_month_end).Month.ToString().PadLeft(2, "0") & GetLastWorkingDay(prev_month_end).Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endoflastmonth%", monthrtmp)


        ' Day 31 is the upper bound for every month, so the range takes in every real day of the
        ' month whatever its length: ' between 1240201 and 1240231 '.
        monthrtmp = " between 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01" & " and 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "31 "
        sqlstr = sqlstr.Replace("%lastmonthrange%", monthrtmp)

        ' The same pattern is built straight from the AS_AT text for the as-at month: ' between
        ' 1240301 and 1240331 '.
        monthrtmp = " between 1" & AS_AT.Substring(8, 2) & AS_AT.Substring(3, 2) & "01" & " and 1" & AS_AT.Substring(8, 2) & AS_AT.Substring(3, 2) & "31 "
        sqlstr = sqlstr.Replace("%currentmonthrange%", monthrtmp)

        monthrtmp = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & "01"
        tmpdate = Convert.ToDateTime(monthrtmp)
        ' AddMonths rolls December into January of the next year. Here it gives ' between 1240401
        ' and 1240431 '.
        tmpdate = tmpdate.AddMonths(1)
        monthrtmp = " between 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01" & " and 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "31 "
        sqlstr = sqlstr.Replace("%interestcurrentmonthrange%", monthrtmp)

        Dim currentMonth_beggining_date_str As String
        Dim currentMonth_beggining_date As Date

        currentMonth_beggining_date_str = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & "01"
        currentMonth_beggining_date = Convert.ToDateTime(currentMonth_beggining_date_str)
        tmpdate = currentMonth_beggining_date.AddMonths(1)
        ' This holds the start of next month, 240401, without the leading 1 that the quarter range
        ' below prefixes.
        monthrtmp = tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01"

        tmpdate = currentMonth_beggining_date.AddMonths(-3)
        ' The lower bound is day 31 of the month three months back. For March 2024 this gives '
        ' between 1231231 and 1240401', with no trailing space.
        monthrtmp = " between 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "31" & " and 1" & monthrtmp

        sqlstr = sqlstr.Replace("%interestcurrentquarterrange%", monthrtmp)

        monthrtmp = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & "01"
        tmpdate = Convert.ToDateTime(monthrtmp)

        Dim tmpdate1 As Date
        tmpdate1 = tmpdate.AddMonths(1)
        ' The first of the next month minus one day is the as-at month's last day, 2024-03-31. It
        ' feeds %endofthismonth%, the year ranges and the %endofmonth+N% tokens.
        tmpdate = tmpdate1.AddDays(-1)

        prev_month_end = tmpdate

        monthrtmp = "1" & GetLastWorkingDay(prev_month_end).Year.ToString.Substring(2, 2) & GetLastWorkingDay(prev_month_end).Month.ToString().PadLeft(2, "0") & GetLastWorkingDay(prev_month_end).Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endofthismonth%", monthrtmp)

        ' Val compares the months as numbers, but YearBegins is pasted into the text as it stands,
        ' so it must have two digits. If the as-at month is on or after the first month of the
        ' year, the year starts in the same calendar year; otherwise it starts in the year before.
        ' YearBegins 01 gives ' between 1240101 and 1240331 ', and YearBegins 07 gives ' between
        ' 1230701 and 1240331 '.
        If Val(AS_AT.Substring(3, 2)) >= Val(YearBegins) Then
            monthrtmp = " between 1" & tmpdate.Year.ToString.Substring(2, 2) & YearBegins & "01" & " and 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        Else
            monthrtmp = " between 1" & (tmpdate.Year - 1).ToString.Substring(2, 2) & YearBegins & "01" & " and 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        End If

        sqlstr = sqlstr.Replace("%yeartodate%", CStr(monthrtmp))

        Dim interest_begin_date As Date

        ' The interest year starts one month after the year start, with the calendar year chosen
        ' by the same test. YearBegins 01 in 2024 gives 2024-02-01.
        If Val(AS_AT.Substring(3, 2)) >= Val(YearBegins) Then
            currentMonth_beggining_date_str = CStr(tmpdate.Year) & "-" & YearBegins & "-" & "01"
            currentMonth_beggining_date = Convert.ToDateTime(currentMonth_beggining_date_str)
            interest_begin_date = currentMonth_beggining_date.AddMonths(1)
        Else
            currentMonth_beggining_date_str = CStr(tmpdate.Year - 1) & "-" & YearBegins & "-" & "01"
            currentMonth_beggining_date = Convert.ToDateTime(currentMonth_beggining_date_str)
            interest_begin_date = currentMonth_beggining_date.AddMonths(1)
        End If


        ' The upper bound takes its year and month from the month end plus one month, but its day
        ' from the month end itself. So 2024-03-31 gives ' between 1240201 and 1240431 ', one
        ' month later than %yeartodate%.
        monthrtmp = " between 1" & interest_begin_date.Year.ToString.Substring(2, 2) & interest_begin_date.Month.ToString().PadLeft(2, "0") & "01" & " and 1" & (tmpdate.AddMonths(1)).Year.ToString.Substring(2, 2) & (tmpdate.AddMonths(1)).Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%interestyeartodate%", CStr(monthrtmp))


        ' The range spans the same month and day one year earlier up to the month end: ' between
        ' 1230331 and 1240331 '.
        monthrtmp = " between 1" & (tmpdate.Year - 1).ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " and 1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%lastoneyear%", CStr(monthrtmp))

        Dim month_begin_date As Date

        monthrtmp = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & "01"
        month_begin_date = Convert.ToDateTime(monthrtmp)

        ' Each +N token is the first day of the month that contains the first of the month plus N.
        ' From 2024-03-01, +30d lands on 03-31 and gives '1240301 ', and +90d lands on 05-30 and
        ' gives '1240501 '.
        tmpdate = month_begin_date.AddDays(30)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01 "
        sqlstr = sqlstr.Replace("%beginofmonth+30d%", monthrtmp)


        tmpdate = month_begin_date.AddDays(90)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01 "
        sqlstr = sqlstr.Replace("%beginofmonth+90d%", monthrtmp)

        tmpdate = month_begin_date.AddDays(180)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01 "
        sqlstr = sqlstr.Replace("%beginofmonth+180d%", monthrtmp)

        tmpdate = month_begin_date.AddYears(1)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01 "
        sqlstr = sqlstr.Replace("%beginofmonth+1yr%", monthrtmp)

        tmpdate = month_begin_date.AddYears(3)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & "01 "
        sqlstr = sqlstr.Replace("%beginofmonth+3yr%", monthrtmp)

        ' These count from the as-at month's end, not from the as-at date. 2024-03-31 plus 30 days
        ' gives '1240430 ', and plus 90 gives '1240629 '.
        tmpdate = prev_month_end.AddDays(30)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endofmonth+30d%", monthrtmp)

        tmpdate = prev_month_end.AddDays(90)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endofmonth+90d%", monthrtmp)

        tmpdate = prev_month_end.AddDays(180)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endofmonth+180d%", monthrtmp)

        tmpdate = prev_month_end.AddYears(1)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endofmonth+1yr%", monthrtmp)

        tmpdate = prev_month_end.AddYears(3)
        monthrtmp = "1" & tmpdate.Year.ToString.Substring(2, 2) & tmpdate.Month.ToString().PadLeft(2, "0") & tmpdate.Day.ToString().PadLeft(2, "0") & " "
        sqlstr = sqlstr.Replace("%endofmonth+3yr%", monthrtmp)

        Return sqlstr

    End Function

    ''' <summary>
    ''' Each previous-month history row sets the opening balance of the MBR700 item with the same
    ''' item_code, and the average is then recomputed. When the history has no rows for that month,
    ''' neither update runs. The function has no Return, so callers get Nothing.
    ''' </summary>
    Function PopulateMBR700()
        'Call this function from night batch soon after the population of MBR700 in MM

        Dim monthcurrentString As String
        Dim bckday As Date
        Dim runDate, prevRunDate As String
        Dim updateSqlStr As String
        Dim line As Double
        Dim dr As System.Data.OleDb.OleDbDataReader
        Dim cmdr As System.Data.OleDb.OleDbCommand
        Dim updateCmd As System.Data.OleDb.OleDbCommand
        ' Only the year and month of this string are used. The month also stands in as the day,
        ' which is always a valid date because 1 to 12 fit in any month. AS_AT 15/03/2024 gives
        ' prevRunDate 202402, and a January as-at date rolls back to December of the previous
        ' year.
        monthcurrentString = AS_AT.Substring(6, 4) & "-" & AS_AT.Substring(3, 2) & "-" & AS_AT.Substring(3, 2)
        bckday = Convert.ToDateTime(monthcurrentString)

        runDate = bckday.Year.ToString & bckday.Month.ToString.PadLeft(2, "0")
        bckday = bckday.AddMonths(-1)
        prevRunDate = bckday.Year.ToString & bckday.Month.ToString.PadLeft(2, "0")

        ' Any exception is shown and ends the run, and updates already made stay in place.
        Try : line = 0
            cmdr = New OleDbCommand
            With cmdr
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 1000
                .Connection.Open()
                ' RUNDT is matched as yyyyMM text.
                .CommandText = "Select * from MBR700_Hist" & " where RUNDT = '" & prevRunDate & "'"
                dr = .ExecuteReader()
            End With
            If dr.HasRows = True Then
                updateCmd = New OleDbCommand
                With updateCmd
                    ' The updates get a second connection because the first one stays tied to the
                    ' open reader while rows are read.
                    .Connection = New OleDbConnection(global_cnn_str)
                    .CommandTimeout = 1000
                    .Connection.Open()
                End With

                Do While dr.Read() = True
                    updateSqlStr = "UPDATE MBR700 SET OUTSTANDING_AT_BEGINNINGOFMONTH = ? where item_code = ?"
                    updateCmd.CommandText = updateSqlStr
                    ' Clearing first stops parameters piling up from row to row.
                    updateCmd.Parameters.Clear()
                    ' OleDb binds ? markers by position, not by these names, so the balance must
                    ' be added before the item code.
                    updateCmd.Parameters.AddWithValue("@outstanding", dr.Item("OUTSTANDING_AT_ENDOFMONTH"))
                    updateCmd.Parameters.AddWithValue("@item_code", dr.Item("item_code"))
                    updateCmd.ExecuteNonQuery()
                Loop
                updateCmd.Parameters.Clear()
                ' This update has no filter and runs after all opening balances are set, so MBR700
                ' rows with no history match are averaged with their existing opening value.
                updateSqlStr = "UPDATE MBR700 SET AVERAGE_OPENING_AND_CLOSING_BALANCE = ROUND((OUTSTANDING_AT_BEGINNINGOFMONTH + OUTSTANDING_AT_ENDOFMONTH)/2) "
                updateCmd.CommandText = updateSqlStr : updateCmd.ExecuteNonQuery()
                updateCmd.Connection.Close()
            End If
            dr.Close()
            cmdr.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' This writes MBR710 cells keyed by sl_no as text: naira for rows 1, 2, 3 and 9, and percent
    ''' for rows 5 to 10. The Object locals make the arithmetic late bound. Take an average balance
    ''' of 1000, interest of 10 and a config value of 1,200,000: row 3 gets 100, row 5 gets 12, row
    ''' 6 gets 120, row 7 gets 0, row 8 gets 132, and row 9 gets naira 95 and percent 13.86, with
    ''' 145.86 in row 10.
    ''' </summary>
    Function populateMBR710(ByVal numberOfZeroes As Integer)

        'Call this function from night batch only in january 1 OR when monthly MBR710 report is being 
        '   run the first time in every new year
        Dim second_quarter_total As Object
        Dim naira70400 As Object
        Dim interest70400 As Object
        Dim naira70600 As Object
        Dim percent70600 As Object
        Dim percent70401 As Object
        Dim thirteen As Object
        Dim sixteen As Object
        Dim ten As Object
        Dim p_c_of_700 As Object


        Try
            Dim updateSqlStr As String
            Dim q_value As Object

            q_value = 1
            For j = 1 To numberOfZeroes
                q_value = q_value * 10
            Next
            Dim Cmd As OleDbCommand
            Cmd = New OleDbCommand

            With Cmd
                .Connection = New OleDbConnection(global_cnn_str)
                .CommandTimeout = 1000
                .Connection.Open()

                '*************************Begin populating naira column of sl_no 1, 2 and 3 of mbr710 table
                .CommandText = "Select AVERAGE_OPENING_AND_CLOSING_BALANCE from MBR700 where item_code = '" & "70400" & "'"
                naira70400 = .ExecuteScalar()

                ' Only a DBNull result is turned into 0. The number then goes into the SQL text
                ' through ToString.
                If (Convert.IsDBNull(naira70400)) Then : naira70400 = 0 : End If

                updateSqlStr = "UPDATE MBR710" & " SET naira = " & naira70400.ToString & " where sl_no = '" & "1" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                .CommandText = "Select INTEREST_PAID_PAYABLE_DURING_MONTHS from MBR700 where item_code = '" & "70400" & "'"
                interest70400 = .ExecuteScalar()

                If (Convert.IsDBNull(interest70400)) Then : interest70400 = 0 : End If

                updateSqlStr = "UPDATE MBR710" & " SET naira = " & interest70400.ToString & " where sl_no = '" & "2" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                .CommandText = "Select RPTCODE from EFASS_CONFIG where cbncode = '3' and rpt = 'MBR710'"
                naira70600 = .ExecuteScalar()
                If (Convert.IsDBNull(naira70600)) Then : naira70600 = 0 : End If
                ' RPTCODE is treated as a number, divided by 12 and then by 1000, so 1,200,000
                ' becomes 100.
                naira70600 = (Convert.ToDecimal(naira70600) / 12) / 1000


                updateSqlStr = "UPDATE MBR710" & " SET naira = " & naira70600.ToString & " where sl_no = '" & "3" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                '*************************End populating naira column of sl_no 1, 2 and 3 of mbr710 table

                '*************************Begin populating percent column of sl_no 1, 2, 5, 6, 7 and 8 of mbr710 table

                percent70600 = If(naira70400 = 0, 0, Math.Abs(((interest70400 / naira70400) * 12) * 100))  'update "percent" column of sl 5 in mbr710 table.

                ' This annualises the interest rate: interest divided by the average balance,
                ' times 12, times 100, made positive. The If operator evaluates only the chosen
                ' branch, so a zero balance yields 0 without dividing. Math.Round on a Decimal
                ' rounds halves to even.
                updateSqlStr = "UPDATE MBR710" & " SET [PERCENT] = " & Math.Round(CDec(CDbl(percent70600)), 2) & " where sl_no = '" & "5" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                ' The row 3 figure is annualised the same way: 100 / 1000 × 12 × 100 = 120.
                percent70401 = If(naira70400 = 0, 0, ((naira70600 / naira70400) * 12) * 100)
                updateSqlStr = "UPDATE MBR710" & " SET [PERCENT] = " & Math.Round(CDec(CDbl(percent70401)), 2) & " where sl_no = '" & "6" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                sixteen = 0
                updateSqlStr = "UPDATE MBR710" & " SET [PERCENT] = " & Math.Round(CDec(CDbl(sixteen)), 2) & " where sl_no = '" & "7" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                ' Rows 5, 6 and 7 add up to row 8: 12 + 120 + 0 = 132.
                thirteen = percent70600 + percent70401 + sixteen
                updateSqlStr = "UPDATE MBR710" & " SET [PERCENT] = " & Math.Round(CDec(CDbl(thirteen)), 2) & " where sl_no = '" & "8" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                '*************************End populating percent column of sl_no 1, 2, 5, 6, 7 and 8 of mbr710 table

                '*************************Begin populating naira column of sl_no 9 mbr7710
                ten = naira70400 * 0.095
                ' Row 9's naira value is 9.5% of the average balance, so 1000 gives 95.
                updateSqlStr = "UPDATE MBR710" & " SET [NAIRA] = " & Math.Round(CDec(CDbl(ten)), 2) & " where sl_no = '" & "9" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

                ' This grosses thirteen up so that the added part is 9.5% of the grossed-up total.
                ' 132 / 0.905 is about 145.856, and minus 132 that rounds to 13.86, which is 9.5%
                ' of 145.86.
                p_c_of_700 = Math.Round(((thirteen / 0.905) - thirteen), 2)

                updateSqlStr = "UPDATE MBR710" & " SET [PERCENT] = " & Math.Round(CDec(CDbl(p_c_of_700)), 2) & " where sl_no = '" & "9" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()
                '*************************End populating naira column of sl_no 9 mbr7710

                '/*************************Begin populating percent column of sl_no 10 of mbr710 table
                second_quarter_total = thirteen + p_c_of_700
                ' Row 10 is thirteen plus that rounded share, 145.86. Because the share is already
                ' rounded, the total stays at two decimals.
                updateSqlStr = "UPDATE MBR710" & " SET [PERCENT] = " & Math.Round(CDec(CDbl(second_quarter_total)), 2) & " where sl_no = '" & "10" & "'"
                .CommandText = updateSqlStr : .ExecuteNonQuery()

            End With
            ' This line is reached only when every statement above succeeded.
            Cmd.Connection.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Function
End Module
