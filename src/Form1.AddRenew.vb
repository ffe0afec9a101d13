' Handles the add and renew buttons that fill an Excel chart from source data through late-bound
' COM objects. It also has two helpers that load the data's time span into the form. Workbook,
' sheet and chart references are class fields shared with the form's other methods. The tmpobj
' fields hold short-lived Range objects, each released with FinalReleaseComObject once read. Both
' handlers check the times, prepare the destination, show the progress window, run the source,
' paste times, chart one or two columns, apply options and release the source. A cancel tears down
' every Excel object and ends the process.
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The Des fields hold the destination application, Workbooks, workbook, Sheets, sheet, Charts
    ''' and chart; CancelEnd releases them from child to parent, before the application itself.
    ''' </summary>
    Public SheetSou As Object
    Public AppDes As Object
    Public BooksDes As Object
    Public BookDes As Object
    Public SheetsDes As Object
    Public SheetDes As Object
    Public ChartsDes As Object
    Public ChartDes As Object

    ''' <summary>
    ''' Scratch COM references reused across methods; each is released as soon as its value is read,
    ''' so Excel does not keep range objects alive.
    ''' </summary>
    Public tmpobj3 As Object
    Public tmpobj4 As Object
    Public tmpobj1 As Object
    Public tmpobj2 As Object

    ''' <summary>
    ''' Fills the start controls from A2 of the destination sheet, and the end controls from the
    ''' cell End(xlDown) reaches from A2, which is the last filled cell before a gap.
    ''' </summary>
    Sub TimeChartDisp()
        tmpobj3 = SheetDes.Range("A2")
        NumericSYear.Text = tmpobj3.Value.Year
        NumericSMonth.Text = tmpobj3.Value.Month
        NumericSDay.Text = tmpobj3.Value.Day
        NumericSHour.Text = tmpobj3.Value.Hour
        NumericSMin.Text = tmpobj3.Value.Minute
        NumericSSec.Text = tmpobj3.Value.Second
        Marshal.FinalReleaseComObject(tmpobj3)
        tmpobj1 = SheetDes.Range("A2")
        tmpobj4 = tmpobj1.End(Excel.XlDirection.xlDown)
        Marshal.FinalReleaseComObject(tmpobj1)
        ' Empty text means End(xlDown) ran past the data, for example when A3 is blank and it
        ' lands on an empty bottom row, so no end time exists and the process quits.
        If (tmpobj4.Text = "") Then
            EndError()
            MessageBox.Show(My.Resources.String15, "")
            Environment.Exit(0)
        End If
        NumericEYear.Text = tmpobj4.Value.Year
        NumericEMonth.Text = tmpobj4.Value.Month
        NumericEDay.Text = tmpobj4.Value.Day
        NumericEHour.Text = tmpobj4.Value.Hour
        NumericEMin.Text = tmpobj4.Value.Minute
        NumericESec.Text = tmpobj4.Value.Second
        Marshal.FinalReleaseComObject(tmpobj4)
    End Sub

    ''' <summary>
    ''' Finds the "Date" header in column 1 of the source sheet and takes the cell powOffset+1 rows
    ''' below as the first record; with powOffset 2 that is three rows under the header.
    ''' </summary>
    Sub TimeOriDisp()
        tmpobj1 = SheetSou.Columns(1)
        tmpobj2 = tmpobj1.Find(What:="Date")
        Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj1 = tmpobj2.Offset(1 + powOffset, 0)
        Marshal.FinalReleaseComObject(tmpobj2)
        ' staTime keeps the OLE date after ToHalfAdjust with 20, while Label14 shows the raw
        ' value.
        staTime = ToHalfAdjust(tmpobj1.Value.ToOADate, 20)
        Label14.Text = tmpobj1.Value
        Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj4 = tmpobj1.End(Excel.XlDirection.xlDown)

        ' A status line at the bottom of the column is not a time, so the end moves up one row to
        ' the last real record.
        If (tmpobj4.Text = "MEMORY FULL" Or tmpobj4.Text = "CARD FULL") Then
            tmpobj2 = tmpobj1.End(Excel.XlDirection.xlDown)
            Marshal.FinalReleaseComObject(tmpobj4)
            tmpobj4 = tmpobj2.Offset(-1, 0)
            Marshal.FinalReleaseComObject(tmpobj2)
        End If

        Marshal.FinalReleaseComObject(tmpobj1)
        ' endTime is stored as the plain OLE date, without the ToHalfAdjust step used for staTime.
        endTime = tmpobj4.Value.ToOADate
        Label15.Text = tmpobj4.Value
        Marshal.FinalReleaseComObject(tmpobj4)
    End Sub

    ''' <summary>
    ''' Adds a new chart to the destination workbook and fills it, with Form2 shown as an owned
    ''' progress window.
    ''' </summary>
    Private Sub ButtonAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAdd.Click
        Dim windowChart As New Form2()

        If (CheckTime() = False) Then Exit Sub
        ' The form stays disabled for the run; the normal exit paths re-enable it, and the other
        ' paths end the process.
        Me.Enabled = False

        ReleExcel()
        CheckCsv()

        ' CheckTime, ReleExcel and CheckCsv run before this, so their errors do not reach L1.
        On Error GoTo L1

        ChartsDes = AppDes.Charts
        ChartDes = ChartsDes.Add
        AppDes.Visible = True

        windowChart.Owner = Me
        windowChart.Show()

        If (RunSou() = False) Then
            comp_flag = True
            windowChart.Close()
            Me.Enabled = True
            Exit Sub
        End If
        TimePaste()

        windowChart.Enabled = True

        ' ComboBox3 adds a second series only while visible; cancFlag is checked after each call
        ' so a cancel stops further charting.
        ChartData(ComboBox2.Text, 1, windowChart)
        If (cancFlag) Then GoTo CancelEnd
        If (ComboBox3.Visible = True) Then
            ChartData(ComboBox3.Text, 2, windowChart)
            If (cancFlag) Then GoTo CancelEnd
        End If

        comp_flag = True
        windowChart.Close()

        ChartOption()

        ChartDes.Activate()
        NameSet()
        AppDes.Visible = True
        AppDes.ScreenUpdating = True
        AppDes.WindowState = Excel.XlWindowState.xlNormal

        RelSou()
        Me.Enabled = True
        Exit Sub

