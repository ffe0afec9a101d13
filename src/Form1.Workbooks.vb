' Drives two Excel instances through COM late binding: a source instance whose workbook is
' checked, and a destination instance whose workbook receives a new front sheet. RunSou starts
' source Excel and the background worker, then waits for backFlag before using BookSou. It then
' checks cell A1 and the row below the "Date" cell, and any failure ends the process. CheckCsv
' builds or reuses the destination workbook and rebuilds it when reuse fails. CheckCsvRe confirms
' the destination objects still respond. The Rele routines release the shared COM fields at
' different depths, from temporaries only up to quitting both instances.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Runtime.InteropServices
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Source chain from application down to the first sheet's Cells, kept as fields so
    ''' ReleExcelTest can release them in reverse order.
    ''' </summary>
    Public AppSou As Object
    Public BooksSou As Object
    Public BookSou As Object
    Public SheetsSou As Object
    Public rangeSou As Object

    ''' <summary>
    ''' Returns True on success; every failure path calls Environment.Exit, so a caller never
    ''' receives a failure result.
    ''' </summary>
    Function RunSou() As Object
        Dim btmp As String
        Dim Ctmp As Integer

        AppSou = CreateObject("Excel.Application")

        AppSou.Visible = True
        AppSou.ScreenUpdating = False
        AppSou.WindowState = Excel.XlWindowState.xlMinimized
        BooksSou = AppSou.Workbooks


        ' The file is checked only after the source instance is already running; EndError runs
        ' before the exit.
        If File.Exists(filePath) = False Then
            MessageBox.Show(My.Resources.String10, "")
            RunSou = False
            EndError()
            Environment.Exit(0)
            Exit Function
        End If

        ' If the worker is already busy it is not restarted, but the loop below still waits for
        ' the flag.
        SyncLock GetType(Form1)
            If BackgroundWorker1.IsBusy Then
            Else
                BackgroundWorker1.RunWorkerAsync()
            End If

            ' Pumps messages until backFlag becomes ONON. It is then reset to OFFOFF so the next call
            ' waits again. BookSou is only used after this wait.
            While (True)
                Application.DoEvents()
                If backFlag = ONON Then
                    backFlag = OFFOFF
                    Exit While
                End If


            End While
        End SyncLock


        SheetsSou = BookSou.Worksheets
        SheetSou = SheetsSou.Item(1)
        rangeSou = SheetSou.Cells
        ' From here on, any COM or runtime error jumps to checkerr, which ends the process.
        On Error GoTo checkerr

        ' A1 must contain the fixed marker text, or IndexOf returns -1. An empty A1 leaves btmp
        ' Nothing, so IndexOf throws and control goes to checkerr.
        tmpobj2 = SheetSou.Range("A1")
        btmp = tmpobj2.Value
        Marshal.FinalReleaseComObject(tmpobj2)
        Ctmp = btmp.IndexOf("HIOKI PW336")

        If (Ctmp = -1) Then
            EndError()
            MessageBox.Show(My.Resources.String11, "")
            Environment.Exit(0)
        End If


        Marshal.FinalReleaseComObject(tmpobj2)


        ' Finds "Date" in column 1 and looks two rows lower, e.g. Date in A5 means A7 is tested.
        ' If Find returns Nothing, Offset fails and control goes to checkerr.
        tmpobj1 = SheetSou.Columns(1)
        tmpobj2 = tmpobj1.Find(What:="Date")
        Marshal.FinalReleaseComObject(tmpobj1)

        tmpobj1 = tmpobj2.Offset(2, 0)

        ' Blank text two rows below the header is treated as an empty data set.
        If (tmpobj1.Text = "") Then
            EndError()
            MessageBox.Show(My.Resources.String15, "")
            Environment.Exit(0)
        End If

        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)

        Return True


