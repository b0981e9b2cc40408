''' <summary>
''' Shared state and startup for the program. Main fills the public arrays and settings fields from
''' the .ini file, checks the licence rows in the database, and only then runs the main form;
''' lic_info stops the process with End on any licence failure, so the form never opens then. The
''' loop counters i, j and k are public module fields. After loading they sit one past the last
''' stored line, parameter and description, and any other code that reuses them overwrites those
''' values.
''' </summary>
Module Module1
    ''' <summary>
    ''' Only row 1 is filled here, with each raw .ini line from column 1. Column 0 and the other
    ''' rows stay Nothing.
    ''' </summary>
    Public reports(10, 40000) As String
    ''' <summary>
    ''' Row 1 holds the comma-containing key and row 2 its value, paired by column.
    ''' </summary>
    Public reports_parm(3, 40000) As String
    ''' <summary>
    ''' Row 1 holds a plain key and row 2 its text, paired by column.
    ''' </summary>
    Public reports_desc(2, 40000) As String
    ''' <summary>
    ''' Set once when the module is first used, from the same folder logic that loadinitialsettings
    ''' uses to find the .ini file.
    ''' </summary>
    Public APPLICATION_PATH As String = DataSubdirectory()

    Public SampleReportName As String


    Public strpos1 As String
    Public strpos2 As String
    Public strpos3 As String
    Public strpos4 As String
    Public strpos5 As String
    Public strpos6 As String
    Public strpos7 As String


    Public Delim_pos1 As Char
    Public Delim_pos2 As Char
    Public Delim_pos3 As Char
    Public Delim_pos4 As Char
    Public Delim_pos5 As Char
    Public Delim_pos6 As Char
    Public Delim_pos7 As Char


    Public mystr As String

    Public lpos1 As Integer
    Public lpos2 As Integer
    Public lpos3 As Integer
    Public lpos4 As Integer
    Public lpos5 As Integer
    Public lpos6 As Integer
    Public lpos7 As Integer

    Public upos1 As Integer
    Public upos2 As Integer
    Public upos3 As Integer
    Public upos4 As Integer
    Public upos5 As Integer
    Public upos6 As Integer
    Public upos7 As Integer

    Public CurrentForm As Form

    Public Read As System.Data.OleDb.OleDbDataReader
    Public i As Integer
    Public j As Integer
    Public k As Integer
    Public ii As Integer
    Public jj As Integer
    Public kk As Integer

    Public HighReportIndex As Integer

    Public Plus As Integer
    Public itemp1 As Integer
    Public itemp2 As Integer
    Public itemp3 As Integer

    Public strtemp1 As String
    Public strtemp2 As String
    Public strtemp3 As String

    Public intResponse As Integer


    Public INST_CODE As String
    Public INST_NAME As String
    Public AS_AT As String
    Public LINE1 As String
    Public line2 As String
    Public CSVFILENAME As String

    Public YearBegins As String

    ''' <summary>
    ''' The settings load before the licence check, and the check runs before the form loop starts.
    ''' </summary>
    Sub Main()
        loadinitialsettings()
        lic_info()
        Application.Run(New FRM_EFASS_MAIN)
    End Sub

    Sub loadinitialsettings()
        Dim Report_Name As String
        Dim Key As String
        Dim Value As String
        Dim Equals As Integer
        ' Column 0 of every array is left unused because the counters start at 1.
        i = 1
        j = 1
        k = 1
        ii = 1
        jj = 1
        kk = 1
        ' Uses file number 1, so no other file may be open on that number at this point. Each line
        ' of the .ini file is KEY=value, split at the first "=": the settings below, a
        ' "<return>,<n>" parameter (reports_parm from 1) or a return's description (reports_desc
        ' from 1). reports(1, i) keeps every line from 1.
        FileOpen(1, DataSubdirectory() & "\" & "E-FASS-Interface" & ".ini", OpenMode.Input)
        Do While Not EOF(1)
            Report_Name = LineInput(1)
            Debug.WriteLine(Report_Name)
            reports(1, i) = Report_Name
            i = i + 1
            ' The value keeps everything after the first "=", untrimmed; only the key is trimmed.
            ' "INST_CODE = 001" gives key "INST_CODE" and value " 001". A line without "=" is kept
            ' only in reports.
            Equals = InStr(Report_Name, "=")
            If Equals > 0 Then
                Key = Trim(Left(Report_Name, Equals - 1))
                Value = Mid(Report_Name, Equals + 1)
                ' Key matching ignores case. A key that repeats overwrites the earlier setting,
                ' but repeated parameter or description keys each get a new column.
                Select Case UCase(Key)
                    Case "INST_CODE" : INST_CODE = Value
                    Case "INST_NAME" : INST_NAME = Value
                    Case "AS_AT" : AS_AT = Value
                    Case "YEARBEGINS" : YearBegins = Value
                    Case "LINE1" : LINE1 = Value
                    Case "LINE2" : line2 = Value
                    Case Else
                        If InStr(Key, ",") > 0 Then
                            reports_parm(1, j) = Key
                            reports_parm(2, j) = Value
                            j = j + 1
                        Else
                            reports_desc(1, k) = Key
                            reports_desc(2, k) = Value
                            k = k + 1
                        End If
                End Select
            End If
        Loop
        ' Ends one past the last line: three lines give lines at 1 to 3 and HighReportIndex 4. An
        ' empty file gives 1. More than 40000 lines throws IndexOutOfRangeException.
        HighReportIndex = i
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Returns the parent of the startup folder when that parent exists, otherwise the startup
    ''' folder. For example, "C:\App\bin\" loses its trailing separator and gives "C:\App".
    ''' </summary>
    Function DataSubdirectory() As String
        Dim strPath As String = Application.StartupPath

        ' make sure path doesn't end with "\"
        If strPath.EndsWith(IO.Path.DirectorySeparatorChar) Then strPath = strPath.Remove(strPath.Length - 1, 1)

        Dim idx As Integer = strPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
        If idx = 0 Then
            Return strPath
        Else
            Dim strRet As String = strPath.Substring(0, idx)
            If IO.Directory.Exists(strRet) Then
                Return (strRet)
            Else
                Return (strPath)
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks every Efass_control row with a non-blank LICENCEKEY. A row passes only if its key
    ''' equals enconeway of the fixed text plus EXPIRYDT, and its expiry is not before as_at.
    ''' </summary>
    Function lic_info()
        Dim cnn As New OleDb.OleDbConnection(global_cnn_str)
        cnn.Open()
        Dim myreader As System.Data.OleDb.OleDbDataReader
        myreader = execute_reader("SELECT * FROM Efass_control WHERE TRIM(LICENCEKEY) <> ''", cnn)
        If IsNothing(myreader) Then
            MsgBox("Missing licence information....")
            End
        End If
        Dim test_wth_expiry As String

        While myreader.Read
            Try
                Dim asatdt As String
                asatdt = Trim(myreader.Item("as_at"))

                Dim test_wthout_expiry As String
                ' The stored key must match this recomputed value exactly after trimming.
                ' Otherwise the program ends.
                test_wthout_expiry = Trim(enconeway("#ORACLE_SYBASE_MYSQL" & "#" & Trim(myreader.Item("EXPIRYDT")) & "#"))
                If Not Trim(myreader.Item("LICENCEKEY")) = test_wthout_expiry Then
                    MsgBox("Corrupt licence info, contact your vendor...")
                    End
                End If
                test_wth_expiry = Trim(myreader.Item("EXPIRYDT"))
                asatdt = asatdt.Trim
                test_wth_expiry = test_wth_expiry.Trim
                ' Both dates are read by position, with the year at characters 7–10, the month at
                ' 4–5 and the day at 1–2. A later year or month passes without looking further.
                If (CInt(Mid(test_wth_expiry, 7, 4)) < CInt(Mid(asatdt, 7, 4))) Then
                    MsgBox("Expired licence info, contact your vendor...")
                    End
                ElseIf (CInt(Mid(test_wth_expiry, 7, 4)) = CInt(Mid(asatdt, 7, 4))) Then
                    If (CInt(Mid(test_wth_expiry, 4, 2)) < CInt(Mid(asatdt, 4, 2))) Then
                        MsgBox("Expired licence info, contact your vendor...")
                        End
                    ElseIf (CInt(Mid(test_wth_expiry, 4, 2)) = CInt(Mid(asatdt, 4, 2))) Then
                        ' When the year and month are equal, this only warns and does not end the
                        ' program. An expiry day of 20 against an as_at day of 10 shows "expires
                        ' in 10 day(s)".
                        If (CInt(Mid(test_wth_expiry, 1, 2)) - CInt(Mid(asatdt, 1, 2))) <= 15 Then
                            MsgBox("Your licence expires in " & CInt(Mid(test_wth_expiry, 1, 2)) - CInt(Mid(asatdt, 1, 2)) & " day(s)....")
                        End If
                    End If
                End If
            Catch
                MsgBox("Corrupt licence info, contact your vendor...")
                End
            End Try
        End While
        cnn.Close()
    End Function


End Module
