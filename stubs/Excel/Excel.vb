' Stand-in for Microsoft Excel and its interop assembly, which cannot be had here. It keeps
' workbooks in memory with only the members Data Loader calls, reads real .xls files through
' ExcelDataReader, and shows a workbook that is made visible the one way it can be here: the
' caption, then each sheet's name and its rows, cells tab-separated, on standard output.
Imports System.Collections.Generic
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlRight = -4152
    End Enum

    Public Enum XlBordersIndex
        xlEdgeBottom = 9
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum

    Public Enum XlBorderWeight
        xlMedium = -4138
    End Enum

    ''' <summary>
    ''' The ProgId lets CreateObject("Excel.Application") find this class.
    ''' </summary>
    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Public Property Caption As String = "Microsoft Excel"
        Public Property DisplayAlerts As Boolean = True
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As Workbooks

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        ''' <summary>
        ''' Closes every workbook without saving.
        ''' </summary>
        Public Sub Quit()
            Workbooks.Close()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly _application As Application
        Private ReadOnly _books As New List(Of Workbook)

        Friend Sub New(application As Application)
            _application = application
        End Sub

        ''' <summary>
        ''' A new workbook with one empty sheet, which becomes the active workbook.
        ''' </summary>
        Public Function Add() As Workbook
            Dim book As New Workbook(_application)
            book.Worksheets.Add("Sheet1")
            _books.Add(book)
            Return book
        End Function

        ''' <summary>
        ''' Reads every sheet of an .xls or .xlsx file into a new active workbook.
        ''' </summary>
        Public Function Open(Filename As String) As Workbook
            Dim book As New Workbook(_application)
            Using stream As FileStream = File.Open(Filename, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using reader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As Worksheet = book.Worksheets.Add(reader.Name)
                        Dim row As Integer = 0
                        While reader.Read()
                            row += 1
                            For column As Integer = 1 To reader.FieldCount
                                Dim value As Object = reader.GetValue(column - 1)
                                If value IsNot Nothing Then sheet.Cells(row, column) = value
                            Next
                        End While
                    Loop While reader.NextResult()
                End Using
            End Using
            _books.Add(book)
            Return book
        End Function

        Friend ReadOnly Property Active As Workbook
            Get
                If _books.Count = 0 Then Return Nothing
                Return _books(_books.Count - 1)
            End Get
        End Property

        Friend Sub Close()
            _books.Clear()
        End Sub
    End Class

    Public Class Workbook
        Private ReadOnly _window As Window

        Public ReadOnly Property Application As Application
        Public ReadOnly Property Worksheets As New Sheets

        Friend Sub New(application As Application)
            Me.Application = application
            _window = New Window(Me)
        End Sub

        ''' <summary>
        ''' A workbook has the one window.
        ''' </summary>
        Public ReadOnly Property Windows(Index As Integer) As Window
            Get
                Return _window
            End Get
        End Property

        ''' <summary>
        ''' Writes the caption, then each sheet's name and its rows from row 1 to the last filled
        ''' one, each row's cells from column 1 to its last filled one, tab-separated, as shown.
        ''' </summary>
        Friend Sub Show()
            Console.Out.WriteLine(Application.Caption)
            For Each sheet As Worksheet In Worksheets
                Console.Out.WriteLine(sheet.Name)
                For row As Integer = 1 To sheet.LastRow
                    Dim texts As New List(Of String)
                    For column As Integer = 1 To sheet.LastColumn(row)
                        texts.Add(sheet.Cells(row, column).Text)
                    Next
                    Console.Out.WriteLine(String.Join(vbTab, texts))
                Next
            Next
            Console.Out.Flush()
        End Sub
    End Class

    Public Class Window
        Private ReadOnly _workbook As Workbook
        Private _visible As Boolean

        Friend Sub New(workbook As Workbook)
            _workbook = workbook
        End Sub

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                If value Then _workbook.Show()
            End Set
        End Property
    End Class

    Public Class Sheets
        Implements IEnumerable(Of Worksheet)

        Private ReadOnly _sheets As New List(Of Worksheet)

        ''' <summary>
        ''' Sheets are numbered from 1.
        ''' </summary>
        Default Public ReadOnly Property Item(Index As Integer) As Worksheet
            Get
                Return _sheets(Index - 1)
            End Get
        End Property

        Friend Function Add(name As String) As Worksheet
            Dim sheet As New Worksheet With {.Name = name}
            _sheets.Add(sheet)
            Return sheet
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Worksheet) Implements IEnumerable(Of Worksheet).GetEnumerator
            Return _sheets.GetEnumerator()
        End Function

        Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _sheets.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Private ReadOnly _cells As New Dictionary(Of Tuple(Of Integer, Integer), Cell)
        Friend ReadOnly ColumnFormats As New Dictionary(Of Integer, Object)

        Public Property Name As String

        ''' <summary>
        ''' All cells; Cells(row, column) is the one cell.
        ''' </summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, False)
            End Get
        End Property

        Public ReadOnly Property Columns(Index As Integer) As Range
            Get
                Return New Range(Me, 1, Index, True)
            End Get
        End Property

        ''' <summary>
        ''' The block from one corner cell to the other; its top-left cell stands for it.
        ''' </summary>
        Public ReadOnly Property Range(Cell1 As Range, Cell2 As Range) As Range
            Get
                Return Cell1
            End Get
        End Property

        Public Sub Activate()
        End Sub

        Friend Function GetCell(row As Integer, column As Integer) As Cell
            Dim key As Tuple(Of Integer, Integer) = Tuple.Create(row, column)
            If Not _cells.ContainsKey(key) Then _cells(key) = New Cell
            Return _cells(key)
        End Function

        Friend ReadOnly Property LastRow As Integer
            Get
                Dim last As Integer = 0
                For Each entry As KeyValuePair(Of Tuple(Of Integer, Integer), Cell) In _cells
                    If entry.Value.Value IsNot Nothing Then last = Math.Max(last, entry.Key.Item1)
                Next
                Return last
            End Get
        End Property

        Friend ReadOnly Property LastColumn(row As Integer) As Integer
            Get
                Dim last As Integer = 0
                For Each entry As KeyValuePair(Of Tuple(Of Integer, Integer), Cell) In _cells
                    If entry.Key.Item1 = row AndAlso entry.Value.Value IsNot Nothing Then last = Math.Max(last, entry.Key.Item2)
                Next
                Return last
            End Get
        End Property
    End Class

    Friend Class Cell
        Public Value As Object
        Public NumberFormat As Object
        Public HorizontalAlignment As Object
        Public ReadOnly Font As New Font
        Public ReadOnly Borders As New Dictionary(Of XlBordersIndex, Border)
    End Class

    ''' <summary>
    ''' One cell, or a whole column, of a sheet.
    ''' </summary>
    Public Class Range
        Private ReadOnly _sheet As Worksheet
        Private ReadOnly _row As Integer
        Private ReadOnly _column As Integer
        Private ReadOnly _wholeColumn As Boolean

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, wholeColumn As Boolean)
            _sheet = sheet
            _row = row
            _column = column
            _wholeColumn = wholeColumn
        End Sub

        Private ReadOnly Property Cell As Cell
            Get
                Return _sheet.GetCell(_row, _column)
            End Get
        End Property

        ''' <summary>
        ''' The cell at row and column, counted from this range's top-left cell; setting it sets
        ''' the cell's value.
        ''' </summary>
        Default Public Property Item(RowIndex As Integer, ColumnIndex As Integer) As Object
            Get
                Return New Range(_sheet, _row + RowIndex - 1, _column + ColumnIndex - 1, False)
            End Get
            Set(value As Object)
                _sheet.GetCell(_row + RowIndex - 1, _column + ColumnIndex - 1).Value = value
            End Set
        End Property

        ''' <summary>
        ''' The value as shown: a number, or text that reads as one, in the cell's number format
        ''' or else its column's.
        ''' </summary>
        Public ReadOnly Property Text As String
            Get
                Dim value As Object = Cell.Value
                If value Is Nothing Then Return ""
                Dim format As Object = Cell.NumberFormat
                If format Is Nothing AndAlso _sheet.ColumnFormats.ContainsKey(_column) Then format = _sheet.ColumnFormats(_column)
                Dim number As Double
                If format IsNot Nothing AndAlso Double.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                    Return number.ToString(CStr(format), CultureInfo.InvariantCulture)
                End If
                Return Convert.ToString(value, CultureInfo.InvariantCulture)
            End Get
        End Property

        Public Property NumberFormat As Object
            Get
                If _wholeColumn Then Return If(_sheet.ColumnFormats.ContainsKey(_column), _sheet.ColumnFormats(_column), Nothing)
                Return Cell.NumberFormat
            End Get
            Set(value As Object)
                If _wholeColumn Then
                    _sheet.ColumnFormats(_column) = value
                Else
                    Cell.NumberFormat = value
                End If
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return Cell.HorizontalAlignment
            End Get
            Set(value As Object)
                Cell.HorizontalAlignment = value
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return Cell.Font
            End Get
        End Property

        Public ReadOnly Property Borders(Index As XlBordersIndex) As Border
            Get
                If Not Cell.Borders.ContainsKey(Index) Then Cell.Borders(Index) = New Border
                Return Cell.Borders(Index)
            End Get
        End Property

        ''' <summary>
        ''' Merged cells show the top-left value, which is where it already stands.
        ''' </summary>
        Public Sub Merge()
        End Sub

        ''' <summary>
        ''' Column widths do not show in the text a workbook is shown as.
        ''' </summary>
        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Property Bold As Boolean
        Public Property Color As Object
        Public Property ColorIndex As Object
    End Class

    Public Class Border
        Public Property LineStyle As Object
        Public Property Weight As Object
        Public Property Color As Object
        Public Property ColorIndex As Object
    End Class

End Namespace
