' Stand-in for Excel, which these machines lack: what an installed Excel gives the runtime. Its
' ProgID answers Type.GetTypeFromProgID, and its objects are released by Marshal.ReleaseComObject
' as COM objects are; a release of anything else still goes to the runtime.
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports HarmonyLib

Namespace Microsoft.Office.Interop.Excel

    Public NotInheritable Class Registration

        Private Shared installed As Boolean

        ''' <summary>Registers the stand-in with the runtime; a second call does nothing.</summary>
        Public Shared Sub Install()
            If installed Then Return
            Dim patcher As New Harmony("ExcelRun.ExcelStandIn")
            patcher.Patch(GetType(Marshal).GetMethod("ReleaseComObject", {GetType(Object)}), Prefix(NameOf(ReleasePrefix)))
            patcher.Patch(GetType(Type).GetMethod("GetTypeFromProgID", {GetType(String)}), Prefix(NameOf(ProgIdPrefix)))
            installed = True
        End Sub

        Private Shared Function Prefix(name As String) As HarmonyMethod
            Return New HarmonyMethod(GetType(Registration).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Static))
        End Function

        Private Shared Function ReleasePrefix(__0 As Object, ByRef __result As Integer) As Boolean
            If Not TypeOf __0 Is ExcelObject Then Return True
            __result = 0
            Return False
        End Function

        Private Shared Function ProgIdPrefix(__0 As String, ByRef __result As Type) As Boolean
            If Not String.Equals(__0, "Excel.Application", StringComparison.OrdinalIgnoreCase) Then Return True
            __result = GetType(Application)
            Return False
        End Function
    End Class

End Namespace
