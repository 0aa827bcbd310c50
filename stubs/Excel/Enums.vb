' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: the enumerations the program names,
' with Excel's own values. The library writes real .xlsx files through ClosedXML.

Namespace Microsoft.Office.Interop.Excel

    ' In the real library Constants is an Enum, so "Imports Microsoft.Office.Interop.Excel.Constants" works.
    Public Enum Constants
        xlCenter = -4108
        xlLeft = -4131
    End Enum

    Public Enum XlDirection
        xlToLeft = -4159
        xlUp = -4162
    End Enum

    Public Enum XlSheetVisibility
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
        xlSheetVisible = -1
    End Enum

End Namespace
