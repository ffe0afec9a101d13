Imports System.Runtime.InteropServices

Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub ChartDataOp()
        Dim row_count, j As Integer

        row_count = Make_rowNumSel()
        ' Any failure, including no "Date" in column 1 (Find returns Nothing), jumps to
        ' ErrorHandler and ends the program.
        On Error GoTo ErrorHandler
        tmpobj1 = SheetSou.Columns(1) ' Выбираем первый столбик
        tmpobj2 = tmpobj1.Find(What:="Date") ' Ищем в нем дату
        Marshal.FinalReleaseComObject(tmpobj1)
        tmpobj1 = tmpobj2.Offset(0, 3) ' Смещаемся на 3 столбика вправо от нее
        data(0, 0) = tmpobj1.Value     ' Записываем ножку серии для последующей записи данных - заголовок столбика на графике
        Marshal.FinalReleaseComObject(tmpobj1)

        ' Values start 1 + powOffset rows below "Date"; with powOffset = 2 the first value is 3
        ' rows down.
        tmpobj1 = tmpobj2.Offset(1 + powOffset, 3)
        ' data needs at least row_count + 1 rows.
        For j = 0 To row_count - 1
            tmpobj3 = tmpobj1.Offset(j, 0)
            data(j + 1, 0) = tmpobj3.Value
            Marshal.FinalReleaseComObject(tmpobj3)
        Next j
        data(1, 0) = ""
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)

        tmpobj1 = SheetDes.Range("IV1") ' Выбрираем последнюю ячейку по столбику
        tmpobj2 = tmpobj1.End(Excel.XlDirection.xlToLeft) ' Смещаемся влево до упора на последний не пустой столбик и ставим на первую строку
        tmpobj3 = tmpobj2.Offset(0, 1) ' Смещаемся на 1 столбик вправо. Вот мы на целевой ячейке! Запоминаем
        Marshal.FinalReleaseComObject(tmpobj1)

        ' The height of the target range comes from this column's last contiguous filled cell, not
        ' from row_count.
        tmpobj1 = tmpobj2.End(Excel.XlDirection.xlDown) ' Переходим на последнюю строку
        tmpobj4 = tmpobj1.Offset(0, 1) ' Целевое смещение на 1 столбик
        Marshal.FinalReleaseComObject(tmpobj1)
        Marshal.FinalReleaseComObject(tmpobj2)

        tmpobj1 = SheetDes.Range(tmpobj3, tmpobj4)
        Marshal.FinalReleaseComObject(tmpobj3)
        Marshal.FinalReleaseComObject(tmpobj4)

        ' Excel fills extra range cells with #N/A and drops data rows that do not fit.
        tmpobj1.Value = data
        Marshal.FinalReleaseComObject(tmpobj1)
        Exit Sub
ErrorHandler:
        Err.Clear()

        EndError()
        MessageBox.Show(My.Resources.String6, "")
        Environment.Exit(0)
    End Sub

End Class
