''' <summary>
''' MDI container for the tool. Every menu item and toolbar button opens a new child window inside
''' it and stores that window in the shared CurrentForm variable.
''' </summary>
Public Class FRM_EFASS_MAIN

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub FRM_EFASS_MAIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lblas_at.Text = AS_AT
        ' For example, code "12" and name "Bank A" display as "12 - Bank A".
        lblinstitution.Text = INST_CODE & " - " & INST_NAME

    End Sub

    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Instantiate the new document object.
        CurrentForm = New validation

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()

    End Sub

    ''' <summary>
    ''' Each click builds a new instance, so repeated clicks open duplicate windows. CurrentForm
    ''' then refers only to the window opened last.
    ''' </summary>
    Private Sub MenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem11.Click
        'Instantiate the new document object.
        CurrentForm = New INI

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()

    End Sub

    Private Sub MenuItem7_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        'Instantiate the new document object.
        CurrentForm = New SetUp

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()

    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        'Instantiate the new document object.
        CurrentForm = New setup2

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()

    End Sub

    Private Sub MenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        'Instantiate the new document object.
        CurrentForm = New frmabout

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()

    End Sub

    Private Sub MenuItem251_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem251.Click
        'Instantiate the new document object.
        CurrentForm = New Guidelines

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()

    End Sub

    Private Sub MenuItem253_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem253.Click
        'Instantiate the new document object.
        CurrentForm = New CONVERTDATA

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()
    End Sub

    Private Sub MenuItem255_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem255.Click

        'Instantiate the new document object.
        CurrentForm = New mapping

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()
    End Sub

    Private Sub MenuItem256_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem256.Click

        'Instantiate the new document object.
        CurrentForm = New validation

        'Make the new document a MDI child of this document.
        CurrentForm.MdiParent = Me

        CurrentForm.Show()
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick


        ' The cases must match each ToolBarButton's Text exactly, as set in the designer. Renaming
        ' a button's Text makes its click do nothing, since unmatched text falls through the
        ' Select. The Mappings, Generalvalidation and Reportadmin buttons are hidden in the
        ' designer, so their cases run only if those buttons are made visible.
        Select Case e.Button.Text
            ' To add New Mappings
            Case "Mappings"
                'Instantiate the new document object.
                CurrentForm = New mapping

                'Make the new document a MDI child of this document.
                CurrentForm.MdiParent = Me

                CurrentForm.Show()

            Case "ConvertData"


                CurrentForm = New CONVERTDATA

                'Make the new document a MDI child of this document.
                CurrentForm.MdiParent = Me

                CurrentForm.Show()


            Case "Generalvalidation"

                CurrentForm = New validation

                'Make the new document a MDI child of this document.
                CurrentForm.MdiParent = Me

                CurrentForm.Show()


            Case "Reportadmin"


                CurrentForm = New SetUp

                'Make the new document a MDI child of this document.
                CurrentForm.MdiParent = Me

                CurrentForm.Show()
            Case "GenerateXML"

                ' Opens the same window as the Generate XML menu item.
                CurrentForm = New frmGenerateXML
                CurrentForm.MdiParent = Me
                CurrentForm.Show()
            ' End stops the process at once, without running Dispose or Finalize. Any open child
            ' window is dropped without its own closing handlers.
            Case "Logoff"
                End
        End Select


    End Sub

    Private Sub MenuItem257_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem257.Click
        CurrentForm = New frmMappings
        CurrentForm.MdiParent = Me
        CurrentForm.Show()
    End Sub

    Private Sub MenuItem258_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem258.Click
        CurrentForm = New EfassObjects
        CurrentForm.MdiParent = Me
        CurrentForm.Show()
    End Sub

    Private Sub MenuItem259_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem259.Click
        ' Opens the same window as the GenerateXML toolbar button.
        CurrentForm = New frmGenerateXML
        CurrentForm.MdiParent = Me
        CurrentForm.Show()

    End Sub

    Private Sub mnuExchRate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExchRate.Click
        CurrentForm = New frmExchangeRates
        CurrentForm.MdiParent = Me
        CurrentForm.Show()
    End Sub

    Private Sub mnuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetup.Click
        CurrentForm = New frmSetups
        CurrentForm.MdiParent = Me
        CurrentForm.Show()
    End Sub

    ''' <summary>
    ''' The labels are read again here, so changes to AS_AT, INST_CODE or INST_NAME made after Load
    ''' appear when the main window regains focus.
    ''' </summary>
    Private Sub FRM_EFASS_MAIN_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus

        lblas_at.Text = AS_AT
        lblinstitution.Text = INST_CODE & " - " & INST_NAME
    End Sub

    ''' <summary>
    ''' Closing the main window ends the whole process, so no child window or background work
    ''' outlives it.
    ''' </summary>
    Private Sub FRM_EFASS_MAIN_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        End


    End Sub

    ''' <summary>
    ''' Exit stops the process with End, the same way as the Logoff button.
    ''' </summary>
    Private Sub MenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem15.Click
        End
    End Sub
End Class
