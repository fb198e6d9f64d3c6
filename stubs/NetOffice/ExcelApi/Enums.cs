// Stands in for the enumerations of NetOffice.ExcelApi.Enums (Excel's own values).
namespace NetOffice.ExcelApi.Enums
{
    public enum XlCalculation { xlCalculationAutomatic = -4105, xlCalculationManual = -4135, xlCalculationSemiautomatic = 2 }

    public enum XlBordersIndex { xlDiagonalDown = 5, xlDiagonalUp = 6, xlEdgeLeft = 7, xlEdgeTop = 8, xlEdgeBottom = 9, xlEdgeRight = 10, xlInsideVertical = 11, xlInsideHorizontal = 12 }

    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }

    /// <summary>
    /// Excel's enums hold more members, such as dashed line styles.
    /// </summary>
    public enum XlLineStyle { xlContinuous = 1, xlLineStyleNone = -4142 }

    public enum XlColorIndex { xlColorIndexAutomatic = -4105, xlColorIndexNone = -4142 }

    public enum XlFileFormat { xlExcel8 = 56, xlOpenXMLStrictWorkbook = 61 }
}
