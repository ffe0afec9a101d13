' Counts the data rows and reads the interval from the Excel source sheet, and keeps the date
' range the user enters valid. Make_rowNumSel calls Make_rowNumSou, then caps the count at
' LimitRow and records whether it did so in limitFlag. Make_intvalSou stores its result in
' intvalSou. The COM ranges pass through the shared tmpobj fields, and each is released once it is
' no longer needed. Leaving any start or end year, month or day control reruns CheckMonthDay.
Option Explicit On

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '読込みデータの行数制限

    'Globanがいる行数を算出(データ数)
    Public Function Make_rowNumSou()
        Dim rowNumSou As Integer = 0

        tmpobj1 = SheetSou.Columns(1)
        tmpobj2 = tmpobj1.Find(What:="Date")
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        ' The first data row is 1 + powOffset rows below the "Date" heading in column 1, and
        ' End(xlDown) stops at the last cell of the unbroken block. For example, a heading in row
        ' 10 with powOffset 0 and a block ending at row 110 give a first row of 11 and tmpobj4 in
        ' row 110.
        tmpobj1 = tmpobj2.Offset(1 + powOffset, 0)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj4 = tmpobj1.End(Excel.XlDirection.xlDown)
        tmpobj2 = tmpobj4.Offset(0, 1)
        ' If there is a "STOP" marker beside the end cell, or "MEMORY FULL" or "CARD FULL" in it,
        ' the end moves up one row. tmpobj2 is released only after this block because the new end
        ' is taken from it. In the example above, rows 11 to 109 are counted, giving 99.
        If tmpobj2.Text = "STOP" Then
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
            tmpobj4 = tmpobj2.Offset(-1, -1)
            '小刻みにParallelsから落ちたため
        ElseIf tmpobj4.Text = "MEMORY FULL" Or tmpobj4.Text = "CARD FULL" Then
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
            tmpobj4 = tmpobj2.Offset(-1, -1)
        ElseIf tmpobj4.Text = "" Then
            EndError()
            MessageBox.Show(My.Resources.String15, "")
            Environment.Exit(0)
        End If
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj2 = SheetSou.Range(tmpobj1, tmpobj4)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj1 = tmpobj2.Rows
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        rowNumSou = tmpobj1.Count
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        Return rowNumSou
    End Function

    '読込みArrayのCheckInterval
    Public Function Make_intvalSou()
        Dim intvalue As Integer
        tmpobj2 = SheetSou.Columns(1)
        tmpobj1 = tmpobj2.Find(What:="INTERVAL")
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)

        tmpobj3 = tmpobj1.Offset(0, 1)
        ' Turns the label to the right of the "INTERVAL" cell into seconds, so "5min" gives 300.
        ' Any label not listed here gives 3600.
        If tmpobj3.Value = "1sec" Then
            intvalue = 1
        ElseIf tmpobj3.Value = "2sec" Then
            intvalue = 2
        ElseIf tmpobj3.Value = "5sec" Then
            intvalue = 5
        ElseIf tmpobj3.Value = "10sec" Then
            intvalue = 10
        ElseIf tmpobj3.Value = "15sec" Then
            intvalue = 15
        ElseIf tmpobj3.Value = "30sec" Then
            intvalue = 30
        ElseIf tmpobj3.Value = "1min" Then
            intvalue = 60
        ElseIf tmpobj3.Value = "2min" Then
            intvalue = 120
        ElseIf tmpobj3.Value = "5min" Then
            intvalue = 300
        ElseIf tmpobj3.Value = "10min" Then
            intvalue = 600
        ElseIf tmpobj3.Value = "15min" Then
            intvalue = 900
        ElseIf tmpobj3.Value = "20min" Then
            intvalue = 1200
        ElseIf tmpobj3.Value = "30min" Then
            intvalue = 1800
        Else
            intvalue = 3600
        End If
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        intvalSou = intvalue
        Return intvalue
    End Function

    '処理対象の行数
    Public Function Make_rowNumSel()
        Dim rowNumSel As Integer = Make_rowNumSou()
        '初期値  制限　
        limitFlag = OFFOFF
        ' Only the first LimitRow rows are processed. With LimitRow 1000 and 1500 data rows, the
        ' result is 1000 and limitFlag is ONON. With exactly 1000 rows, limitFlag stays OFFOFF.
        If LimitRow < rowNumSel Then
            'Globanがあった場合の制限　変数セットとフラグ
            limitFlag = ONON
            rowNumSel = LimitRow
        End If
        Return rowNumSel
    End Function

    Private Sub VersionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VersionToolStripMenuItem.Click
        Dim nextform As New VersionDisp
        nextform.Owner = Me
        nextform.ShowDialog()
    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub

    Private Sub NumericSDay_Leave(sender As Object, e As EventArgs) Handles NumericSDay.Leave
        CheckMonthDay()
    End Sub

    Private Sub NumericEDay_Leave(sender As Object, e As EventArgs) Handles NumericEDay.Leave
        CheckMonthDay()
    End Sub

    ''' <summary>
    ''' Only days 29 to 31 can run past a month's end. A 31 in April, June, September or November
    ''' becomes 30, and a day from 29 to 31 in February becomes 28 or 29 depending on the year. Both
    ''' dates are checked on every call. For example, 2023-02-30 becomes 28, while 2024-02-29 stays
    ''' 29.
    ''' </summary>
    Private Sub CheckMonthDay()
        Dim iYear As Integer
        iYear = NumericSYear.Text
        If NumericSDay.Text = "31" Then
            If NumericSMonth.Text = "4" Or NumericSMonth.Text = "6" Or NumericSMonth.Text = "9" Or NumericSMonth.Text = "11" Then
                NumericSDay.Text = "30"
            ElseIf NumericSMonth.Text = "2" Then
                NumericSDay.Text = FebruaryCheck(iYear)
            End If
        ElseIf NumericSDay.Text = "30" Then
            If NumericSMonth.Text = "2" Then
                NumericSDay.Text = FebruaryCheck(iYear)
            End If
        ElseIf NumericSDay.Text = "29" Then
            If NumericSMonth.Text = "2" Then
                NumericSDay.Text = FebruaryCheck(iYear)
            End If
        End If

        iYear = NumericEYear.Text
        If NumericEDay.Text = "31" Then
            If NumericEMonth.Text = "4" Or NumericEMonth.Text = "6" Or NumericEMonth.Text = "9" Or NumericEMonth.Text = "11" Then
                NumericEDay.Text = "30"
            ElseIf NumericEMonth.Text = "2" Then
                NumericEDay.Text = FebruaryCheck(iYear)
            End If
        ElseIf NumericEDay.Text = "30" Then
            If NumericEMonth.Text = "2" Then
                NumericEDay.Text = FebruaryCheck(iYear)
            End If
        ElseIf NumericEDay.Text = "29" Then
            If NumericEMonth.Text = "2" Then
                NumericEDay.Text = FebruaryCheck(iYear)
            End If
        End If
    End Sub

    Public Function FebruaryCheck(iYear As Integer) As Integer
        Dim bRet As Boolean
        bRet = IsLeapYear(iYear)
        If bRet = False Then
            Return 28
        Else
            Return 29
        End If
    End Function

    ''' <summary>
    ''' A year is a leap year if it divides by 4 but not by 100, or if it divides by 400. So 2024
    ''' and 2000 are leap years, but 1900 is not.
    ''' </summary>
    Public Function IsLeapYear(iYear As Integer) As Boolean
        IsLeapYear = False
        If iYear Mod 4 = 0 Then
            If iYear Mod 100 <> 0 Then
                IsLeapYear = True
            ElseIf iYear Mod 400 = 0 Then
                IsLeapYear = True
            Else
                IsLeapYear = False
            End If
        Else
            IsLeapYear = False
        End If
    End Function

    Private Sub NumericSMonth_Leave(sender As Object, e As EventArgs) Handles NumericSMonth.Leave
        CheckMonthDay()
    End Sub

    Private Sub NumericEMonth_Leave(sender As Object, e As EventArgs) Handles NumericEMonth.Leave
        CheckMonthDay()
    End Sub

    Private Sub NumericSYear_Leave(sender As Object, e As EventArgs) Handles NumericSYear.Leave
        CheckMonthDay()
    End Sub

    Private Sub NumericEYear_Leave(sender As Object, e As EventArgs) Handles NumericEYear.Leave
        CheckMonthDay()
    End Sub
End Class
