Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading
Imports Microsoft.Office.Interop.Excel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a test on the UI thread with the program's main window, answers the windows the code opens,
''' and writes logger CSV files.
''' </summary>
Module Harness

    ''' <summary>The one UI thread of the test run: Mono's WinForms posts work to the thread that first
    ''' made a synchronization context, as the program's own single UI thread does.</summary>
    Private ReadOnly work As New Concurrent.BlockingCollection(Of Action)
    Private ReadOnly ui As Thread = StartUiThread()

    ''' <summary>What each modal window answered showed: a message box's message, else the window's type name.</summary>
    Public ReadOnly Shown As New List(Of String)
    ''' <summary>What the next new progress window (Form2) gets done to it.</summary>
    Property OnProgress As Action(Of Form)
    Private ReadOnly replies As New Queue(Of Action(Of Form))
    Private ReadOnly seen As New HashSet(Of Form)
    Private WithEvents clock As System.Windows.Forms.Timer

    Private Function StartUiThread() As Thread
        Dim loopThread As New Thread(
            Sub()
                SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                Registration.Install()
                clock = New System.Windows.Forms.Timer With {.Interval = 20}
                clock.Start()
                For Each job In work.GetConsumingEnumerable()
                    job()
                Next
            End Sub) With {.IsBackground = True}
        loopThread.SetApartmentState(ApartmentState.STA)
        loopThread.Start()
        Return loopThread
    End Function

    ''' <summary>Runs the body on the UI thread with a new main window, and closes every window after it.</summary>
    Sub OnUiThread(body As Action(Of ExcelRun.Form1))
        Dim failure As Exception = Nothing
        Using finished As New ManualResetEventSlim()
            work.Add(Sub()
                         Shown.Clear() : replies.Clear() : OnProgress = Nothing
                         Try
                             body(MainWindow())
                         Catch ex As Exception
                             failure = ex
                         Finally
                             For Each window In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
                                 window.Dispose()
                             Next
                             finished.Set()
                         End Try
                     End Sub)
            finished.Wait()
        End Using
        If failure IsNot Nothing Then ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>The default instance Form1, as the application framework shows it; a new one once the last is disposed.</summary>
    Private Function MainWindow() As ExcelRun.Form1
        Dim main = ExcelRun.My.Forms.Form1
        main.Show()
        Return main
    End Function

    ''' <summary>Answers the next modal windows, in order, by pressing these buttons.</summary>
    Sub Reply(ParamArray buttons As String())
        For Each button In buttons
            replies.Enqueue(Sub(window) Press(window, button))
        Next
    End Sub

    Sub Reply(answer As Action(Of Form))
        replies.Enqueue(answer)
    End Sub

    ''' <summary>Each new modal window gets the next reply, or is closed when none is left; a new
    ''' progress window gets OnProgress.</summary>
    Private Sub Tick(sender As Object, e As EventArgs) Handles clock.Tick
        For Each window In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Where(Function(f) seen.Add(f)).ToList()
            If TypeOf window Is ExcelRun.Form2 AndAlso OnProgress IsNot Nothing Then OnProgress.Invoke(window)
            If Not window.Modal Then Continue For
            Dim message = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Shown.Add(If(message Is Nothing, window.GetType().Name, CStr(message.GetValue(window))))
            If replies.Count = 0 Then window.Close() Else replies.Dequeue()(window)
        Next
    End Sub

    ''' <summary>Chooses the file in the file dialog that the Open button shows, then presses these buttons.</summary>
    Sub Open(main As ExcelRun.Form1, path As String, ParamArray buttons As String())
        Reply(Sub(dialog)
                  dialog.Controls.OfType(Of ComboBox)().Where(Function(c) c.GetType() Is GetType(ComboBox)).OrderBy(Function(c) c.Top).First().Text = path
                  Press(dialog, "Open")
              End Sub)
        Reply(buttons)
        main.ButtonOpen.PerformClick()
    End Sub

    ''' <summary>Raises a control's event as the user's action does (OnLeave, OnSelectionChangeCommitted).</summary>
    Sub Raise(control As Control, handler As String)
        control.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>A control of the main window by its name.</summary>
    Function Control(main As ExcelRun.Form1, name As String) As Control
        Return CType(main.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(main), Control)
    End Function

    ''' <summary>Types a period into the start and end fields.</summary>
    Sub SetPeriod(main As ExcelRun.Form1, first As Date, last As Date)
        For Each field In {("S", first), ("E", last)}
            Dim parts = {field.Item2.Year, field.Item2.Month, field.Item2.Day, field.Item2.Hour, field.Item2.Minute, field.Item2.Second}
            For Each part In {"Year", "Month", "Day", "Hour", "Min", "Sec"}.Select(Function(name, i) (name, i))
                Control(main, "Numeric" & field.Item1 & part.name).Text = CStr(parts(part.i))
            Next
        Next
    End Sub

    Sub Press(window As Form, button As String)
        window.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
    End Sub

    ''' <summary>Writes a logger CSV with samples rows, seconds apart from 2014/01/01 00:00:00, where
    ''' sample i holds P_Avg[W] = i, P_Max[W] = 7i mod 10 + maxBase, P_Min[W] = i - 10, U_Avg[V] = 200 + i mod 3,
    ''' Freq[Hz] = 50 + i / 10. lead rows stand right under the Date row, tail rows at the end.</summary>
    Function WriteLog(samples As Integer, Optional label As String = "10sec", Optional seconds As Integer = 10,
                      Optional lead As String() = Nothing, Optional tail As String() = Nothing, Optional maxBase As Integer = 0) As String
        Dim lines As New List(Of String) From {"""HIOKI PW3360-21"",""V1.10""", """INTERVAL"",""" & label & """", "",
                                               """Date"",""Etime"",""Status"",""P_Avg[W]"",""P_Max[W]"",""P_Min[W]"",""U_Avg[V]"",""Freq[Hz]"""}
        lines.AddRange(If(lead, {}))
        For i = 0 To samples - 1
            lines.Add(String.Format(Globalization.CultureInfo.InvariantCulture, """{0:yyyy/MM/dd HH:mm:ss}"",{1},""0000"",{1},{2},{3},{4},{5}",
                                    Start.AddSeconds(i * seconds), i, 7 * i Mod 10 + maxBase, i - 10, 200 + i Mod 3, 50 + i / 10))
        Next
        lines.AddRange(If(tail, {}))
        Dim file = Path.Combine(Path.GetTempPath(), "excelrun-" & Guid.NewGuid().ToString("N") & ".csv")
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ReadOnly Start As New Date(2014, 1, 1)

    ''' <summary>The time of sample i, 10 s apart.</summary>
    Function At(i As Integer) As Date
        Return Start.AddSeconds(10 * i)
    End Function

    ''' <summary>Column col of a sheet from row 2 down to its last filled row, as ChartOption reads it.</summary>
    Function Column(sheet As Object, col As Integer) As Object()
        Dim last As Integer = sheet.Range("A1").End(XlDirection.xlDown).Row
        Return Enumerable.Range(2, last - 1).Select(Function(r) sheet.Range("A1").Offset(r - 1, col - 1).Value).ToArray()
    End Function

End Module
