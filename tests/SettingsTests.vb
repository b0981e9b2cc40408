''' <summary>
''' Checks how the ini file feeds the globals and how the INI form writes them back.
''' loadinitialsettings fills the globals plus the reports_parm and reports_desc tables. Saving from
''' the form rewrites only the changed lines and updates the globals, while a blank required field
''' stops the save with a message.
''' </summary>
Public Class SettingsTests
    Inherits TestData

    Private ReadOnly IniFile As String = Path.Combine(Folder, "E-FASS-Interface.ini")

    <Fact>
    Public Sub StartLoadsTheIniIntoTheGlobalsAndLookups()
        ' Values keep any later '=' and quotes, and comma keys go to reports_parm rather than
        ' reports_desc.
        File.WriteAllLines(IniFile, New String() {"INST_CODE=123", "INST_NAME=A BANK=PLC", "AS_AT=31-01-2027", "YEARBEGINS=04",
            "LINE1=<?xml?>", "LINE2=<R ID=""XXXXXXXXXX"">", "Q1=FIRST RETURN", "Q1,0=Q1ID", "Q1,3=NIL"})
        loadinitialsettings()
        Assert.Equal(New String() {"123", "A BANK=PLC", "31-01-2027", "04", "<?xml?>", "<R ID=""XXXXXXXXXX"">"}, New String() {INST_CODE, INST_NAME, AS_AT, YearBegins, LINE1, line2})
        ' reports_parm holds keys in row 1 and values in row 2, one column per comma key in file
        ' order, starting at index 1.
        Assert.Equal(New String() {"Q1,0", "Q1ID", "Q1,3", "NIL"}, New String() {reports_parm(1, 1), reports_parm(2, 1), reports_parm(1, 2), reports_parm(2, 2)})
        Assert.Equal(New String() {"Q1", "FIRST RETURN"}, New String() {reports_desc(1, 1), reports_desc(2, 1)})
    End Sub

    <Fact>
    Public Sub CurrentParametersSaveChangesFileAndGlobals()
        Dim before() As String = File.ReadAllLines(IniFile)
        Dim f As New INI
        f.Show()
        f.TXTAS_AT.Text = "31-12-2026"
        f.TXTINST_NAME.Text = "NEW NAME BANK"
        f.CMDSAVE.PerformClick()
        Assert.Equal("31-12-2026|00999|NEW NAME BANK", AS_AT & "|" & INST_CODE & "|" & INST_NAME)
        Dim after() As String = File.ReadAllLines(IniFile)
        Assert.Equal(before.Length, after.Length)
        Assert.Contains("AS_AT=31-12-2026", after)
        Assert.Contains("INST_NAME=NEW NAME BANK", after)
        ' Every other line comes back unchanged and in the same order.
        Assert.Equal(before.Where(Function(l) Not l.StartsWith("AS_AT=") And Not l.StartsWith("INST_NAME=")), after.Where(Function(l) Not l.StartsWith("AS_AT=") And Not l.StartsWith("INST_NAME=")))
    End Sub

    <Fact>
    Public Sub CurrentParametersRefusesABlankField()
        Dim before As String = File.ReadAllText(IniFile)
        Dim f As New INI
        f.Show()
        ' A single space counts as blank, so the new date is not saved either, neither in the
        ' globals nor in the file.
        f.TXTINST_CODE.Text = " "
        f.TXTAS_AT.Text = "01-01-2000"
        f.CMDSAVE.PerformClick()
        Assert.Equal("Pls specify the reporting date, institution code and institution name...", Messages.Single())
        Assert.Equal("30-11-2026|00999", AS_AT & "|" & INST_CODE)
        Assert.Equal(before, File.ReadAllText(IniFile))
    End Sub
End Class