' With alerts off Excel deletes the first chart and sheet without asking; On Error Resume Next
' lets teardown go on when a reference was never set.
CancelEnd:
        RelSou()
        On Error Resume Next
        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)
        AppDes.DisplayAlerts = False
        BookDes.Charts(1).Delete()
        BookDes.Sheets(1).Delete()
        AppDes.DisplayAlerts = True
        Marshal.FinalReleaseComObject(ChartDes)
        Marshal.FinalReleaseComObject(ChartsDes)
        Marshal.FinalReleaseComObject(SheetDes)
        Marshal.FinalReleaseComObject(SheetsDes)
        Marshal.FinalReleaseComObject(BookDes)
        Marshal.FinalReleaseComObject(BooksDes)
        AppDes.ScreenUpdating = True
        Marshal.FinalReleaseComObject(AppDes)
        Environment.Exit(0)
        Exit Sub

L1:
        ' Excelの終了
        Err.Clear()
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        Environment.Exit(0)
    End Sub


    ''' <summary>
    ''' Refreshes the existing chart in place by clearing every cell of the destination sheet and
    ''' removing all series, then recharts by the same steps as ButtonAdd.
    ''' </summary>
    Private Sub ButtonRenew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRenew.Click
        Dim res_csv As Integer = 0
        Dim chartCount As Integer = 0

        Dim windowChart As Form2 = New Form2()

        If (CheckTime() = False) Then Exit Sub
        ReleExcelRe()

        res_csv = CheckCsvRe()

        On Error GoTo L1

        ' A result of 0 from CheckCsvRe ends the click before the form is disabled.
        If (res_csv = 0) Then Exit Sub
        Me.Enabled = False

        tmpobj1 = SheetDes.Cells
        AppDes.DisplayAlerts = False
        AppDes.Visible = True

        tmpobj1.Delete()
        Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = ChartDes.SeriesCollection
        chartCount = tmpobj1.Count
        Marshal.FinalReleaseComObject(tmpobj1)

        ' Index 1 is deleted each pass because the collection shrinks; with 3 series, item 1 goes
        ' three times, leaving none.
        For i As Integer = 0 To chartCount - 1
            tmpobj1 = ChartDes.SeriesCollection(1)
            tmpobj1.Delete()
            Marshal.FinalReleaseComObject(tmpobj1)
        Next


        windowChart.Owner = Me
        windowChart.Show()

        If (RunSou() = False) Then
            comp_flag = True
            windowChart.Close()
            Me.Enabled = True
            Exit Sub
        End If
        TimePaste()

        windowChart.Enabled = True

        ChartData(ComboBox2.Text, 1, windowChart)
        If (cancFlag) Then GoTo CancelEnd
        If (ComboBox3.Visible = True) Then
            ChartData(ComboBox3.Text, 2, windowChart)
            If (cancFlag) Then GoTo CancelEnd
        End If

        comp_flag = True
        windowChart.Close()

        ChartOption()

        ChartDes.Activate()

        RelSou()

        AppDes.Visible = True
        ' Alerts turned off before the cell delete come back on here on success.
        AppDes.DisplayAlerts = True

        AppDes.ScreenUpdating = True
        AppDes.WindowState = Excel.XlWindowState.xlNormal
        Me.Enabled = True
        Exit Sub

' Unlike the add path, cancel deletes no chart or sheet; it releases the references and ends the
' process.
CancelEnd:
        RelSou()
        On Error Resume Next
        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)
        AppDes.DisplayAlerts = False
        AppDes.DisplayAlerts = True
        Marshal.FinalReleaseComObject(ChartDes)
        Marshal.FinalReleaseComObject(ChartsDes)
        Marshal.FinalReleaseComObject(SheetDes)
        Marshal.FinalReleaseComObject(SheetsDes)
        Marshal.FinalReleaseComObject(BookDes)
        Marshal.FinalReleaseComObject(BooksDes)
        AppDes.ScreenUpdating = True
        Marshal.FinalReleaseComObject(AppDes)
        Environment.Exit(0)
        Exit Sub

L1:
        ' Excelの終了
        Err.Clear()
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        Environment.Exit(0)
    End Sub


    Sub RunCsv()

    End Sub


End Class
