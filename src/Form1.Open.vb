' Handles the Open button by loading a chosen CSV into a new chart in the destination Excel
' application. It releases any previously opened workbooks, opens the source through FirstObj and
' RunSou, and counts the "POWER" rows below the "Date" header into powOffset. It then pastes the
' time and chart data, formats the chart and enables the controls, showing Form2 as an owned
' window during the load. A user cancel deletes the new chart and sheet, releases every Excel
' reference and ends the process, and any runtime error also ends it through L1.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub ButtonOpen_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOpen.Click

        Dim ob As Integer
        Dim i As Integer
        Dim frm2 As New Form2

        i = 1

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "CSV(*.csv)|*.csv"

        ' Cancelling the dialog leaves the form and any open workbook untouched.
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        Else
            Me.Enabled = False
            ComboBox2.Items.Clear()
            ComboBox3.Items.Clear()
            ComboBox4.Items.Clear()
            ComboBox1.SelectedIndex = -1
            ComboBox2.SelectedIndex = -1
            ComboBox3.SelectedIndex = -1

            ' Excel objects from an earlier open are released before the shared fields are reused.
            If openFlag <> OFFOFF Then
                ReleExcel()
            End If

            CheckCsv()
            ' From here on, any runtime error jumps to L1, which ends the application.
            On Error GoTo L1
            ob = FirstObj()

            If ob = 0 Then
                Exit Sub
            End If

            ChartsDes = AppDes.Charts
            ChartDes = ChartsDes.Add
            AppDes.Visible = True

            filePath = OpenFileDialog1.FileName

            frm2.Owner = Me
            frm2.Show()
            ' When RunSou fails, comp_flag is set and the form is re-enabled before returning.
            If RunSou() = False Then
                comp_flag = True
                frm2.Close()
                Me.Enabled = True
                Exit Sub
            End If
            Make_intvalSou() '各時刻のセル範囲を算出

            ' powOffset counts consecutive rows below "Date" whose column B contains "POWER". For
            ' example, if two such rows are followed by one without it, the loop runs twice,
            ' giving powOffset = 2. Each cell reference is released before it is reassigned.
            tmpobj1 = SheetSou.Columns(1)
            tmpobj2 = tmpobj1.Find(What:="Date")
            FinalReleaseComObject(tmpobj1)
            tmpobj1 = tmpobj2.Offset(1, 0)
            powOffset = 0
            tmpobj4 = tmpobj2.Offset(1, 1) 'Pickup
            Do Until InStr(tmpobj4.Value, "POWER") = 0
                FinalReleaseComObject(tmpobj1) 'TimeSou
                FinalReleaseComObject(tmpobj4) 'Pickup
                tmpobj1 = tmpobj2.Offset(1 + i, 0)
                tmpobj4 = tmpobj2.Offset(1 + i, 1)
                i = i + 1
                powOffset = powOffset + 1
            Loop
            FinalReleaseComObject(tmpobj1) 'TimeSou
            FinalReleaseComObject(tmpobj2) 'Date
            FinalReleaseComObject(tmpobj4) 'Pickup


            TimePasteOp()

            ' The cancel flag is checked after each long paste step, before Form2 is enabled.
            If cancFlag = True Then
                'キャンセル時の処理
                GoTo Label_Cancel
            End If

            frm2.Enabled = True

            ChartDataOp()

            If cancFlag = True Then
                'キャンセル時の処理
                GoTo Label_Cancel
            End If


            ChartOption()

            comp_flag = True

            frm2.Close()

            If limitFlag = ONON Then
                MessageBox.Show(My.Resources.String14, "")
            End If

            ChartDes.Activate()

            HeadAdd()
            TimeOriDisp()
            TimeChartDisp()
            IntvalAdd()


            ComboBox1.Enabled = True
            ComboBox2.Enabled = True
            ComboBox3.Visible = False
            GroupBox2.Enabled = True
            GroupBox3.Enabled = True
            ButtonAdd.Enabled = True
            ButtonRenew.Enabled = True
            ComboBox1.SelectedIndex = 0
            ComboBox3.SelectedIndex = 0
            ComboBox2.SelectedIndex = 0
            ComboBox4.SelectedIndex = 0


            Make_intvalSel()

            AppDes.Visible = True
            AppDes.ScreenUpdating = True
            AppDes.WindowState = Excel.XlWindowState.xlNormal
            NameSet()

            ' Only the source is released here; openFlag = ONON makes the next open release the
            ' destination through ReleExcel.
            RelSou()        '元ファイルの開放

            openFlag = ONON
            Me.Enabled = True

            Exit Sub

Label_Cancel:

            RelSou()    '元ファイルの開放

            ' Errors are ignored so that one failed release does not skip the remaining cleanup.
            On Error Resume Next        'エラーの先送り
            FinalReleaseComObject(tmpobj3)      'セルオブジェクト
            FinalReleaseComObject(tmpobj4)      'セルオブジェクト
            FinalReleaseComObject(tmpobj1)      'セルオブジェクト
            FinalReleaseComObject(tmpobj2)      'セルオブジェクト
            ' Alerts are turned off so that Delete does not ask the user for confirmation.
            AppDes.DisplayAlerts = False
            BookDes.Charts(1).Delete()              'シートの削除
            BookDes.Sheets(1).Delete()              'シートの削除
            AppDes.DisplayAlerts = True

            ' References are released from the chart outward to the application.
            FinalReleaseComObject(ChartDes)     '参照解除
            FinalReleaseComObject(ChartsDes)    '参照解除
            FinalReleaseComObject(SheetDes)     '参照解除
            FinalReleaseComObject(SheetsDes)    '参照解除
            FinalReleaseComObject(BookDes)      '参照解除
            FinalReleaseComObject(BooksDes)     '参照解除
            FinalReleaseComObject(AppDes)       '参照解除

            Environment.Exit(0)

L1:
            ' The error is cleared before EndError runs its shutdown steps.
            Err.Clear()
            'エラー時の処理
            EndError()
            MessageBox.Show(My.Resources.String6, "")
            Environment.Exit(0)


        End If
    End Sub
End Class
