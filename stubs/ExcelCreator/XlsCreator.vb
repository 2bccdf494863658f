' Stand-in for the commercial ExcelCreator component, which no package registry serves.
' It has only the members PrintHandler calls and hands the real work on to NPOI, reading the
' template .xls and writing the book out. Addresses are A1-style ("B7", "A1:ax68", any case),
' rows from 1. "**NAME" stands for every cell whose text is that marker.
Imports System.IO
Imports System.Text.RegularExpressions
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' XlsCreator loads the template workbook with NPOI and keeps its first sheet as the one every
''' later call works on, so OpenBook must succeed before Cell, RowDelete or any XlsCell member is
''' used. Cell turns an address or marker into an XlsCell holding zero-based row and column pairs,
''' and Value, Paste and XlsAttr.PosHorz then act on each pair, creating missing rows and cells as
''' they go. Copy and Paste share the creator's Clipboard, PosHorz reuses cloned styles kept in
''' Styles by original style index and alignment, and CloseBook writes the book to the output path
''' only when asked to save.
''' </summary>
Public Enum xlPosHorz
    Left = 21
    Center = 22
    Right = 23
End Enum

Public Class XlsCreator
    Implements IDisposable

    Friend Book As HSSFWorkbook
    Friend Sheet As ISheet
    Friend Clipboard As XlsCell
    Friend Styles As New Hashtable()
    Private output_file As String

    ''' <summary>Opens template as the book that CloseBook writes to output; -1 on failure.</summary>
    Public Function OpenBook(ByVal output As String, ByVal template As String) As Integer
        Try
            Using stream As New FileStream(template, FileMode.Open, FileAccess.Read)
                Book = New HSSFWorkbook(stream)
            End Using
            Sheet = Book.GetSheetAt(0)
            Styles.Clear()
            output_file = output
            Return 0
        Catch ex As Exception
            Book = Nothing
            Return -1
        End Try
    End Function

    Public Sub CloseBook(ByVal save As Boolean)
        If save AndAlso Book IsNot Nothing Then
            Using stream As New FileStream(output_file, FileMode.Create)
                Book.Write(stream)
            End Using
        End If
        Book = Nothing
        Sheet = Nothing
    End Sub

    Public Function Cell(ByVal address As String) As XlsCell
        If address.StartsWith("**") Then
            Dim found As New XlsCell(Me)
            For Each row As IRow In Sheet
                For Each c As ICell In row
                    If c.CellType = CellType.String AndAlso c.StringCellValue = address Then found.Places.Add(New Integer() {c.RowIndex, c.ColumnIndex})
                Next
            Next
            Return found
        End If
        Dim m As Match = Regex.Match(address, "^([A-Za-z]+)([1-9]\d*)(?::([A-Za-z]+)([1-9]\d*))?$")
        If Not m.Success Then Throw New ArgumentException("Bad cell address: " & address)
        Dim range As New XlsCell(Me)
        range.Top = CInt(m.Groups(2).Value) - 1
        range.Left = ColumnIndex(m.Groups(1).Value)
        range.Bottom = If(m.Groups(4).Success, CInt(m.Groups(4).Value) - 1, range.Top)
        range.Right = If(m.Groups(3).Success, ColumnIndex(m.Groups(3).Value), range.Left)
        For r As Integer = range.Top To range.Bottom
            For c As Integer = range.Left To range.Right
                range.Places.Add(New Integer() {r, c})
            Next
        Next
        Return range
    End Function

    ''' <summary>Deletes count rows from row index start (0 is the first row) and moves the rest up.</summary>
    Public Sub RowDelete(ByVal start As Integer, ByVal count As Integer)
        For r As Integer = start To start + count - 1
            Dim row As IRow = Sheet.GetRow(r)
            If row IsNot Nothing Then Sheet.RemoveRow(row)
        Next
        If Sheet.LastRowNum >= start + count Then
            Sheet.ShiftRows(start + count, Sheet.LastRowNum, -count, True, False)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Book = Nothing
        Sheet = Nothing
    End Sub

    Private Shared Function ColumnIndex(ByVal letters As String) As Integer
        Dim index As Integer = 0
        For Each ch As Char In letters.ToUpperInvariant()
            index = index * 26 + (AscW(ch) - AscW("A"c) + 1)
        Next
        Return index - 1
    End Function

    Friend Function GetCell(ByVal row_index As Integer, ByVal column As Integer) As ICell
        Dim row As IRow = If(Sheet.GetRow(row_index), Sheet.CreateRow(row_index))
        Return If(row.GetCell(column), row.CreateCell(column))
    End Function

End Class

''' <summary>One cell, a range, or every cell that holds a marker.</summary>
Public Class XlsCell
    Friend Owner As XlsCreator
    Friend Places As New List(Of Integer())
    Friend Top, Left, Bottom, Right As Integer

    Friend Sub New(ByVal creator As XlsCreator)
        Owner = creator
    End Sub

    Public WriteOnly Property Value() As Object
        Set(ByVal v As Object)
            For Each p As Integer() In Places
                Owner.GetCell(p(0), p(1)).SetCellValue(If(v Is Nothing, "", v.ToString()))
            Next
        End Set
    End Property

    Public ReadOnly Property Attr() As XlsAttr
        Get
            Return New XlsAttr(Me)
        End Get
    End Property

    Public Sub Copy()
        Owner.Clipboard = Me
    End Sub

    ''' <summary>Puts the copied range's values and styles here, its top-left cell on this one.</summary>
    Public Sub Paste()
        Dim source As XlsCell = Owner.Clipboard
        For Each p As Integer() In source.Places
            Dim from_row As IRow = Owner.Sheet.GetRow(p(0))
            Dim from_cell As ICell = If(from_row Is Nothing, Nothing, from_row.GetCell(p(1)))
            Dim to_row As Integer = Top + p(0) - source.Top
            Dim to_column As Integer = Left + p(1) - source.Left
            If from_cell Is Nothing Then
                Dim row As IRow = Owner.Sheet.GetRow(to_row)
                If row IsNot Nothing AndAlso row.GetCell(to_column) IsNot Nothing Then row.RemoveCell(row.GetCell(to_column))
                Continue For
            End If
            Dim to_cell As ICell = Owner.GetCell(to_row, to_column)
            to_cell.CellStyle = from_cell.CellStyle
            Select Case from_cell.CellType
                Case CellType.Numeric
                    to_cell.SetCellValue(from_cell.NumericCellValue)
                Case CellType.Boolean
                    to_cell.SetCellValue(from_cell.BooleanCellValue)
                Case CellType.Formula
                    to_cell.SetCellFormula(from_cell.CellFormula)
                Case Else
                    to_cell.SetCellValue(from_cell.ToString())
            End Select
        Next
    End Sub

    ''' <summary>Height of the row in points.</summary>
    Public WriteOnly Property RowHeight() As Single
        Set(ByVal height As Single)
            Dim row As IRow = If(Owner.Sheet.GetRow(Top), Owner.Sheet.CreateRow(Top))
            row.HeightInPoints = height
        End Set
    End Property

    Public ReadOnly Property RowHeight2() As Single
        Get
            Dim row As IRow = Owner.Sheet.GetRow(Top)
            Return If(row Is Nothing, Owner.Sheet.DefaultRowHeightInPoints, row.HeightInPoints)
        End Get
    End Property

    ''' <summary>True puts a page break above this row.</summary>
    Public WriteOnly Property Break() As Boolean
        Set(ByVal on_break As Boolean)
            If on_break AndAlso Top > 0 Then Owner.Sheet.SetRowBreak(Top - 1)
        End Set
    End Property
End Class

Public Class XlsAttr
    Private ReadOnly target As XlsCell

    Friend Sub New(ByVal cell As XlsCell)
        target = cell
    End Sub

    Public WriteOnly Property PosHorz() As xlPosHorz
        Set(ByVal position As xlPosHorz)
            Dim alignment As HorizontalAlignment = If(position = xlPosHorz.Center, HorizontalAlignment.Center, If(position = xlPosHorz.Right, HorizontalAlignment.Right, HorizontalAlignment.Left))
            For Each p As Integer() In target.Places
                Dim c As ICell = target.Owner.GetCell(p(0), p(1))
                Dim key As String = c.CellStyle.Index & "/" & alignment
                If Not target.Owner.Styles.ContainsKey(key) Then
                    Dim style As ICellStyle = target.Owner.Book.CreateCellStyle()
                    style.CloneStyleFrom(c.CellStyle)
                    style.Alignment = alignment
                    target.Owner.Styles(key) = style
                End If
                c.CellStyle = CType(target.Owner.Styles(key), ICellStyle)
            Next
        End Set
    End Property
End Class
