' Builds and formats an Excel chart from a block of data on the destination sheet, closes the
' source workbook and its Excel instance, and fills two combo boxes with header cells from the
' source sheet. All three methods share the form-level COM references, and they reuse tmpobj1 to
' tmpobj4 as scratch slots. Each COM object is released with FinalReleaseComObject as soon as it
' has been used. HeadAdd reads SheetSou, so it has to run before RelSou releases that sheet and
' quits the source application.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub ChartOption()
        ' Any failure in this method jumps to L0, which ends the whole process instead of
        ' returning to the caller.
        On Error GoTo L0

        Dim CLY As String

        SheetDes.Activate()
        tmpobj3 = SheetDes.Range("A1")
        ' The data block runs from A1 down to the last filled cell before a blank in column A,
        ' then right along that row. For example, data in A1:D20 gives A20 and then D20, so the
        ' range is A1:D20.
        tmpobj1 = tmpobj3.End(Excel.XlDirection.xlDown)
        tmpobj4 = tmpobj1.End(Excel.XlDirection.xlToRight)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = SheetDes.Range(tmpobj3, tmpobj4)
        ' xlColumns makes each column a series, so column B becomes series 1 and column C becomes
        ' series 2, which the combined modes below rely on.
        ChartDes.SetSourceData(tmpobj1, Excel.XlRowCol.xlColumns)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = ChartDes.Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
        ' A category scale spaces the column A values evenly as labels instead of treating them as
        ' a date axis.
        tmpobj1.CategoryType = Excel.XlCategoryType.xlCategoryScale
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = SheetDes.Range("B1")
        ' The B1 header is passed through UnitMake to title the primary value axis.
        CLY = UnitMake(tmpobj1.Value)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = ChartDes.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
        tmpobj1.HasTitle = True
        tmpobj2 = tmpobj1.AxisTitle
        tmpobj2.Text = CLY
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)

        ' Indexes 0 to 2 set one chart type for the whole chart, and indexes 3 and 4 build a
        ' combination chart. Any other index, including -1 when nothing is selected, falls back to
        ' line with markers.
        If ComboBox1.SelectedIndex = 0 Then
            ChartDes.ChartType = Excel.XlChartType.xlLineMarkers
        ElseIf ComboBox1.SelectedIndex = 1 Then
            ChartDes.ChartType = Excel.XlChartType.xlColumnClustered
        ElseIf ComboBox1.SelectedIndex = 2 Then
            ChartDes.ChartType = Excel.XlChartType.xlArea
        ElseIf ComboBox1.SelectedIndex = 3 Then
            ' Series 2 exists only if the range has at least three columns. Otherwise the call
            ' fails and control goes to L0.
            tmpobj1 = ChartDes.SeriesCollection(1)
            tmpobj1.ChartType = Excel.XlChartType.xlLineMarkers
            Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

            tmpobj1 = ChartDes.SeriesCollection(2)
            tmpobj1.ChartType = Excel.XlChartType.xlLineMarkers
            tmpobj1.AxisGroup = Excel.XlAxisGroup.xlSecondary
            Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
            CLY = UnitMake(ComboBox3.Text)
            ' When UnitMake returns "NoUnit", the secondary axis is left without a title.
            If CLY <> "NoUnit" Then
                tmpobj1 = ChartDes.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlSecondary)
                tmpobj1.HasTitle = True
                tmpobj2 = tmpobj1.AxisTitle
                tmpobj2.Text = CLY
                Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
                Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
            End If
        ElseIf ComboBox1.SelectedIndex = 4 Then
            tmpobj1 = ChartDes.SeriesCollection(1)
            tmpobj1.ChartType = Excel.XlChartType.xlColumnClustered
            Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

            tmpobj1 = ChartDes.SeriesCollection(2)
            tmpobj1.ChartType = Excel.XlChartType.xlLineMarkers
            tmpobj1.AxisGroup = Excel.XlAxisGroup.xlSecondary
            Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

            CLY = UnitMake(ComboBox3.Text)
            If CLY <> "NoUnit" Then
                tmpobj1 = ChartDes.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlSecondary)
                tmpobj1.HasTitle = True
                tmpobj2 = tmpobj1.AxisTitle
                tmpobj2.Text = CLY
                Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
                Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
            End If
        Else
            ChartDes.ChartType = Excel.XlChartType.xlLineMarkers
        End If
        tmpobj1 = ChartDes.Axes(Excel.XlAxisType.xlCategory)
        ' xlLow keeps the category labels at the bottom of the plot even when the values go below
        ' zero.
        tmpobj1.TickLabelPosition = Excel.Constants.xlLow
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        ChartDes.HasTitle = True
        tmpobj1 = ChartDes.ChartTitle
        ' The title is switched on, and its text is then set to an empty string.
        tmpobj1.Text = ""
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = ChartDes.PlotArea
        tmpobj2 = tmpobj1.Interior
        ' The plot area is released here while its Interior is still held in tmpobj2.
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj2.ColorIndex = Excel.Constants.xlNone
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)

        Exit Sub
L0:
        ' The error is cleared, EndError runs, a message is shown, and the program exits with code
        ' 0.
        Err.Clear()
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        Environment.Exit(0)
    End Sub

    Public Sub RelSou()
        ' Child objects are released before their parents. Alerts are turned off so that
        ' Close(False) and Quit cannot show a save prompt.
        Runtime.InteropServices.Marshal.FinalReleaseComObject(rangeSou)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetSou)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetsSou)

        AppSou.DisplayAlerts = False
        BookSou.Close(False)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(BookSou)

        Runtime.InteropServices.Marshal.FinalReleaseComObject(BooksSou)
        AppSou.Quit()
        AppSou.DisplayAlerts = True

        Runtime.InteropServices.Marshal.FinalReleaseComObject(AppSou)
    End Sub

    Public Sub HeadAdd()
        Dim EndX, ColNum As Integer
        tmpobj2 = SheetSou.Columns(1)
        ' If no cell in column A matches, Find returns Nothing, and the Offset call then throws
        ' because this method has no error handler.
        tmpobj1 = tmpobj2.Find(What:="Date")
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)

        ' Headers start three columns to the right of the Date cell. For example, Date in A5 puts
        ' the first header at D5.
        tmpobj3 = tmpobj1.Offset(0, 3)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj4 = tmpobj3.End(Excel.XlDirection.xlToRight)

        tmpobj1 = SheetSou.Range(tmpobj3, tmpobj4)
        tmpobj2 = tmpobj1.Columns
        ' EndX is the number of columns from the first header up to the cell that End(xlToRight)
        ' reaches.
        EndX = tmpobj2.Count
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)

        For ColNum = 0 To EndX - 1
            tmpobj1 = tmpobj3.Offset(0, ColNum)
            ' The same header value is added to both combo boxes, keeping their item lists in
            ' step.
            ComboBox2.Items.Add(tmpobj1.Value)
            ComboBox3.Items.Add(tmpobj1.Value)
            Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        Next
        ' tmpobj3 stays alive through the loop as the anchor for every Offset and is released only
        ' afterwards.
        Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)

    End Sub
End Class
