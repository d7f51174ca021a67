' Stand-in for Microsoft Excel (Office interop), a host program that is not here: the constants the project's
' callers use, with Excel's documented numeric values.

Namespace Microsoft.Office.Interop.Excel

  Public Enum XlBordersIndex
    xlEdgeLeft = 7
    xlEdgeTop = 8
    xlEdgeBottom = 9
    xlEdgeRight = 10
  End Enum

  Public Enum XlHAlign
    xlHAlignCenter = -4108
    xlHAlignLeft = -4131
    xlHAlignRight = -4152
  End Enum

  Public Enum XlVAlign
    xlVAlignBottom = -4107
    xlVAlignCenter = -4108
    xlVAlignTop = -4160
  End Enum

  Public Enum XlLineStyle
    xlContinuous = 1
  End Enum

  Public Enum XlBorderWeight
    xlThin = 2
    xlThick = 4
    xlMedium = -4138
  End Enum

  Public Enum XlPattern
    xlPatternSolid = 1
  End Enum

  Public Enum XlFileFormat
    xlWorkbookNormal = -4143
    xlExcel8 = 56
    xlOpenXMLWorkbook = 51
  End Enum

End Namespace
