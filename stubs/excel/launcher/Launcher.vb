' Stand-in launcher for Excel, which these machines lack: registers the Excel stand-in with the
' runtime, as installing Excel would, then runs ExcelRun.exe from this folder in the same process.
Module Launcher

    <STAThread>
    Sub Main(args As String())
        Microsoft.Office.Interop.Excel.Registration.Install()
        AppDomain.CurrentDomain.ExecuteAssembly(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExcelRun.exe"), args)
    End Sub

End Module
