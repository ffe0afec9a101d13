' Copies the time-stamp column that sits under a "Date" header in SheetSou into column A of
' SheetDes through Excel interop, after the user's start and end time has been checked against
' staTime and endTime. CheckTime validates the twelve numeric fields. TimePaste turns the range
' into row offsets from the header, samples every rowNumIncre-th row up to LimitRow samples, and
' writes them under a new "Date" header. TimePasteOp copies rowNumSel consecutive rows instead.
' Each temporary Range is released with FinalReleaseComObject right after use, and errors in
' either paste end the process.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maximum number of sampled rows TimePaste writes below the header in one paste.
    ''' </summary>
    Private Const LimitRow As Integer = 1000

    ''' <summary>
    ''' Returns True only when every field is filled, the range lies within staTime..endTime, and
    ''' the end comes after the start; otherwise it shows a message and returns False.
    ''' </summary>
    Public Function CheckTime() As Boolean
        If (NumericSYear.Text = "" Or NumericSMonth.Text = "" Or NumericSDay.Text = "" Or NumericSHour.Text = "" Or NumericSMin.Text = "" Or NumericSSec.Text = "" _
            Or NumericEYear.Text = "" Or NumericEMonth.Text = "" Or NumericEDay.Text = "" Or NumericEHour.Text = "" Or NumericEMin.Text = "" Or NumericESec.Text = "") Then
            MessageBox.Show(My.Resources.String2, "")
            CheckTime = False
            Exit Function
        End If
        ' Builds an OLE Automation day number: the date plus hours/24, minutes/1440 and
        ' seconds/86400. For example, 06:30:00 adds 0.25 + 0.0208333 days.
        Dim sTime = ToHalfAdjust(DateSerial(CInt(NumericSYear.Text), CInt(NumericSMonth.Text), CInt(NumericSDay.Text)).ToOADate _
                         + CDbl(NumericSHour.Text) / 24 + CDbl(NumericSMin.Text) / 1440 + CDbl(NumericSSec.Text) / 86400, 20)
        Dim eTime = ToHalfAdjust(DateSerial(CInt(NumericEYear.Text), CInt(NumericEMonth.Text), CInt(NumericEDay.Text)).ToOADate _
                         + CDbl(NumericEHour.Text) / 24 + CDbl(NumericEMin.Text) / 1440 + CDbl(NumericESec.Text) / 86400, 20)
        ' The half-second margin (1/86400/2 day) lets times that differ from the recording bounds
        ' only by rounding pass.
        If sTime <= staTime - 1 / 86400 / 2 Then
            MessageBox.Show(My.Resources.String3, "")
            CheckTime = False
        ElseIf endTime + 1 / 86400 / 2 <= eTime Then
            MessageBox.Show(My.Resources.String4, "")
            CheckTime = False
        ElseIf eTime - sTime <= 0 Then
            MessageBox.Show(My.Resources.String5, "")
            CheckTime = False
        Else
            CheckTime = True
        End If
    End Function

    '时间的数据写入
    Public Sub TimePasteOp()
        On Error GoTo Err_Handle
        Dim rowNumSel As Integer
        ' Rows are read from powOffset + 1 below the source header, so the first powOffset data
        ' rows are skipped.
        rowNumSel = Make_rowNumSel()

        tmpobj1 = SheetDes.Range("A1")
        tmpobj1.Value = "Date"
        Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj1 = SheetSou.Columns(1)
        tmpobj2 = tmpobj1.Find(What:="Date")
        Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj1 = tmpobj2.Offset(1 + powOffset, 0)
        Marshal.FinalReleaseComObject(tmpobj2)
        For i = 0 To rowNumSel - 1
            tmpobj3 = tmpobj1.Offset(i, 0)
            data(i, 0) = tmpobj3.Value
            Marshal.FinalReleaseComObject(tmpobj3)
        Next i
        Marshal.FinalReleaseComObject(tmpobj1)
        ' Values go from A2 down, because A1 already holds the "Date" header.
        tmpobj3 = SheetDes.Range("A2")
        tmpobj4 = tmpobj3.Offset(rowNumSel - 1, 0)
        tmpobj1 = SheetDes.Range(tmpobj3, tmpobj4)
        With tmpobj1
            .NumberFormatLocal = "yyyy-mm-dd hh:mm:ss"
            .Value = data
        End With
        Marshal.FinalReleaseComObject(tmpobj3) : Marshal.FinalReleaseComObject(tmpobj4) : Marshal.FinalReleaseComObject(tmpobj1)
        Exit Sub
Err_Handle:
        Err.Clear()
        ' Any interop error shows a message and terminates the whole application, not just this
        ' paste.
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        System.Environment.Exit(0)

    End Sub


    '时间的数据写入
    Public Sub TimePaste()
        Dim rowNumSel As Integer
        rowNumSel = Make_intvalSel()

        Dim rowNumTmp As Integer
        Dim rowNumLim As Integer
        Dim rowNumIncre As Integer
        Dim offset As Integer
        Dim remain As Integer
        Dim dataRows As Integer = 0
        rowNumTmp = 0
        ' This is the source-row step between samples. For example, rowNumSel 30 with intvalSou 10
        ' gives a step of 3.
        rowNumIncre = CInt(rowNumSel / intvalSou)
        ' This is the source span that yields exactly LimitRow samples. With a step of 3 it is
        ' 3000 - 2 = 2998 rows, read at rows 0, 3, ... 2997.
        rowNumLim = LimitRow * rowNumIncre - (rowNumIncre - 1)
        remain = 0

        Dim tmpTime1 As Double
        Dim tmpTime2 As Double
        Dim tmpDate As Date
        ' The fields are parsed before On Error is set, so empty fields raise an exception here;
        ' CheckTime's checks guard against that.
        tmpDate = DateSerial(CInt(NumericSYear.Text), CInt(NumericSMonth.Text), CInt(NumericSDay.Text))
        tmpTime1 = ToHalfAdjust(tmpDate.ToOADate _
                         + CDbl(NumericSHour.Text) / 24 + CDbl(NumericSMin.Text) / 1440 + CDbl(NumericSSec.Text) / 86400, 20)
        tmpDate = DateSerial(CInt(NumericEYear.Text), CInt(NumericEMonth.Text), CInt(NumericEDay.Text))
        tmpTime2 = ToHalfAdjust(tmpDate.ToOADate _
                         + CDbl(NumericEHour.Text) / 24 + CDbl(NumericEMin.Text) / 1440 + CDbl(NumericESec.Text) / 86400, 20)

        Dim i As Integer
        On Error GoTo Err_Handle

        ' The first row at or after the start is found by rounding up. Subtracting 0.1 s keeps a
        ' start that falls exactly on a sample from moving to the next row.
        staOffset = ToRoundUp((tmpTime1 - 1 / 86400 / 10 - staTime) * 86400 / intvalSou, 0)
        If staOffset < 0 Then
            staOffset = 0
        End If
        staOffset = staOffset + powOffset

        Dim colOffset As Integer
        colOffset = Int((tmpTime2 + 1 / 86400 / 10 - staTime) * 86400 / intvalSou)
        ' When the end equals the recording end and does not fall on the interval grid, one more
        ' row is taken to reach the final recorded row. For example, intvalSou 10 and 125 s
        ' elapsed give Int(12.51) = 12 and remain 5, so the offset becomes 13.
        If Math.Abs(tmpTime2 - endTime) < 1 / 86400 / 2 Then
            remain = (tmpTime2 - staTime) * 86400 Mod intvalSou
            If 0 < remain And remain < intvalSou Then colOffset = colOffset + 1
        End If

        tmpobj2 = SheetSou.Columns(1)
        tmpobj1 = tmpobj2.Find(What:="Date")
        Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj2 = tmpobj1.Offset(1, 0)
        Marshal.FinalReleaseComObject(tmpobj1)
        ' End(xlDown) stops at the first blank cell, so dataRows counts only the contiguous block
        ' under the header.
        tmpobj1 = tmpobj2.End(Excel.XlDirection.xlDown)
        dataRows = tmpobj1.Row - tmpobj2.Row + 1
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)

        ' This pulls an offset that runs one past the last data row back by one row.
        If dataRows - 1 < colOffset Then
            colOffset = colOffset - 1
        End If

        colOffset = colOffset + powOffset
        '定位开始行staRow和结束行endRow
        tmpobj2 = SheetSou.Columns(1)
        tmpobj1 = tmpobj2.Find(What:="Date")
        Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj2 = tmpobj1.Offset(1, 0)
        Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj1 = tmpobj2.Offset(staOffset, 0)
        tmpobj4 = tmpobj2.Offset(colOffset, 0)
        Marshal.FinalReleaseComObject(tmpobj2)

        staRow = tmpobj1.Row
        endRow = tmpobj4.Row
        Marshal.FinalReleaseComObject(tmpobj4)

        ' Longer spans are cut to rowNumLim, and endRow moves to the last sampled row.
        If rowNumLim < endRow - staRow + 1 Then '大于1000
            rowNumTmp = rowNumLim
            endRow = staRow + (LimitRow - 1) * rowNumIncre
        Else
            rowNumTmp = endRow - staRow + 1
        End If
        ' Slot 0 holds the header and slot 1 the first row. With rowNumTmp = 1, the loop below
        ' does not run.
        data(0, 0) = "Date" : data(1, 0) = tmpobj1.Value
        offset = offset + 1

        ' Step 0 leaves i to the inner loop, which advances it rowNumIncre rows per sample and stops
        ' at rowNumTmp - 1, so the last row is always written. With rowNumIncre = 3 and rowNumTmp =
        ' 8, rows 0, 3, 6 and 7 are read.
        For i = 0 To rowNumTmp - 1 - 1 Step 0
            For j = 0 To rowNumIncre - 1
                i = i + 1
                If rowNumTmp = i + 1 Then Exit For
            Next j
            tmpobj3 = tmpobj1.Offset(i, 0)
            data(offset + 1, 0) = tmpobj3.Value
            Marshal.FinalReleaseComObject(tmpobj3)
            offset = offset + 1
        Next i
        Marshal.FinalReleaseComObject(tmpobj1)

        ' A1 through A1.Offset(offset) spans offset + 1 cells: the header plus every sample filled
        ' in.
        tmpobj3 = SheetDes.Range("A1")
        tmpobj4 = tmpobj3.Offset(offset, 0)

        tmpobj1 = SheetDes.Range(tmpobj3, tmpobj4)
        With tmpobj1
            .NumberFormatLocal = "yyyy-mm-dd hh:mm:ss"
            .Value = data
        End With
        Marshal.FinalReleaseComObject(tmpobj3) : Marshal.FinalReleaseComObject(tmpobj4) : Marshal.FinalReleaseComObject(tmpobj1)
        Exit Sub
Err_Handle:
        Err.Clear()
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        System.Environment.Exit(0)

    End Sub

End Class
