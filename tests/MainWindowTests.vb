''' <summary>
''' Starts the program's entry point and opens ConvertData from the main menu, then checks what the
''' user is offered. Module1.Main blocks while its main window is open. A timer therefore reads the
''' visible menus, toolbar buttons and header labels from inside that loop, then disposes the window
''' so Main returns. ProgramEndTests instead runs the program as a separate process driven by keys
''' and clicks.
''' </summary>
Public Class MainWindowTests
    Inherits TestData

    <Fact>
    Public Sub StartShowsMenusToolbarAndSettings()
        Dim main As FRM_EFASS_MAIN = Nothing
        Dim menus As New List(Of String)
        Dim buttons As New List(Of String)
        Dim labels As String = ""
        Dim probe As New Timer With {.Interval = 100}
        AddHandler probe.Tick, Sub()
                                   ' The timer polls every 100 ms until the window exists, then
                                   ' stops so that the window is read only once.
                                   main = Application.OpenForms.OfType(Of FRM_EFASS_MAIN).FirstOrDefault()
                                   If main Is Nothing Then Return
                                   probe.Stop()
                                   For Each item As MenuItem In main.Menu.MenuItems
                                       If item.Visible Then menus.Add(item.Text)
                                   Next
                                   For Each b As ToolBarButton In main.ToolBar1.Buttons
                                       If b.Visible Then buttons.Add(b.Text)
                                   Next
                                   labels = main.lblas_at.Text & "|" & main.lblinstitution.Text
                                   main.Dispose()
                               End Sub
        probe.Start()
        Module1.Main()
        Assert.Equal(New String() {"&File", "Data Conversion", "Window", "Help"}, menus.ToArray())
        Assert.Equal(New String() {"ConvertData", "GenerateXML", "Logoff"}, buttons.ToArray())
        Assert.Equal("30-11-2026|00999 - SAMPLE BANK PLC", labels)
    End Sub

    <Fact>
    Public Sub ConvertDataOpenedFromTheMenuListsEachReturnOnce()
        Dim main As New FRM_EFASS_MAIN
        main.Show()
        main.MenuItem253.PerformClick()
        ' Each return appears once, in the order shown.
        Dim reports As String() = CType(CurrentForm, CONVERTDATA).cboname.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToArray()
        Assert.Equal(New String() {"MBR100", "MBR150", "MBR200", "MBR310", "MBR410", "MBR800", "MBR900"}, reports)
    End Sub
End Class

Public Class ProgramEndTests
    Inherits TestData

    <Fact>
    Public Sub ExitEndsTheProgram()
        Dim shown As Boolean
        ' Alt+F opens the File menu, and Down and Return choose an item from it. True means the
        ' process ended within RunProgram's wait.
        Assert.True(RunProgram("^e-FASS Interface$", shown, "key alt+f", "key Down", "key Return"))
        Assert.True(shown)
    End Sub

    <Fact>
    Public Sub LogoffEndsTheProgram()
        ' Logoff is the third visible toolbar button.
        Dim shown As Boolean
        Assert.True(RunProgram("^e-FASS Interface$", shown, "mousemove --window %window 86 38", "click 1"))
    End Sub

    <Fact>
    Public Sub LicenceCheckRefusesAMadeUpKeyBeforeTheWindowOpens()
        ' With this key row the licence check shows its box before any main window opens. Return
        ' dismisses the box and the program exits, so shown stays false.
        execute_noaffected("", "insert into Efass_control (LICENCEKEY, EXPIRYDT, AS_AT) values ('1234.5678', '31-12-2027', '30-11-2026')")
        ' The message box is titled with the program's name.
        Dim shown As Boolean
        Assert.True(RunProgram("^eFASSInterface$", shown, "key Return"))
        Assert.False(shown)
    End Sub
End Class