checkerr:
        Err.Clear()
        EndError()
        MessageBox.Show(My.Resources.String6, "")
        Environment.Exit(0)

    End Function


    ''' <summary>
    ''' Prepares a destination sheet. When openFlag is OFFOFF a new book is built; otherwise a sheet
    ''' is added to the front of the existing book. On failure, everything is released and a new
    ''' book is built.
    ''' </summary>
    Sub CheckCsv()
        Dim Ctmp As Integer
        Dim i As Integer
        If openFlag = OFFOFF Then

            AppDes = CreateObject("Excel.Application")
            AppDes.Visible = True
            AppDes.WindowState = Excel.XlWindowState.xlMinimized

            ' Ctmp is the default sheet count of a new book. For example, with 3 the added front
            ' sheet makes 4, and deleting Sheets(2) three times leaves only the added sheet.
            Ctmp = AppDes.SheetsInNewWorkbook
            BooksDes = AppDes.Workbooks
            BookDes = BooksDes.Add
            SheetsDes = BookDes.Worksheets
            tmpobj1 = BookDes.Sheets(1)

            SheetDes = SheetsDes.Add(Before:=tmpobj1)

            Marshal.FinalReleaseComObject(tmpobj1)

            ' Alerts are off so Delete does not prompt for confirmation.
            AppDes.DisplayAlerts = False
            For i = 0 To Ctmp - 1
                tmpobj1 = BookDes.Sheets(2)
                tmpobj1.Delete()
                Marshal.FinalReleaseComObject(tmpobj1)
            Next
            AppDes.DisplayAlerts = True
        Else
            ' On the reuse path an error means the earlier book or instance no longer responds.
            On Error GoTo checkerr
            AppDes.WindowState = Excel.XlWindowState.xlMinimized
            BookDes.Activate()
            SheetsDes = BookDes.Worksheets
            tmpobj1 = BookDes.Sheets(1)
            SheetDes = SheetsDes.Add(Before:=tmpobj1)
            Marshal.FinalReleaseComObject(tmpobj1)
            On Error GoTo 0
        End If

        Exit Sub
checkerr:
        Err.Clear()
        ' Releases ignore errors because some fields may be Nothing or already released.
        On Error Resume Next
        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)
        Marshal.FinalReleaseComObject(ChartDes)
        Marshal.FinalReleaseComObject(ChartsDes)
        Marshal.FinalReleaseComObject(SheetDes)
        Marshal.FinalReleaseComObject(SheetsDes)
        Marshal.FinalReleaseComObject(BookDes)
        Marshal.FinalReleaseComObject(BooksDes)
        Marshal.FinalReleaseComObject(AppDes)
        On Error GoTo 0
        AppDes = CreateObject("Excel.Application")
        AppDes.Visible = True
        AppDes.WindowState = Excel.XlWindowState.xlMinimized
        Ctmp = AppDes.SheetsInNewWorkbook
        BooksDes = AppDes.Workbooks
        BookDes = BooksDes.Add
        SheetsDes = BookDes.Worksheets
        tmpobj1 = BookDes.Sheets(1)
        SheetDes = SheetsDes.Add(Before:=tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj1)


        For i = 0 To Ctmp - 1
            tmpobj1 = BookDes.Sheets(2)
            AppDes.DisplayAlerts = False
            tmpobj1.Delete()
            AppDes.DisplayAlerts = True
            Marshal.FinalReleaseComObject(tmpobj1)
        Next
    End Sub

    ''' <summary>
    ''' Activates book, chart and sheet in turn. With Resume Next, a nonzero Err.Number after a call
    ''' means that object no longer responds, and it returns False after a message.
    ''' </summary>
    Function CheckCsvRe() As Boolean
        On Error Resume Next
        BookDes.Activate()
        If (Err.Number) Then
            Err.Clear()
            MessageBox.Show(My.Resources.String7, "")
            Return False
        End If
        ChartDes.Activate()
        If (Err.Number) Then
            Err.Clear()
            MessageBox.Show(My.Resources.String8, "")
            Return False
        End If
        SheetDes.Activate()
        If (Err.Number) Then
            Err.Clear()
            MessageBox.Show(My.Resources.String7, "")
            Return False
        End If
        AppDes.WindowState = Excel.XlWindowState.xlMinimized


        Return True
    End Function

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stops before any CreateObject when the Excel ProgID is not registered.
        If Type.GetTypeFromProgID("Excel.Application") Is Nothing Then
            MessageBox.Show(My.Resources.String1, "")
            Environment.Exit(0)
        End If

    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Destination objects exist only when openFlag is not OFFOFF, so nothing is released
        ' otherwise.
        If openFlag = OFFOFF Then
            Exit Sub
        Else
            Marshal.FinalReleaseComObject(tmpobj3)
            Marshal.FinalReleaseComObject(tmpobj4)
            Marshal.FinalReleaseComObject(tmpobj1)
            Marshal.FinalReleaseComObject(tmpobj2)
            Marshal.FinalReleaseComObject(ChartDes)
            Marshal.FinalReleaseComObject(ChartsDes)
            Marshal.FinalReleaseComObject(SheetDes)
            Marshal.FinalReleaseComObject(SheetsDes)
            Marshal.FinalReleaseComObject(BookDes)
            Marshal.FinalReleaseComObject(BooksDes)
            Marshal.FinalReleaseComObject(AppDes)
        End If

    End Sub


    ''' <summary>
    ''' Full shutdown: releases the source chain, closes it without saving and quits it, then does
    ''' the same for the destination.
    ''' </summary>
    Public Sub ReleExcelTest()

        AppDes.DisplayAlerts = False
        AppDes.DisplayAlerts = True


        Marshal.FinalReleaseComObject(rangeSou)

        Marshal.FinalReleaseComObject(SheetSou)
        Marshal.FinalReleaseComObject(SheetsSou)
        ' Clears copy mode on the destination before the source book is closed.
        AppDes.CutCopyMode = False
        BookSou.Close(False)
        Marshal.FinalReleaseComObject(BookSou)
        Marshal.FinalReleaseComObject(BooksSou)
        AppSou.Quit()
        Marshal.FinalReleaseComObject(AppSou)



        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)
        Marshal.FinalReleaseComObject(ChartDes)
        Marshal.FinalReleaseComObject(ChartsDes)
        Marshal.FinalReleaseComObject(SheetDes)
        Marshal.FinalReleaseComObject(SheetsDes)
        BookDes.Close(False)
        Marshal.FinalReleaseComObject(BookDes)
        Marshal.FinalReleaseComObject(BooksDes)
        AppDes.Quit()
        Marshal.FinalReleaseComObject(AppDes)

    End Sub

    ''' <summary>
    ''' Releases temporaries, chart and sheet references but keeps the destination book and
    ''' application, which the reuse path of CheckCsv needs.
    ''' </summary>
    Public Sub ReleExcel()

        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)

        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)
        Marshal.FinalReleaseComObject(ChartDes)
        Marshal.FinalReleaseComObject(ChartsDes)

        Marshal.FinalReleaseComObject(SheetDes)
        Marshal.FinalReleaseComObject(SheetsDes)

    End Sub

    ''' <summary>
    ''' Releases only the four temporary objects, leaving chart, sheet, book and application
    ''' references in place.
    ''' </summary>
    Public Sub ReleExcelRe()

        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)

    End Sub

End Class
