Imports Microsoft.Office.Interop.Excel

''' <summary>One test a job of ExcelRun, through the main window as the program shows it.</summary>
Public Class JobTests

    <Fact>
    Sub StartBuildsTheMainWindowFromItsResources()
        OnUiThread(Sub(main)
                       ' A fresh window lists five chart types in ComboBox1, the indices 0 to 4
                       ' that the chart type test walks, and Add starts disabled with no file
                       ' opened yet.
                       Assert.Equal(5, main.ComboBox1.Items.Count)
                       Assert.Equal("Open", main.ButtonOpen.Text)
                       Assert.False(main.ButtonAdd.Enabled)
                   End Sub)
    End Sub

    <Fact>
    Sub OpenFillsTheListsAndDrawsTheFirstItem()
        OnUiThread(Sub(main)
                       ' 29 samples span 00:00:00 to 00:04:40, so the recorded end At(28) shows in
                       ' Label15 and fills the end fields as minute 4, second 40, while the start
                       ' minute stays 0.
                       Open(main, WriteLog(29))
                       Assert.Equal({"P_Avg[W]", "P_Max[W]", "P_Min[W]", "U_Avg[V]", "Freq[Hz]"}, main.ComboBox2.Items.Cast(Of String)())
                       Assert.Equal("10sec", main.ComboBox4.Text)
                       Assert.Equal(CStr(At(28)), main.Label15.Text)
                       Assert.Equal({"0", "4", "40"}, {main.NumericSMin.Text, main.NumericEMin.Text, main.NumericESec.Text})
                       Assert.Equal({"Data1", "Graph1"}, {main.SheetDes.Name, main.ChartDes.Name})
                       Assert.Equal(Enumerable.Range(0, 29).Select(Function(i) CObj(At(i))), Column(main.SheetDes, 1))
                       ' Column 2 is P_Avg[W], which WriteLog sets to the sample index; the first
                       ' row, sample 0 with value 0, is expected to read back empty, and the next
                       ' 28 rows hold 1 to 28.
                       Assert.Equal({CObj(Nothing)}.Concat(Enumerable.Range(1, 28).Select(Function(i) CObj(CDbl(i)))), Column(main.SheetDes, 2))
                       Assert.Equal("[W]", main.ChartDes.Axes(XlAxisType.xlValue).AxisTitle.Text)
                       ' Closing the default instance must dispose it, so that MainWindow hands
                       ' the next test a fresh Form1.
                       main.Close()
                       Assert.True(main.IsDisposed)
                   End Sub)
    End Sub

    <Fact>
    Sub AddGraphMakesANewDataAndGraphPair()
        OnUiThread(Sub(main)
                       Open(main, WriteLog(29))
                       ' At 1min each group covers six 10 s samples; moving the start to minute 1,
                       ' At(6), leaves groups 7-12, 13-18, 19-24 and a short 25-28.
                       main.ComboBox4.SelectedItem = "1min"
                       main.NumericSMin.Text = "1"
                       main.ButtonAdd.PerformClick()
                       ' The new pair goes before the old one, so sheet 1 is the newest graph.
                       Assert.Equal({"Graph2", "Data2", "Graph1", "Data1"}, Enumerable.Range(1, 4).Select(Function(i) main.BookDes.Sheets(i).Name))
                       Assert.Equal({At(6), At(12), At(18), At(24), At(28)}.Cast(Of Object)(), Column(main.SheetDes, 1))
                       ' The first row marks the start with no value; each later row holds the
                       ' mean P_Avg of its group, such as (7+8+9+10+11+12)/6 = 9.5 and
                       ' (25+26+27+28)/4 = 26.5.
                       Assert.Equal({Nothing, 9.5, 15.5, 21.5, 26.5}, Column(main.SheetDes, 2))
                   End Sub)
    End Sub

    <Fact>
    Sub RenewGraphRedrawsTheNewestGraphInPlace()
        OnUiThread(Sub(main)
                       Open(main, WriteLog(29))
                       main.ComboBox4.SelectedItem = "1min"
                       ' Renew redraws Graph1 at the new interval without adding a pair; with the
                       ' start still at 00:00 the rows run At(0), every sixth sample, then the
                       ' short end At(28).
                       main.ButtonRenew.PerformClick()
                       Assert.Equal(2, main.BookDes.Sheets.Count)
                       Assert.Equal("Graph1", main.ChartDes.Name)
                       Assert.Equal({At(0), At(6), At(12), At(18), At(24), At(28)}.Cast(Of Object)(), Column(main.SheetDes, 1))
                       Assert.Equal(1, main.ChartDes.SeriesCollection.Count)
                   End Sub)
    End Sub

    <Theory>
    <InlineData("2014-01-01 00:00:00", "2014-01-01 00:04:40", "Enter every date and time field of the start and the end.")>
    <InlineData("2013-12-31 23:59:59", "2014-01-01 00:04:40", "The start lies before the recorded period.")>
    <InlineData("2014-01-01 00:00:00", "2014-01-01 00:04:41", "The end lies after the recorded period.")>
    <InlineData("2014-01-01 00:01:00", "2014-01-01 00:01:00", "The end must come after the start.")>
    Sub PeriodIsCheckedBeforeAddAndRenew(first As Date, last As Date, message As String)
        OnUiThread(Sub(main)
                       Open(main, WriteLog(29))
                       SetPeriod(main, first, last)
                       ' In the first case the typed period is valid; blanking the text box inside
                       ' the start year field is what makes it incomplete.
                       If message.StartsWith("Enter") Then Control(main, "NumericSYear").Controls.OfType(Of TextBox)().First().Text = ""
                       ' The two OK replies answer the message from Add and then the one from
                       ' Renew; DialogForm in Shown is the file dialog, recorded by its type name.
                       Reply("OK", "OK")
                       main.ButtonAdd.PerformClick()
                       main.ButtonRenew.PerformClick()
                       Assert.Equal({"DialogForm", message, message}, Shown)
                       Assert.Equal(2, main.BookDes.Sheets.Count)
                   End Sub)
    End Sub

    <Theory>
    <InlineData("S", 2014, 4, 31, 30)>
    <InlineData("S", 2012, 2, 30, 29)>
    <InlineData("S", 2013, 2, 29, 28)>
    <InlineData("E", 2014, 6, 31, 30)>
    Sub DayPastTheMonthsEndIsClampedWhenTheFieldIsLeft(row As String, year As Integer, month As Integer, day As Integer, clamped As Integer)
        OnUiThread(Sub(main)
                       Dim field = Function(name As String) Control(main, "Numeric" & row & name)
                       field("Year").Text = CStr(year)
                       field("Month").Text = CStr(month)
                       field("Day").Text = CStr(day)
                       ' Setting Text does not raise Leave, as the field never has focus, so
                       ' OnLeave is called directly; February clamps to 29 in 2012 and 28 in 2013.
                       Raise(field("Day"), "OnLeave")
                       Assert.Equal(CStr(clamped), field("Day").Text)
                   End Sub)
    End Sub

    <Fact>
    Sub ChartTypeShowsTheSecondItemForTypes3And4Only()
        OnUiThread(Sub(main)
                       Dim visible As Func(Of Integer, Boolean) = Function(index As Integer)
                                         main.ComboBox1.SelectedIndex = index
                                         ' SelectionChangeCommitted fires only on a user's choice,
                                         ' not when SelectedIndex is set in code, so it is raised
                                         ' by hand for each index.
                                         Raise(main.ComboBox1, "OnSelectionChangeCommitted")
                                         Return main.ComboBox3.Visible
                                     End Function
                       Assert.Equal({False, False, False, True, True}, Enumerable.Range(0, 5).Select(visible))
                   End Sub)
    End Sub

    <Fact>
    Sub VersionMenuOpensTheVersionDialog()
        OnUiThread(Sub(main)
                       Dim name As String = Nothing
                       ' The version dialog is answered from the queue: its first label's text is
                       ' kept before OK is pressed.
                       Reply(Sub(dialog)
                                 name = dialog.Controls.OfType(Of Label)().First().Text
                                 Press(dialog, "OK")
                             End Sub)
                       main.VersionToolStripMenuItem.PerformClick()
                       Assert.Equal({"VersionDisp"}, Shown)
                       Assert.False(String.IsNullOrEmpty(name))
                   End Sub)
    End Sub

End Class
