' Form that shows a sample report's data. On load it reads sample\<SampleReportName>.xml under
' DataSubdirectory into a DataSet and binds it to the grid. SampleReportName must be set before
' the form loads.
Option Strict Off
Option Explicit On
Imports System.IO
Public Class sample

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub sample_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not SampleReportName = "" Then
            If Not File.Exists(DataSubdirectory() & "\sample\" & SampleReportName.Trim() & ".xml") Then
                MsgBox("File cannot be located...")
            Else
                ' The grid shows whatever tables ReadXml infers from the file.
                Dim ds = New DataSet
                ds.ReadXml(DataSubdirectory() & "\sample\" & SampleReportName.Trim() & ".xml")
                DataGrid1.DataSource = ds
            End If
        Else
            MsgBox("Please select a report .....")
        End If

    End Sub

End Class
