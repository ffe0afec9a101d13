' Stand-in for Excel, which these machines lack: chart sheets, their series and axes. What Excel
' would draw is written to standard output by Show.
Namespace Microsoft.Office.Interop.Excel

    Public Class Chart
        Inherits Sheet

        Private type As XlChartType = XlChartType.xlColumnClustered
        Friend ReadOnly Series As New List(Of Series)
        Private ReadOnly axisOf As New Dictionary(Of (XlAxisType, XlAxisGroup), Axis)
        ''' <summary>The category column of the source data: the sheet, its column and rows.</summary>
        Private source As Range

        Public Property HasTitle As Boolean
        Public ReadOnly Property ChartTitle As New Caption
        Public ReadOnly Property PlotArea As New PlotArea

        Friend Sub New(book As Workbook)
            MyBase.New(book, book.NextName("Chart"))
        End Sub

        ''' <summary>Setting the chart's type sets every series' type; read, it is the first series' type.</summary>
        Public Property ChartType As XlChartType
            Get
                Return If(Series.Count = 0, type, Series(0).ChartType)
            End Get
            Set(value As XlChartType)
                type = value
                Series.ForEach(Sub(s) s.ChartType = value)
            End Set
        End Property

        ''' <summary>By columns: the first column holds the categories, the first row the series names,
        ''' each further column one series.</summary>
        Public Sub SetSourceData(Source As Range, Optional PlotBy As XlRowCol = XlRowCol.xlColumns)
            Me.source = New Range(Source.Sheet, Source.Top, Source.Left, Source.Bottom, Source.Left)
            Series.Clear()
            For col = Source.Left + 1 To Source.Right
                Series.Add(New Series(Me, New Range(Source.Sheet, Source.Top, col, Source.Bottom, col)) With {.ChartType = type})
            Next
        End Sub

        Public Function SeriesCollection(Optional Index As Object = Nothing) As Object
            If Index Is Nothing Then Return New SeriesCollection(Me)
            Return Series(CInt(Index) - 1)
        End Function

        Public Function Axes(Type As XlAxisType, Optional AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Axis
            If Not axisOf.ContainsKey((Type, AxisGroup)) Then axisOf((Type, AxisGroup)) = New Axis()
            Return axisOf((Type, AxisGroup))
        End Function

        ''' <summary>Writes the chart sheet as Excel would show it.</summary>
        Friend Sub Show(out As IO.TextWriter)
            out.WriteLine("Excel: chart sheet {0}: {1}{2}", Name, ChartType, If(HasTitle, ", title """ & ChartTitle.Text & """", ""))
            For Each entry In axisOf.Where(Function(a) a.Value.HasTitle AndAlso (a.Key.Item2 = XlAxisGroup.xlPrimary OrElse Series.Any(Function(x) x.AxisGroup = XlAxisGroup.xlSecondary)))
                out.WriteLine("  {0} axis ({1}) title: {2}", entry.Key.Item1, entry.Key.Item2, entry.Value.AxisTitle.Text)
            Next
            If source Is Nothing Then Return
            out.WriteLine("  categories ({0}): {1}", source.Sheet.Name, String.Join(" | ", Cells(source).Select(Function(c) c.Text)))
            For Each item In Series
                out.WriteLine("  series ""{0}"": {1}, {2}: {3}", item.Name, item.ChartType, item.AxisGroup, String.Join(" | ", Cells(item.Source).Select(Function(c) c.Text)))
            Next
        End Sub

        ''' <summary>The cells of a column under its first row.</summary>
        Private Shared Function Cells(column As Range) As IEnumerable(Of Range)
            Return Enumerable.Range(column.Top + 1, column.Bottom - column.Top).Select(Function(r) New Range(column.Sheet, r, column.Left, r, column.Left))
        End Function
    End Class

    Public Class Series
        Inherits ExcelObject

        Private ReadOnly chart As Chart
        ''' <summary>The source column: its first cell names the series, the cells under it are the values.</summary>
        Friend ReadOnly Source As Range

        Public Property ChartType As XlChartType
        Public Property AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary

        Friend Sub New(chart As Chart, source As Range)
            Me.chart = chart
            Me.Source = source
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Source.Text
            End Get
        End Property

        Public Sub Delete()
            chart.Series.Remove(Me)
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ExcelObject

        Private ReadOnly chart As Chart

        Friend Sub New(chart As Chart)
            Me.chart = chart
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return chart.Series.Count
            End Get
        End Property
    End Class

    Public Class Axis
        Inherits ExcelObject

        Public Property CategoryType As XlCategoryType
        Public Property HasTitle As Boolean
        Public ReadOnly Property AxisTitle As New Caption
        Public Property TickLabelPosition As Integer
    End Class

    ''' <summary>A chart or axis title.</summary>
    Public Class Caption
        Inherits ExcelObject

        Public Property Text As String = ""
    End Class

    Public Class PlotArea
        Inherits ExcelObject

        Public ReadOnly Property Interior As New Interior
    End Class

    Public Class Interior
        Inherits ExcelObject

        Public Property ColorIndex As Integer
    End Class

End Namespace
