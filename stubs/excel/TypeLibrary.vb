' Stand-in for Excel's type library (Microsoft.Office.Interop.Excel), which no registry serves:
' only the enumerations ExcelRun names, with Excel's own numeric values.
Namespace Microsoft.Office.Interop.Excel

    Public Enum XlWindowState
        xlMinimized = -4140
        xlNormal = -4143
    End Enum

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum

    Public Enum XlRowCol
        xlColumns = 2
    End Enum

    Public Enum XlCategoryType
        xlCategoryScale = 2
    End Enum

    Public Enum XlChartType
        xlArea = 1
        xlColumnClustered = 51
        xlLineMarkers = 65
    End Enum

    Public Enum Constants
        xlLow = -4134
        xlNone = -4142
    End Enum

End Namespace
