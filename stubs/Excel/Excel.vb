' A stand-in for Excel's automation types (Microsoft.Office.Interop.Excel), with only the members the
' add-in calls. Workbooks.Open reads the whole workbook file through ExcelDataReader, so nothing stays
' open and Close and Quit have nothing to do; nothing is written back. Cells hold the values as the
' sheet holds them (text as String, numbers as Double); an empty cell, or one outside the sheet, is
' Nothing, as Excel gives an empty cell.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ExcelDataReader

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks()

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(Filename As String) As Workbook
            Return New Workbook(Filename)
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Sheets()

        Friend Sub New(path As String)
            Using stream As FileStream = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim rows As New List(Of Object())
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            For c As Integer = 0 To reader.FieldCount - 1
                                row(c) = reader.GetValue(c)
                            Next
                            rows.Add(row)
                        End While
                        Worksheets.Add(New Worksheet(rows))
                    Loop While reader.NextResult()
                End Using
            End Using
        End Sub

        Public Sub Close()
        End Sub
    End Class

    ' Excel's Sheets, 1-based.
    Public Class Sheets
        Private ReadOnly list As New List(Of Worksheet)

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return list(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Add(sheet As Worksheet)
            list.Add(sheet)
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly rows As List(Of Object())

        Public ReadOnly Property Cells As Range

        Friend Sub New(rows As List(Of Object()))
            Me.rows = rows
            Cells = New Range(Me, 1, 1)
        End Sub

        Friend Function GetValue(row As Integer, column As Integer) As Object
            If row < 1 OrElse row > rows.Count Then Return Nothing
            Dim cells As Object() = rows(row - 1)
            If column < 1 OrElse column > cells.Length Then Return Nothing
            Return cells(column - 1)
        End Function
    End Class

    ' A single cell; Cells(row, column) gives the cell at that 1-based row and column.
    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly row As Integer
        Private ReadOnly column As Integer

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
            Me.sheet = sheet
            Me.row = row
            Me.column = column
        End Sub

        Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
            Get
                Return New Range(sheet, row + CInt(RowIndex) - 1, column + CInt(ColumnIndex) - 1)
            End Get
        End Property

        Public ReadOnly Property Value As Object
            Get
                Return sheet.GetValue(row, column)
            End Get
        End Property
    End Class

End Namespace
