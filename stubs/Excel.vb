' Stand-in for Excel automation (Microsoft.Office.Interop.Excel), a host program that can't run
' here: only the members that PopulateFromExcel calls. Workbooks.Open reads the whole workbook,
' .xls or .xlsx, through the ExcelDataReader package; a cell past the sheet's data is Nothing.
Imports System.Collections.Generic
Imports System.IO
Imports ExcelDataReader

Namespace Global.Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>
        ''' Does nothing here, whereas Excel's Quit ends the Excel process.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Public Function Open(ByVal Filename As String) As Workbook
            Dim book As New Workbook
            Using stream As FileStream = File.Open(Filename, FileMode.Open, FileAccess.Read)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As New Worksheet
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            For column As Integer = 0 To reader.FieldCount - 1
                                row(column) = reader.GetValue(column)
                            Next
                            sheet.Rows.Add(row)
                        End While
                        book.SheetsByName(reader.Name) = sheet
                    Loop While reader.NextResult()
                End Using
            End Using
            Return book
        End Function
    End Class

    Public Class Workbook
        Friend SheetsByName As New Dictionary(Of String, Worksheet)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Finds sheets by name only, in any case. An integer such as 1 is looked up as the name
        ''' "1", whereas Excel takes it as the first sheet.
        ''' </summary>
        Public ReadOnly Property Sheets(ByVal Index As Object) As Worksheet
            Get
                If Not SheetsByName.ContainsKey(CStr(Index)) Then Throw New ArgumentException("The workbook has no sheet " & CStr(Index) & ".")
                Return SheetsByName(CStr(Index))
            End Get
        End Property

        Public Sub Close()
        End Sub
    End Class

    Public Interface _Worksheet
        Sub Activate()
    End Interface

    Public Class Worksheet
        Implements _Worksheet

        Friend Rows As New List(Of Object())

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here, whereas in Excel it makes the sheet active.
        ''' </summary>
        Public Sub Activate() Implements _Worksheet.Activate
        End Sub
    End Class

    Public Class Range
        Private Sheet As Worksheet
        Private Row As Integer
        Private Column As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer)
            Me.Sheet = sheet
            Me.Row = row
            Me.Column = column
        End Sub

        Default Public ReadOnly Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
            Get
                Return New Range(Sheet, CInt(RowIndex), CInt(ColumnIndex))
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                If Row > Sheet.Rows.Count OrElse Column > Sheet.Rows(Row - 1).Length Then Return Nothing
                Dim cell As Object = Sheet.Rows(Row - 1)(Column - 1)
                If TypeOf cell Is DBNull Then Return Nothing
                Return cell
            End Get
        End Property
    End Class

End Namespace
