''' <summary>
''' Lays out the program's data folder for a test: the test runner's exe sits in bin/run, so the
''' program's DataSubdirectory() is bin/. Each test gets a fresh copy of the built database, the
''' shipped ini and the shipped schemas, footers, samples and workbooks.
''' </summary>
Public Class TestData
    Implements IDisposable
    Public Shared ReadOnly Source As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "src"))
    Public Shared ReadOnly Folder As String = DataSubdirectory()

    ''' <summary>What each message box said, in order.</summary>
    Public Shared Messages As New List(Of String)
    Public Shared Typed As String = ""
    Private Shared WithEvents Closer As Timer

    Public Sub New()
        For Each name As String In New String() {"database", "CSVUpload", "XMLOutput"}
            If Directory.Exists(Path.Combine(Folder, name)) Then Directory.Delete(Path.Combine(Folder, name), True)
        Next
        Directory.CreateDirectory(Path.Combine(Folder, "CSVUpload"))
        Directory.CreateDirectory(Path.Combine(Folder, "XMLOutput"))
        For Each name As String In New String() {"database", "SCHEMAS", "Footer", "sample", "xls"}
            If Directory.Exists(Path.Combine(Source, name)) Then CopyFolder(Path.Combine(Source, name), Path.Combine(Folder, name))
        Next
        File.Copy(Path.Combine(Source, "E-FASS-Interface.ini"), Path.Combine(Folder, "E-FASS-Interface.ini"), True)
        File.Copy(Path.Combine(Source, "Guidelines.txt"), Path.Combine(Folder, "Guidelines.txt"), True)
        loadinitialsettings()
        Messages.Clear()
        Typed = ""
        If Closer Is Nothing Then
            Closer = New Timer With {.Interval = 50}
            Closer.Start()
        End If
    End Sub

    ' The database is copied afresh; the other shipped files are only read, so once is enough.
    Private Shared Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(source)
            If f.EndsWith(".mdb") Or Not File.Exists(Path.Combine(target, Path.GetFileName(f))) Then File.Copy(f, Path.Combine(target, Path.GetFileName(f)), True)
        Next
    End Sub

    ' A message box or input box runs its own message loop, so this timer ticks while one is
    ' open: it notes the box's text, types Typed into an input box, and presses its Yes button
    ' (or OK, or its only button).
    Private Shared Sub Closer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Closer.Tick
        For Each f As Form In Application.OpenForms
            If f.Modal AndAlso f.Visible AndAlso (f.GetType().Name = "MessageBoxForm" OrElse f.GetType() Is GetType(Form)) Then
                Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                Dim chosen As Button = Nothing
                If text IsNot Nothing Then Messages.Add(CStr(text.GetValue(f)))
                For Each c As Control In f.Controls
                    If TypeOf c Is Label Then Messages.Add(c.Text)
                    If TypeOf c Is TextBox Then c.Text = Typed
                    If TypeOf c Is Button AndAlso (chosen Is Nothing OrElse c.Text.Replace("&", "") = "Yes" OrElse c.Text = "OK") Then chosen = CType(c, Button)
                Next
                chosen.PerformClick()
                Exit For
            End If
        Next
    End Sub

    ' Each test's windows go away with it; disposing raises no Closed event, so the main window's
    ' End is not reached.
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        closefile()
    End Sub

    ''' <summary>
    ''' Starts the program in a child process on this data folder, waits for a new window named
    ''' windowName, gives it the xdotool commands (keys, clicks; %window is that window), and tells
    ''' whether the program then ended. mainShown says whether a new main window had opened by then.
    ''' </summary>
    Public Shared Function RunProgram(ByVal windowName As String, ByRef mainShown As Boolean, ByVal ParamArray commands() As String) As Boolean
        Dim before As New List(Of String)(Windows(windowName).Concat(Windows("^e-FASS Interface$")))
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", "eFASSInterface.exe") With {.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, .UseShellExecute = False})
        Dim limit As Date = Now.AddSeconds(60)
        While Windows(windowName).Except(before).Count() = 0 AndAlso Now < limit
            Threading.Thread.Sleep(500)
        End While
        Threading.Thread.Sleep(2000)
        mainShown = Windows("^e-FASS Interface$").Except(before).Count() > 0
        Dim shown As String = Windows(windowName).Except(before).FirstOrDefault()
        ' Without a window manager the keyboard goes to the window under the pointer.
        Process.Start("xdotool", "mousemove --window " & shown & " 5 5").WaitForExit()
        For Each command As String In commands
            Process.Start("xdotool", command.Replace("%window", shown)).WaitForExit()
            Threading.Thread.Sleep(500)
        Next
        If program.WaitForExit(10000) Then Return True
        program.Kill()
        Return False
    End Function

    Private Shared Function Windows(ByVal name As String) As String()
        Dim search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --name """ & name & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return search.StandardOutput.ReadToEnd().Split(New Char() {vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
    End Function

End Class
