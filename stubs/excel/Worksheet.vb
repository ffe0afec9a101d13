' Stand-in for Excel, which these machines lack: worksheets and their ranges, with Excel's rules
' for End (Ctrl+arrow), Find, Offset and writing an array into a range.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.FileIO

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Keeps a sheet's cells in dictionaries keyed by row and column and turns CSV lines into
    ''' numbers, dates or text, while ranges read and write those cells and mimic Excel's End, Find,
    ''' Offset and Delete.
    ''' </summary>
    Public Class Worksheet
        Inherits Sheet

        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxColumn As Integer = 16384
        ''' <summary>What Excel writes into a cell that an array written to a range does not reach.</summary>
        Friend Const NotAvailable As String = "#N/A"

        Friend ReadOnly Values As New Dictionary(Of (Row As Integer, Col As Integer), Object)
        Friend ReadOnly Formats As New Dictionary(Of (Row As Integer, Col As Integer), Object)

        Friend Sub New(book As Workbook, Optional name As String = Nothing)
            MyBase.New(book, If(name, book.NextName("Sheet")))
        End Sub

        ''' <summary>Reads a CSV file as Excel does: quotes removed, numbers, dates and text told apart.</summary>
        Friend Sub ReadCsv(path As String)
            Dim row = 0
            For Each line In IO.File.ReadAllLines(path)
                row += 1
                Using parser As New TextFieldParser(New IO.StringReader(line))
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = True
                    Dim fields = parser.ReadFields()
                    If fields Is Nothing Then Continue For
                    For col = 1 To fields.Length
                        Store(row, col, Parse(fields(col - 1)))
                    Next
                End Using
            Next
        End Sub

        Private Shared Function Parse(field As String) As Object
            Dim number As Double, moment As Date
            If Double.TryParse(field, NumberStyles.Float, CultureInfo.CurrentCulture, number) Then Return number
            If Date.TryParse(field, CultureInfo.CurrentCulture, DateTimeStyles.None, moment) Then Return moment
            Return field
        End Function

        ''' <summary>An empty value, or an empty string, leaves the cell empty.</summary>
        Friend Sub Store(row As Integer, col As Integer, value As Object)
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "") Then
                Values.Remove((row, col))
            Else
                Values((row, col)) = value
            End If
        End Sub

        Friend Function Filled(row As Integer, col As Integer) As Boolean
            Return Values.ContainsKey((row, col))
        End Function

        Friend Function ValueAt(row As Integer, col As Integer) As Object
            Dim value As Object = Nothing
            Values.TryGetValue((row, col), value)
            Return value
        End Function

        ''' <summary>The cell as shown: a date in the cell's number format (yyyy-mm-dd hh:mm:ss style).</summary>
        Friend Function TextAt(row As Integer, col As Integer) As String
            Dim value = ValueAt(row, col)
            Dim format As Object = Nothing
            ' Only dates use the stored format here, and a number is shown through CStr whatever
            ' its format, while Excel applies the number format to numbers as well.
            If TypeOf value Is Date AndAlso Formats.TryGetValue((row, col), format) Then
                Return CDate(value).ToString(Regex.Replace(CStr(format), "(?<!h:?)mm(?!:s)", "MM").Replace("hh", "HH"), CultureInfo.InvariantCulture)
            End If
            Return If(value Is Nothing, "", CStr(value))
        End Function

        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Dim first = If(TypeOf Cell1 Is Range, CType(Cell1, Range), Excel.Range.FromAddress(Me, CStr(Cell1)))
            If Cell2 Is Nothing Then Return first
            Dim last = If(TypeOf Cell2 Is Range, CType(Cell2, Range), Excel.Range.FromAddress(Me, CStr(Cell2)))
            Return New Range(Me, Math.Min(first.Top, last.Top), Math.Min(first.Left, last.Left),
                             Math.Max(first.Bottom, last.Bottom), Math.Max(first.Right, last.Right))
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxColumn)
            End Get
        End Property

        Public Function Columns(Index As Integer) As Range
            Return New Range(Me, 1, Index, MaxRow, Index)
        End Function

        Public Function Rows(Index As Integer) As Range
            Return New Range(Me, Index, 1, Index, MaxColumn)
        End Function
    End Class

    Public Class Range
        Inherits ExcelObject

        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Top, Left, Bottom, Right As Integer
        ''' <summary>What Count counts: cells, or the Rows or Columns that the range was taken as.</summary>
        Private ReadOnly countBy As String

        Friend Sub New(sheet As Worksheet, top As Integer, left As Integer, bottom As Integer, right As Integer, Optional countBy As String = "Cells")
            If top < 1 OrElse left < 1 OrElse bottom > Worksheet.MaxRow OrElse right > Worksheet.MaxColumn Then
                Throw New COMException("The range lies outside the sheet.")
            End If
            Me.Sheet = sheet
            Me.Top = top : Me.Left = left : Me.Bottom = bottom : Me.Right = right
            Me.countBy = countBy
        End Sub

        ''' <summary>"B3", "IV1" or "A1:C5".</summary>
        Friend Shared Function FromAddress(sheet As Worksheet, address As String) As Range
            Dim cells = address.Split(":"c).Select(Function(a) Regex.Match(a.Replace("$", "").ToUpperInvariant(), "^([A-Z]+)(\d+)$")).ToArray()
            If cells.Any(Function(m) Not m.Success) Then Throw New COMException("Not a cell address: " & address)
            Dim cols = cells.Select(Function(m) m.Groups(1).Value.Aggregate(0, Function(n, ch) n * 26 + AscW(ch) - 64)).ToArray()
            Dim rows = cells.Select(Function(m) CInt(m.Groups(2).Value)).ToArray()
            Return New Range(sheet, rows.Min(), cols.Min(), rows.Max(), cols.Max())
        End Function

        Public ReadOnly Property Row As Integer
            Get
                Return Top
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, "Rows")
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, "Columns")
            End Get
        End Property

        Public ReadOnly Property Count As Long
            Get
                Dim height As Long = Bottom - Top + 1, width As Long = Right - Left + 1
                Return If(countBy = "Rows", height, If(countBy = "Columns", width, height * width))
            End Get
        End Property

        ''' <summary>Reads the first cell. A 2-D array is written from its lower bounds onto the range:
        ''' cells past the array's end get #N/A, array rows and columns past the range are dropped.
        ''' Any other value fills every cell.</summary>
        Public Property Value As Object
            Get
                ' Reads only the top-left cell even for a larger range, while Excel returns a 2-D
                ' array for a multi-cell range.
                Return Sheet.ValueAt(Top, Left)
            End Get
            Set(value As Object)
                Dim table = TryCast(value, Array)
                For r = 0 To Bottom - Top
                    For c = 0 To Right - Left
                        If table Is Nothing Then
                            Sheet.Store(Top + r, Left + c, value)
                        ElseIf r <= table.GetUpperBound(0) - table.GetLowerBound(0) AndAlso c <= table.GetUpperBound(1) - table.GetLowerBound(1) Then
                            Sheet.Store(Top + r, Left + c, table.GetValue(table.GetLowerBound(0) + r, table.GetLowerBound(1) + c))
                        Else
                            Sheet.Store(Top + r, Left + c, Worksheet.NotAvailable)
                        End If
                    Next
                Next
            End Set
        End Property

        Public ReadOnly Property Text As String
            Get
                Return Sheet.TextAt(Top, Left)
            End Get
        End Property

        ''' <summary>
        ''' Write-only in this stub, while Excel's property can also be read.
        ''' </summary>
        Public WriteOnly Property NumberFormatLocal As Object
            Set(value As Object)
                For r = Top To Bottom
                    For c = Left To Right
                        Sheet.Formats((r, c)) = value
                    Next
                Next
            End Set
        End Property

        Public Function Offset(Optional RowOffset As Integer = 0, Optional ColumnOffset As Integer = 0) As Range
            Return New Range(Sheet, Top + RowOffset, Left + ColumnOffset, Bottom + RowOffset, Right + ColumnOffset)
        End Function

        ''' <summary>Ctrl+arrow from the first cell: to the last filled cell of a filled block; else across
        ''' empty cells to the next filled one, or to the sheet's edge when none follows.</summary>
        Public Function [End](Direction As XlDirection) As Range
            Dim down = If(Direction = XlDirection.xlDown, 1, 0)
            Dim right = If(Direction = XlDirection.xlToRight, 1, If(Direction = XlDirection.xlToLeft, -1, 0))
            Dim r = Top, c = Left
            If Sheet.Filled(r, c) AndAlso Sheet.Filled(r + down, c + right) Then
                Do While Sheet.Filled(r + down, c + right)
                    r += down : c += right
                Loop
            Else
                Dim lastRow = If(Sheet.Values.Count = 0, 0, Sheet.Values.Keys.Max(Function(k) k.Row))
                Dim lastCol = If(Sheet.Values.Count = 0, 0, Sheet.Values.Keys.Max(Function(k) k.Col))
                Do
                    If (down = 1 AndAlso r >= lastRow) OrElse (right = 1 AndAlso c >= lastCol) Then
                        r = If(down = 1, Worksheet.MaxRow, r) : c = If(right = 1, Worksheet.MaxColumn, c)
                        Exit Do
                    End If
                    If c + right < 1 Then Exit Do
                    r += down : c += right
                Loop Until Sheet.Filled(r, c)
            End If
            Return New Range(Sheet, r, c, r, c)
        End Function

        ''' <summary>The first cell, row by row, whose text holds What, ignoring case; Nothing when none does.</summary>
        Public Function Find(What As Object) As Range
            ' The range's top-left cell is checked like any other and wins when it matches, while
            ' Excel without an After argument starts after that cell and reaches it last.
            Dim hits = Sheet.Values.Keys.Where(Function(k) k.Row >= Top AndAlso k.Row <= Bottom AndAlso k.Col >= Left AndAlso k.Col <= Right AndAlso
                Sheet.TextAt(k.Row, k.Col).IndexOf(CStr(What), StringComparison.OrdinalIgnoreCase) >= 0).ToList()
            If hits.Count = 0 Then Return Nothing
            Dim first = hits.OrderBy(Function(k) k.Row).ThenBy(Function(k) k.Col).First()
            Return New Range(Sheet, first.Row, first.Col, first.Row, first.Col)
        End Function

        ''' <summary>Removes the cells; the cells below move up to fill their place.</summary>
        Public Sub Delete()
            ' Always shifts cells up, while Excel, given no Shift argument, picks the direction
            ' from the range's shape.
            Dim height = Bottom - Top + 1
            For Each store In {Sheet.Values, Sheet.Formats}
                Dim moved = store.Where(Function(e) e.Key.Col >= Left AndAlso e.Key.Col <= Right AndAlso e.Key.Row >= Top).ToList()
                For Each entry In moved
                    store.Remove(entry.Key)
                Next
                For Each entry In moved.Where(Function(e) e.Key.Row > Bottom)
                    store((entry.Key.Row - height, entry.Key.Col)) = entry.Value
                Next
            Next
        End Sub
    End Class

End Namespace
