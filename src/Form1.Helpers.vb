' Helpers for a form that drives Excel through COM interop, working on one workbook opened from
' filePath (the Sou objects) and another holding data and chart sheets (the Des objects). The
' interval dropdown is filled from intvalSou and its selected label is turned back into seconds.
' Other helpers name sheets, round numbers, find the last data row, and release COM references.
' The fields tmpobj1 to tmpobj4 are scratch slots shared by FirstObj, Make_termRow, CloseGraph and
' EndError, so each slot is released before it is overwritten. BackgroundWorker1 opens the Sou
' workbook and sets backFlag when it finishes.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------
    '変数定義
    '-------------------------------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------------
    'インターバルプルダウン作成
    '-------------------------------------------------------------------------------------
    Public Sub IntvalAdd()
        ' Each case lists only labels whose length is a whole multiple of intvalSou and no shorter
        ' than it. For example, with 120 the 5min (300) and 15min (900) labels are left out
        ' because 300/120 and 900/120 are not whole numbers. Any other intvalSou value offers only
        ' 60min.
        Select Case intvalSou
            Case 1
                ComboBox4.Items.Add("1sec")
                ComboBox4.Items.Add("2sec")
                ComboBox4.Items.Add("5sec")
                ComboBox4.Items.Add("10sec")
                ComboBox4.Items.Add("15sec")
                ComboBox4.Items.Add("30sec")
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 2
                ComboBox4.Items.Add("2sec")
                ComboBox4.Items.Add("10sec")
                ComboBox4.Items.Add("30sec")
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 5
                ComboBox4.Items.Add("5sec")
                ComboBox4.Items.Add("10sec")
                ComboBox4.Items.Add("15sec")
                ComboBox4.Items.Add("30sec")
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 10
                ComboBox4.Items.Add("10sec")
                ComboBox4.Items.Add("30sec")
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 15
                ComboBox4.Items.Add("15sec")
                ComboBox4.Items.Add("30sec")
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 30
                ComboBox4.Items.Add("30sec")
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 60
                ComboBox4.Items.Add("1min")
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 120
                ComboBox4.Items.Add("2min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 300
                ComboBox4.Items.Add("5min")
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 600
                ComboBox4.Items.Add("10min")
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 900
                ComboBox4.Items.Add("15min")
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 1200
                ComboBox4.Items.Add("20min")
                ComboBox4.Items.Add("60min")
            Case 1800
                ComboBox4.Items.Add("30min")
                ComboBox4.Items.Add("60min")
            Case 3600
                ComboBox4.Items.Add("60min")
            Case Else
                ComboBox4.Items.Add("60min")
        End Select
    End Sub

    Private Sub ComboBox4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectionChangeCommitted
        ' The seconds value returned is not stored by this handler.
        Make_intvalSel()    'インターバルの計算

    End Sub
    '---------------------------------------------------------------------------------------
    'インターバルプルダウンの値からインターバル値を計算
    '---------------------------------------------------------------------------------------
    Public Function Make_intvalSel()
        ' With no As clause the function returns Object. A label maps to seconds, so "5min" gives
        ' 300. Any text that is not one of these labels, including an empty box before a
        ' selection, falls back to intvalSou.
        Select Case ComboBox4.Text
            Case "1sec"
                Return 1
            Case "2sec"
                Return 2
            Case "5sec"
                Return 5
            Case "10sec"
                Return 10
            Case "15sec"
                Return 15
            Case "30sec"
                Return 30
            Case "1min"
                Return 60
            Case "2min"
                Return 120
            Case "5min"
                Return 300
            Case "10min"
                Return 600
            Case "15min"
                Return 900
            Case "20min"
                Return 1200
            Case "30min"
                Return 1800
            Case "60min"
                Return 3600
            Case Else
                Return intvalSou
        End Select
    End Function

    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        ' ComboBox3 is shown only while the fourth or fifth entry (index 3 or 4) is selected, and
        ' is hidden for every other index.
        If ComboBox1.SelectedIndex = 3 Or ComboBox1.SelectedIndex = 4 Then
            ComboBox3.Visible = True
        Else
            ComboBox3.Visible = False
        End If
    End Sub
    '-----------------------------------------------------------------------------------------
    '単位取得関数
    '-----------------------------------------------------------------------------------------
    Public Function UnitMake(ByVal headStr_f As String) As String
        'フルパスを受けとり単位を検索
        Dim i As Integer = 0
        ' InStr counts from 1 and returns 0 when there is no "[", while Substring counts from 0,
        ' hence i - 1. For "Temp[degC]", InStr gives 5 and Substring(4) gives "[degC]". The result
        ' keeps the bracket and everything after it.
        i = InStr(headStr_f, "[")
        If i <> 0 Then
            UnitMake = headStr_f.Substring(i - 1)   '単位文字列生成
        Else
            UnitMake = ""
        End If
    End Function
    '-----------------------------------------------------------------------------------------
    '一番左上のシェイプのオブジェクトを取得する(コピーさせないため）
    '-----------------------------------------------------------------------------------------
    Public Function FirstObj()
        ' Each slot is cleared first, then given the Charts collection and final-released at once,
        ' so no slot keeps a live reference when the function returns.
        tmpobj1 = Nothing   '解放
        tmpobj2 = Nothing
        tmpobj3 = Nothing
        tmpobj4 = Nothing

        ' Any failure while reading AppDes.Charts jumps to errExit, which shows String9 and
        ' returns False. Success returns True. Both values are returned as Object.
        On Error GoTo errExit

        tmpobj1 = AppDes.Charts
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj2 = AppDes.Charts
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj3 = AppDes.Charts
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
        tmpobj4 = AppDes.Charts
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
        Return True
errExit:    'オブジェクトが存在しない場合
        MessageBox.Show(My.Resources.String9)
        Err.Clear()
        Return False
    End Function
    '-------------------------------------------------------------------------------------------
    '引数の数値を指定された桁で四捨五入する
    '-------------------------------------------------------------------------------------------
    Public Shared Function ToHalfAdjust(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        ' Rounds half away from zero at iDigits decimals. For 2.345 with 2 digits, 234.5 + 0.5
        ' floors to 235, giving 2.35. For -2.345, -235 is the ceiling, giving -2.35. A negative
        ' iDigits rounds to tens and above, so 1234 with -1 gives 1230. Zero takes the Else branch
        ' and returns 0.
        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        If dValue > 0 Then
            Return System.Math.Floor(dValue * dCoef + 0.5) / dCoef
        Else
            Return System.Math.Ceiling(dValue * dCoef - 0.5) / dCoef
        End If
    End Function
    '-------------------------------------------------------------------------------------------
    '引数の数値を指定された桁で切り上げする
    '-------------------------------------------------------------------------------------------
    Public Shared Function ToRoundUp(ByVal dValue As Double, ByVal iDigits As Integer) As Double
        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        ' Rounds away from zero at iDigits decimals. For 1.231 with 2 digits, the ceiling of 123.1
        ' is 124, giving 1.24. For -1.231, the floor of -123.1 is -124, giving -1.24.
        If dValue > 0 Then
            Return System.Math.Ceiling(dValue * dCoef) / dCoef
        Else
            Return System.Math.Floor(dValue * dCoef) / dCoef
        End If
    End Function
    '-------------------------------------------------------------------------------------------
    'グラフ描画ブック用Bookの開放
    '-------------------------------------------------------------------------------------
    Public Sub CloseGraph()
        ' Resume Next lets every later release and close still run when one object is Nothing or
        ' already released. Charts and sheets are released before their workbook, and the
        ' application is released last.
        On Error Resume Next

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ChartDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ChartsDes)

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetsDes)

        ' With alerts off, Close(False) drops unsaved changes and Quit runs without a prompt.
        AppDes.DisplayAlerts = False
        BookDes.Close(False)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(BookDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(BooksDes)
        AppDes.Quit()
        AppDes.DisplayAlerts = True

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(AppDes)
    End Sub
    '----------------------------------------------------------------------------------------------------
    'ワークシート、グラフの名称設定
    '----------------------------------------------------------------------------------------------------
    Public Sub NameSet()
        ' The Static counter lives for the form instance and survives between calls. The first
        ' call names the sheets Data1 and Graph1, the next Data2 and Graph2, so names do not
        ' repeat across calls.
        Dim strDataName As String = "Data"              'データシート名称
        Dim strGraphName As String = "Graph"            'グラフシート名称
        Static k As Integer = 1

        SheetDes.Name = strDataName & k.ToString

        ChartDes.Name = strGraphName & k.ToString

        k = k + 1


    End Sub

    '--------------------------------------------------------------------------------
    'バックグランドワーカー用関数
    '-------------------------------------------------------------------------------
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        'ファイルオープン
        BookSou = BooksSou.open(filePath, , True)

    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
    End Sub

    ''' <summary>
    ''' backFlag is set to ONON whether the open succeeded or threw.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' RunWorkerCompleted also fires when the open in DoWork throws, so ONON means only
        ' that the worker has finished, not that BookSou is valid.
        backFlag = ONON
    End Sub
    '---------------------------------------------------------------------------------
    'エラーが発生した場合の終了処理
    '---------------------------------------------------------------------------------
    Public Sub EndError()
        ' Resume Next again lets each step run even if an object is missing. The Sou workbook is
        ' closed unsaved and its application quit. Unlike CloseGraph, BookDes is not closed and
        ' AppDes is not quit here. Screen updating is switched back on and the Des references are
        ' only released.
        On Error Resume Next

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(rangeSou)

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetSou)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetsSou)

        AppSou.DisplayAlerts = False
        BookSou.Close(False)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(BookSou)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(BooksSou)
        AppSou.Quit()
        AppSou.DisplayAlerts = True
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(AppSou)

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)

        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ChartDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ChartsDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(SheetsDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(BookDes)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(BooksDes)

        AppDes.ScreenUpdating = True
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(AppDes)
    End Sub
    'ターミナルのある行番号を求める
    Public Function Make_termRow()
        Dim endRow As Integer
        ' Only What is passed to Find, so the other search options are the ones Excel kept from
        ' its last Find. If nothing matches, Find returns Nothing and the Offset call below raises
        ' an exception, since this function has no error handler.
        tmpobj2 = SheetSou.Columns(1)
        tmpobj1 = tmpobj2.Find(What:="Date")

        ' Each intermediate Range is released as soon as the next one has been derived from it,
        ' because the scratch slots are reused.
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj3 = tmpobj1.Offset(1, 0)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        ' Starting from the row under "Date", End(xlDown) stops at the last cell of the unbroken
        ' run of values in column A. If that first cell is empty, it jumps to the next filled cell
        ' or to the bottom of the sheet instead.
        tmpobj4 = tmpobj3.End(Excel.XlDirection.xlDown)
        tmpobj2 = tmpobj4.Offset(0, 1)
        ' A "STOP" marker beside the last cell excludes that row. For example, with "Date" in row
        ' 5 and values in rows 6 to 100, the result is 100, or 99 when B100 reads "STOP".
        If tmpobj2.Text = "STOP" Then
            ' The old range in tmpobj4 is released before the slot is overwritten; otherwise that
            ' reference would be lost without being released.
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
            tmpobj4 = tmpobj2.Offset(-1, -1)
        End If
        ' Row is the 1-based sheet row, and the function returns it as Object.
        endRow = tmpobj4.Row        'データ末尾行番号
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)

        Return endRow
    End Function
End Class
