' Stand-in for SpreadsheetLight: only the paper size enum the reports pass to Kimmo.MyExcel (values are Excel's paper codes).
Namespace SpreadsheetLight

    Public Enum SLPaperSizeValues
        A4Paper = 9
    End Enum

End Namespace
