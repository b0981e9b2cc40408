''' <summary>
''' Checks the Help menu: one item opens Guidelines as a read-only MDI child showing Guidelines.txt,
''' and another opens the About box, which its OK button disposes. A missing Guidelines.txt leaves
''' the text empty and raises one message.
''' </summary>
Public Class HelpTests
    Inherits TestData

    <Fact>
    Public Sub HelpMenuOpensGuidelinesAndAbout()
        Dim main As New FRM_EFASS_MAIN
        main.Show()
        main.MenuItem251.PerformClick()
        Dim guide As Guidelines = CType(CurrentForm, Guidelines)
        Assert.Same(main, guide.MdiParent)
        Assert.Equal(File.ReadAllText(Path.Combine(Folder, "Guidelines.txt")), guide.TXTGUIDELINES.Text)
        Assert.True(guide.TXTGUIDELINES.ReadOnly)
        main.MenuItem16.PerformClick()
        Dim about As frmabout = CType(CurrentForm, frmabout)
        Assert.Equal("eFASSInterface", about.LBLTITLE.Text)
        Assert.StartsWith("Version 1.0.0", about.LBLVERSION.Text)
        about.CMDOK.PerformClick()
        Assert.True(about.IsDisposed)
    End Sub

    <Fact>
    Public Sub GuidelinesSaysWhenItsFileIsMissing()
        ' The file is deleted after TestData copied it, so only this test sees it missing.
        File.Delete(Path.Combine(Folder, "Guidelines.txt"))
        Dim guide As New Guidelines
        guide.Show()
        Assert.Equal("", guide.TXTGUIDELINES.Text)
        Assert.StartsWith("Missing guidelines file", Messages.Single())
    End Sub
End Class
