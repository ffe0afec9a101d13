''' <summary>
''' Runs a dialog that can stop the whole program while Form1's work is unfinished. Shown clears
''' Form1's cancFlag and comp_flag. Closing, whether by the button or otherwise, asks for
''' confirmation while comp_flag is still False. Yes releases every Excel object Form1 holds, closes
''' the source book without saving, quits the source Excel, and ends the process. No keeps the
''' dialog open.
''' </summary>
Public Class Form2

    Private Sub Form2_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.Activate()
        ' Because these flags are reset on every showing, closing asks again until Form1 sets
        ' comp_flag True.
        Form1.cancFlag = False
        Form1.comp_flag = False
    End Sub

    Private Sub Form2_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Form1.comp_flag = False Then
            Dim result As DialogResult

            result = MessageBox.Show(My.Resources.String12, "",
                             MessageBoxButtons.YesNo,
                             MessageBoxIcon.Question,
                             MessageBoxDefaultButton.Button2)
            If result = DialogResult.Yes Then
                ' Cleanup carries on past any failing step, so one object that is already released
                ' or Nothing does not stop the rest.
                On Error Resume Next

                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.rangeSou)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.SheetSou)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.SheetsSou)
                ' With alerts off, Close(False) and Quit run without prompting. Only the source
                ' application is quit; AppDes just has screen updating restored before it is
                ' released.
                Form1.AppSou.DisplayAlerts = False
                Form1.BookSou.Close(False)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.BookSou)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.BooksSou)
                Form1.AppSou.ScreenUpdating = True
                Form1.AppSou.Quit()
                Form1.AppSou.DisplayAlerts = True
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.AppSou)

                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.tmpobj1)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.tmpobj2)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.tmpobj3)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.tmpobj4)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.ChartDes)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.ChartsDes)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.SheetDes)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.SheetsDes)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.BookDes)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.BooksDes)
                Form1.AppDes.ScreenUpdating = True
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(Form1.AppDes)
                ' The process ends here, so no further closing code runs.
                Environment.Exit(0)
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonClose.Click
        ' Goes through FormClosing, so the confirmation still applies.
        Me.Close()
    End Sub
End Class
