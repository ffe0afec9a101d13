Imports Microsoft.Office.Interop.Excel

''' <summary>The rules that the jobs rest on, related cases grouped.</summary>
Public Class RuleTests

    ''' <summary>Add graph of a 29-sample log at 1min: groups of samples 1-6, 7-12, 13-18, 19-24 and a short 25-28.</summary>
    <Theory>
    <InlineData("P_Max[W]", "8 9 9 8 9")>
    <InlineData("P_Max[W]", "-2 -1 -1 -2 -1", -10)>
    <InlineData("P_Min[W]", "-9 -3 3 9 15")>
    <InlineData("Freq[Hz]", "50.6 51.2 51.8 52.4 52.8")>
    Sub ChartDataReducesEachGroup(item As String, values As String, Optional maxBase As Integer = 0)
        OnUiThread(Sub(main)
                       ' Each row after the first reduces its group: P_Max takes the highest, so
                       ' 7i mod 10 over samples 1-6 (7,4,1,8,5,2) gives 8; P_Min the lowest,
                       ' sample 1's -9; Freq gives 50.6, sample 6's value, both the group's last
                       ' and its highest.
                       Open(main, WriteLog(29, maxBase:=maxBase))
                       main.ComboBox2.SelectedItem = item
                       main.ComboBox4.SelectedItem = "1min"
                       main.ButtonAdd.PerformClick()
                       ' The first data row is empty and converts to an empty string, so the join
                       ' starts with the space that separates the B1 header from the values.
                       Assert.Equal(item & " " & values, main.SheetDes.Range("B1").Text & String.Join(" ", Column(main.SheetDes, 2).Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))
                   End Sub)
    End Sub

    ''' <summary>A start between two samples begins at the next one; an end at the recorded end, off the
    ''' interval's grid, still takes the last recorded row.</summary>
    <Theory>
    <InlineData(25, 280, "1min", 30, 280, 6)>
    <InlineData(0, 285, "10sec", 0, 285, 30)>
    Sub TimePasteSamplesThePeriod(fromSecond As Integer, toSecond As Integer, interval As String, first As Integer, last As Integer, count As Integer)
        OnUiThread(Sub(main)
                       ' The extra row at 285 s, off the 10 s grid, is written only for the case
                       ' that asks for an end at 285.
                       Open(main, WriteLog(29, tail:={"""2014/01/01 00:04:45"",285,""0000"",1,1,1,1,1"}.Take(If(toSecond = 285, 1, 0)).ToArray()))
                       main.ComboBox4.SelectedItem = interval
                       SetPeriod(main, At(0).AddSeconds(fromSecond), At(0).AddSeconds(toSecond))
                       main.ButtonAdd.PerformClick()
                       Dim times = Column(main.SheetDes, 1)
                       ' Case 1: 25 s falls between samples 2 and 3, so rows run 30, 90, 150, 210,
                       ' 270 and the recorded end 280, six in all. Case 2: 29 rows from 0 to 280
                       ' plus the row at 285 make 30.
                       Assert.Equal({At(0).AddSeconds(first), At(0).AddSeconds(last), CObj(count)}, {times.First(), times.Last(), times.Length})
                   End Sub)
    End Sub

    <Fact>
    Sub MoreThan1000RowsGiveTheNoticeAndDrawTheFirst1000()
        OnUiThread(Sub(main)
                       ' 1005 samples bring one notice, answered OK, and keep samples 0 to 999;
                       ' asking for an end at At(1004) afterwards still yields exactly 1000 rows
                       ' ending at At(999).
                       Open(main, WriteLog(1005), "OK")
                       Assert.Equal({"DialogForm", "The file holds more than 1000 data rows; only the first 1000 were taken."}, Shown)
                       Assert.Equal(At(999), Column(main.SheetDes, 1).Last())
                       SetPeriod(main, At(0), At(1004))
                       main.ButtonAdd.PerformClick()
                       Dim times = Column(main.SheetDes, 1)
                       Assert.Equal({CObj(1000), At(999)}, {times.Length, times.Last()})
                   End Sub)
    End Sub

    ''' <summary>POWER rows under the header are skipped; a STOP row or a last MEMORY FULL row is no sample.</summary>
    <Theory>
    <InlineData("""2013/12/31 23:59:40"",""POWER"",""0000"",,,,,", "")>
    <InlineData("", """2014/01/01 00:04:50"",""STOP"",""0000"",,,,,")>
    <InlineData("", """MEMORY FULL""")>
    Sub SourceFileEdgesAreNotDrawn(lead As String, tail As String)
        OnUiThread(Sub(main)
                       ' Empty InlineData strings are filtered out, so each case writes either two
                       ' POWER rows under the header or one STOP or MEMORY FULL row at the end.
                       Open(main, WriteLog(29, lead:={lead, lead}.Where(Function(l) l <> "").ToArray(), tail:={tail}.Where(Function(l) l <> "").ToArray()))
                       Assert.Equal(Enumerable.Range(0, 29).Select(Function(i) CObj(At(i))), Column(main.SheetDes, 1))
                       ' B3 is sample 1's P_Avg of 1, and Label14 shows At(0) rather than the
                       ' earlier POWER row's time.
                       Assert.Equal(CObj(1.0), main.SheetDes.Range("B3").Value)
                       Assert.Equal(CStr(At(0)), main.Label14.Text)
                   End Sub)
    End Sub

    ''' <summary>The interval list holds the recorded interval's multiples; an unknown label counts as
    ''' 60min, and an empty choice falls back to the recorded interval.</summary>
    <Theory>
    <InlineData("2sec", "2sec 10sec 30sec 1min 2min 5min 10min 15min 20min 30min 60min", 2)>
    <InlineData("3sec", "60min", 3600)>
    Sub IntervalListFollowsTheRecordedInterval(label As String, items As String, fallback As Integer)
        OnUiThread(Sub(main)
                       ' Samples are 2 s apart under the case's label; Make_intvalSel returns
                       ' seconds: 2 for the recorded interval, or 3600 for the lone 60min that an
                       ' unknown label leaves.
                       Open(main, WriteLog(29, label, 2))
                       Assert.Equal(items, String.Join(" ", main.ComboBox4.Items.Cast(Of String)()))
                       main.ComboBox4.SelectedIndex = -1
                       Assert.Equal(CObj(fallback), main.Make_intvalSel())
                   End Sub)
    End Sub

    ''' <summary>Chart types 0-2 draw one item; 3 and 4 put the second item on a titled secondary axis.</summary>
    <Theory>
    <InlineData(0, "xlLineMarkers/xlPrimary", "")>
    <InlineData(1, "xlColumnClustered/xlPrimary", "")>
    <InlineData(2, "xlArea/xlPrimary", "")>
    <InlineData(3, "xlLineMarkers/xlPrimary xlLineMarkers/xlSecondary", "[V]")>
    <InlineData(4, "xlColumnClustered/xlPrimary xlLineMarkers/xlSecondary", "[V]")>
    Sub ChartOptionSetsTheChartType(index As Integer, series As String, secondTitle As String)
        OnUiThread(Sub(main)
                       Open(main, WriteLog(29))
                       main.ComboBox1.SelectedIndex = index
                       Raise(main.ComboBox1, "OnSelectionChangeCommitted")
                       ' U_Avg[V] is the second item; for types 3 and 4 its axis title takes the
                       ' unit in its brackets, while types 0-2 leave the secondary axis title
                       ' empty.
                       main.ComboBox3.SelectedItem = "U_Avg[V]"
                       main.ButtonAdd.PerformClick()
                       Dim chart = main.ChartDes
                       Assert.Equal(series, String.Join(" ", Enumerable.Range(1, chart.SeriesCollection.Count).Select(
                                    Function(i) CType(chart.SeriesCollection(i).ChartType, XlChartType).ToString() & "/" & CType(chart.SeriesCollection(i).AxisGroup, XlAxisGroup).ToString())))
                       Assert.Equal(secondTitle, chart.Axes(XlAxisType.xlValue, XlAxisGroup.xlSecondary).AxisTitle.Text)
                   End Sub)
    End Sub

    <Fact>
    Sub ClosingTheProgressWindowAndAnsweringNoLetsTheGraphFinish()
        OnUiThread(Sub(main)
                       Open(main, WriteLog(29))
                       Dim stayedOpen As Boolean
                       ' BeginInvoke queues the Cancel press to run after the tick that found the
                       ' window; the confirm box it opens is answered No from the queue, and
                       ' Visible is read once that click returns.
                       OnProgress = Sub(window) window.BeginInvoke(Sub()
                                                                       Press(window, "Cancel")
                                                                       stayedOpen = window.Visible
                                                                   End Sub)
                       Reply("No")
                       main.ButtonAdd.PerformClick()
                       Assert.Equal({"DialogForm", "Cancel making the graph? The program ends."}, Shown)
                       Assert.True(stayedOpen)
                       ' After No the graph completes as the second pair, and no progress window
                       ' is left open.
                       Assert.Equal("Graph2", main.ChartDes.Name)
                       Assert.False(System.Windows.Forms.Application.OpenForms.OfType(Of ExcelRun.Form2)().Any())
                   End Sub)
    End Sub

    ''' <summary>Renew after the user closed the graph workbook or deleted the graph sheet gives its
    ''' message and draws nothing; Add after the workbook was closed starts a new one.</summary>
    <Theory>
    <InlineData("book", "The graph workbook or its data sheet has been closed. Open the file again.")>
    <InlineData("chart", "The graph sheet has been closed. Open the file again.")>
    Sub GraphWorkbookClosedByTheUser(gone As String, message As String)
        OnUiThread(Sub(main)
                       Open(main, WriteLog(29))
                       Dim book = main.BookDes
                       ' The graph workbook is closed without saving, or its graph sheet deleted,
                       ' outside the program.
                       If gone = "book" Then book.Close(False) Else main.ChartDes.Delete()
                       Reply("OK")
                       main.ButtonRenew.PerformClick()
                       Assert.Equal({"DialogForm", message}, Shown)
                       Assert.True(main.Enabled)
                       If gone = "chart" Then Return
                       main.ButtonAdd.PerformClick()
                       ' Add then starts a new workbook, yet its first pair is named Graph2 and
                       ' Data2, continuing from the lost one.
                       Assert.NotSame(book, main.BookDes)
                       Assert.Equal({"Graph2", "Data2"}, {main.BookDes.Sheets(1).Name, main.BookDes.Sheets(2).Name})
                   End Sub)
    End Sub

    <Fact>
    Sub UnitsRoundingAndLeapYears()
        OnUiThread(Sub(main)
                       ' UnitMake keeps the bracketed unit, or returns empty when the name has
                       ' none.
                       Assert.Equal({"[W]", ""}, {main.UnitMake("P_Avg[W]"), main.UnitMake("Freq")})
                       ' Both round away from zero: 1.25 half-adjusts to 1.3 and -1.25 to -1.3,
                       ' while round-up lifts 1.21 to 1.3 and -1.21 to -1.3.
                       Assert.Equal({1.3, -1.3, 1.3, -1.3}, {ExcelRun.Form1.ToHalfAdjust(1.25, 1), ExcelRun.Form1.ToHalfAdjust(-1.25, 1),
                                                            ExcelRun.Form1.ToRoundUp(1.21, 1), ExcelRun.Form1.ToRoundUp(-1.21, 1)})
                       ' 2000 is a leap year as a multiple of 400, 1900 is not as a multiple of
                       ' 100 only, 2024 is and 2023 is not.
                       Assert.Equal({True, False, True, False}, {2000, 1900, 2024, 2023}.Select(AddressOf main.IsLeapYear))
                   End Sub)
    End Sub

End Class
