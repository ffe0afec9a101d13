' Reduces one column of the source worksheet to a coarser series and writes it into a column of
' the destination worksheet. ChartData finds "Date" in column A, then the requested header in that
' row. It reads the rows below in groups of d cells and collapses each group to its maximum,
' minimum, mean or last value, chosen by which keyword the header contains. Results build up in
' the shared data array: the header at (0,0), a blank at (1,0) and groups from (2,0). The whole
' array is then pasted at once, progress and cancellation pass through the given Form2 and
' cancFlag between groups, and any runtime error ends the process.
Option Strict Off
Option Explicit On

Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Form1
    Inherits System.Windows.Forms.Form
    '################_______________ChartData____#####################
    Sub ChartData(ByVal head_f As String, ByVal pasCol As Integer, ByVal progFormF As Form2)
        Dim n, d As Integer
        Dim flagDat, fl, flag As Integer
        Dim acum, dat, minv, maxv, avg As Double
        Dim Rowstmp As Integer
        Dim intvalDes As Integer
        'create the vector
        intvalDes = Make_intvalSel()
        On Error GoTo ErrorHandler
        ' d is how many source rows make one output value; "/" gives a Double that is rounded into
        ' the Integer, e.g. intvalDes 15 with intvalSou 5 gives d = 3.
        d = intvalDes / intvalSou
        'rows
        tmpobj1 = SheetSou.Columns(1)
        ' If "Date" or the header is not found, Find returns Nothing and the following .Row or
        ' .Value access raises an error that jumps to ErrorHandler.
        tmpobj2 = tmpobj1.Find(What:="Date")
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        Rowstmp = tmpobj2.Row
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj1 = SheetSou.Rows(Rowstmp)
        tmpobj2 = tmpobj1.Find(What:=head_f)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        data(0, 0) = tmpobj2.Value
        ' staOffset skips rows below the header; with the Offset(1, 0) in each branch, reading
        ' starts 2 + staOffset rows below the header cell.
        tmpobj1 = tmpobj2.Offset(1 + staOffset, 0)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        With progFormF
            .ProgressBar1.Style = ProgressBarStyle.Continuous
            .Text = "Creating graph..."
            .LabelProg.Text = My.Resources.String13
            ' Progress is counted in source rows read, so n can be written straight to Value.
            .ProgressBar1.Maximum = endRow - staRow
        End With
        If InStr(head_f, "Max") Then
            'data(1,0)=""; because the first value is the header from sheetsou.... so just delete it
            data(1, 0) = ""
            flagDat = flagDat + 1
            tmpobj2 = tmpobj1.Offset(1, 0)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
            ' Step 0 leaves n untouched by the For statement; the inner loop advances n once per
            ' cell, and the outer loop ends once n passes endRow - staRow - 1. Each outer pass
            ' produces one output value.
            For n = 0 To endRow - staRow - 1 Step 0 'always not increment....
                For fl = 0 To d - 1
                    tmpobj3 = tmpobj2.Offset(n, 0)
                    ' The group's first value seeds the maximum, so a group of negative readings keeps its own.
                    If fl = 0 Or maxv < tmpobj3.Value Then
                        maxv = tmpobj3.Value
                    End If
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
                    n = n + 1
                    ' Stops a partial last group when the rows run out, so that group's value
                    ' comes from fewer than d cells.
                    If n = endRow - staRow + 1 - 1 Then
                        Exit For
                    End If
                Next
                ' The first group lands at data(2, 0) because flagDat is already 1.
                data(flagDat + 1, 0) = maxv
                maxv = 0
                flagDat = flagDat + 1
                progFormF.ProgressBar1.Value = n
                System.Windows.Forms.Application.DoEvents()
                ' DoEvents lets the cancel control set cancFlag; leaving here skips the paste, so
                ' SheetDes is not changed.
                If cancFlag = True Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
                    Exit Sub
                End If
            Next
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        ElseIf InStr(head_f, "Min") Then
            'data(1,0)=""; because the first value is the header from sheetsou.... so just delete it
            data(1, 0) = ""
            flagDat = flagDat + 1
            tmpobj2 = tmpobj1.Offset(1, 0)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
            For n = 0 To endRow - staRow - 1 Step 0
                ' The group's first cell seeds minv, so the comparison works for negative and
                ' positive readings alike; the inner loop reads that cell again, which cannot
                ' lower the minimum.
                tmpobj1 = tmpobj2.Offset(n, 0)
                minv = tmpobj1.Value
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
                For fl = 0 To d - 1
                    tmpobj3 = tmpobj2.Offset(n, 0)
                    If tmpobj3.Value < minv Then
                        minv = tmpobj3.Value
                    End If
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
                    n = n + 1
                    If n = endRow - staRow + 1 - 1 Then
                        Exit For
                    End If
                Next
                data(flagDat + 1, 0) = minv
                flagDat = flagDat + 1
                progFormF.ProgressBar1.Value = n
                System.Windows.Forms.Application.DoEvents()
                If cancFlag = True Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
                    Exit Sub
                End If
            Next
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
            'Processing the demand, if one of this two words in head_f..... should process acumulation.
        ElseIf (InStr(head_f, "Avg")) Or (InStr(head_f, "Pdem")) Or (InStr(head_f, "Qdem")) Or (InStr(head_f, "PFdem")) Then
            'data(1,0)=""; because the first value is the header from sheetsou.... so just delete it
            data(1, 0) = ""
            flagDat = flagDat + 1
            tmpobj2 = tmpobj1.Offset(1, 0)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
            For n = 0 To endRow - staRow - 1 Step 0
                flag = 0
                For fl = 0 To d - 1
                    tmpobj3 = tmpobj2.Offset(n, 0)
                    ' acum is reset after each full group, so every group starts summing from
                    ' zero.
                    acum = acum + tmpobj3.Value
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
                    n = n + 1
                    If n = endRow - staRow + 1 - 1 Then
                        ' A short last group is averaged over the cells it actually read, e.g.
                        ' with d = 4 and two remaining values 10 and 20, fl is 1 and avg is 30 / 2
                        ' = 15.
                        avg = acum / (fl + 1)
                        data(flagDat + 1, 0) = avg
                        flag = 1
                        Exit For
                    End If
                Next
                ' Leaves the outer loop at once, so flagDat and the progress bar are not advanced
                ' for this final value.
                If flag = 1 Then Exit For
                ' Full groups divide by d, e.g. 1, 2, 3, 4 with d = 4 gives 2.5.
                avg = acum / d
                acum = 0
                data(flagDat + 1, 0) = avg
                flagDat = flagDat + 1
                progFormF.ProgressBar1.Value = n
                System.Windows.Forms.Application.DoEvents()
                If cancFlag = True Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
                    Exit Sub
                End If
            Next
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        Else
            'data(1,0)=""; because the first value is the header from sheetsou.... so just delete it
            data(1, 0) = ""
            flagDat = flagDat + 1
            tmpobj2 = tmpobj1.Offset(1, 0)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
            For n = 0 To endRow - staRow - 1 Step 0
                For fl = 0 To d - 1
                    tmpobj3 = tmpobj2.Offset(n, 0)
                    ' Only the last cell read survives, so each output value is the group's final
                    ' sample, e.g. with d = 3 rows 0 to 2 yield the value of row 2.
                    dat = tmpobj3.Value
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
                    n = n + 1
                    ' n>= endrow+1(because in computer start counting with 0)-1(couse i'm in the n+1)
                    If n = endRow - staRow + 1 - 1 Then
                        Exit For
                    End If
                Next
                data(flagDat + 1, 0) = dat
                flagDat = flagDat + 1
                progFormF.ProgressBar1.Value = n
                System.Windows.Forms.Application.DoEvents()
                If cancFlag = True Then
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
                    Exit Sub
                End If
            Next
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        End If
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)

        'using the location of the heder I can easly find the related values.
        'passCol as integer is the int position where apear "hour", in the rowsou.
        tmpobj1 = SheetDes.Range("A1")
        tmpobj3 = tmpobj1.Offset(0, pasCol)
        ' The paste height follows the last filled cell going down column A of SheetDes from A1,
        ' so data rows beyond that height are not written.
        tmpobj2 = tmpobj1.End(Excel.XlDirection.xlDown)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj4 = tmpobj2.Offset(0, pasCol)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj2)
        tmpobj1 = SheetDes.Range(tmpobj3, tmpobj4)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj3)
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj4)
        ' Assigning the 2-D array fills the single-column range in one COM call instead of cell by
        ' cell.
        tmpobj1.Value = data
        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(tmpobj1)
        Exit Sub
ErrorHandler:
        ' Any failure above, including a missing header, ends the whole application after EndError
        ' and a message.
        Err.Clear()
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        Environment.Exit(0)
    End Sub
End Class
