' Stand-in for the enumerations of Excel's object model (Microsoft.Office.Interop.Excel) that the
' add-in names, with Excel's numeric values. A few members the add-in writes that Excel's enums lack
' (XlHAlign.xlCenter/xlLeft, XlVAlign.xlCenter/xlBottom, XlSortOrientation.xlTopToBottom) carry
' the value of the constant they stand for.
Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlAutomatic = -4105
        xlBoth = 1
        xlBottom = -4107
        xlCenter = -4108
        xlContext = -5002
        xlLeft = -4131
        xlNone = -4142
        xlRight = -4152
        xlSolid = 1
        xlTop = -4160
        xlTopToBottom = 1
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignCenterAcrossSelection = 7
        xlHAlignDistributed = -4117
        xlHAlignFill = 5
        xlHAlignGeneral = 1
        xlHAlignJustify = -4130
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
        ''' <summary>
        ''' Code that names XlHAlign.xlCenter or XlHAlign.xlLeft builds only against this stub,
        ''' since Excel's interop XlHAlign has neither member. Each one shares its value with
        ''' xlHAlignCenter or xlHAlignLeft, so ToString on -4108 or -4131 may print either name
        ''' here, while Excel's enum has only one name for each.
        ''' </summary>
        xlCenter = -4108
        xlLeft = -4131
    End Enum

    Public Enum XlVAlign
        xlVAlignBottom = -4107
        xlVAlignCenter = -4108
        xlVAlignDistributed = -4117
        xlVAlignJustify = -4130
        xlVAlignTop = -4160
        ''' <summary>
        ''' Excel's XlVAlign has no xlCenter or xlBottom either. Here -4108 and -4107 each carry two
        ''' names, so which name ToString prints for those values is not fixed.
        ''' </summary>
        xlCenter = -4108
        xlBottom = -4107
    End Enum

    Public Enum XlDirection
        xlDown = -4121
        xlToLeft = -4159
        xlToRight = -4161
        xlUp = -4162
    End Enum

    Public Enum XlDeleteShiftDirection
        xlShiftToLeft = -4159
        xlShiftUp = -4162
    End Enum

    Public Enum XlInsertShiftDirection
        xlShiftDown = -4121
        xlShiftToRight = -4161
    End Enum

    Public Enum XlInsertFormatOrigin
        xlFormatFromLeftOrAbove = 0
        xlFormatFromRightOrBelow = 1
    End Enum

    Public Enum XlLookAt
        xlPart = 2
        xlWhole = 1
    End Enum

    Public Enum XlSearchOrder
        xlByColumns = 2
        xlByRows = 1
    End Enum

    Public Enum XlSearchDirection
        xlNext = 1
        xlPrevious = 2
    End Enum

    Public Enum XlFindLookIn
        xlComments = -4144
        xlFormulas = -4123
        xlValues = -4163
    End Enum

    Public Enum XlSortOrder
        xlAscending = 1
        xlDescending = 2
    End Enum

    Public Enum XlSortOn
        xlSortOnValues = 0
        xlSortOnCellColor = 1
        xlSortOnFontColor = 2
        xlSortOnIcon = 3
    End Enum

    Public Enum XlSortDataOption
        xlSortNormal = 0
        xlSortTextAsNumbers = 1
    End Enum

    Public Enum XlSortMethod
        xlPinYin = 1
        xlStroke = 2
    End Enum

    Public Enum XlSortOrientation
        xlSortColumns = 1
        xlSortRows = 2
        ''' <summary>
        ''' Excel's XlSortOrientation holds only xlSortColumns and xlSortRows, so this member has no
        ''' counterpart there. At 1 it is the same value as xlSortColumns, and a value of 1 may
        ''' print under either name.
        ''' </summary>
        xlTopToBottom = 1
    End Enum

    Public Enum XlYesNoGuess
        xlGuess = 0
        xlNo = 2
        xlYes = 1
    End Enum

    Public Enum XlPasteType
        xlPasteAll = -4104
        xlPasteAllExceptBorders = 7
        xlPasteAllUsingSourceTheme = 13
        xlPasteColumnWidths = 8
        xlPasteComments = -4144
        xlPasteFormats = -4122
        xlPasteFormulas = -4123
        xlPasteValues = -4163
        xlPasteValuesAndNumberFormats = 12
    End Enum

    Public Enum XlPasteSpecialOperation
        xlPasteSpecialOperationAdd = 2
        xlPasteSpecialOperationDivide = 5
        xlPasteSpecialOperationMultiply = 4
        xlPasteSpecialOperationNone = -4142
        xlPasteSpecialOperationSubtract = 3
    End Enum

    Public Enum XlCellType
        xlCellTypeAllFormatConditions = -4172
        xlCellTypeAllValidation = -4174
        xlCellTypeBlanks = 4
        xlCellTypeComments = -4144
        xlCellTypeConstants = 2
        xlCellTypeFormulas = -4123
        xlCellTypeLastCell = 11
        xlCellTypeVisible = 12
    End Enum

    Public Enum XlAutoFilterOperator
        xlAnd = 1
        xlBottom10Items = 4
        xlBottom10Percent = 6
        xlFilterCellColor = 8
        xlFilterDynamic = 11
        xlFilterFontColor = 9
        xlFilterIcon = 10
        xlFilterValues = 7
        xlOr = 2
        xlTop10Items = 3
        xlTop10Percent = 5
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeBottom = 9
        xlEdgeLeft = 7
        xlEdgeRight = 10
        xlEdgeTop = 8
        xlInsideHorizontal = 12
        xlInsideVertical = 11
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDashDot = 4
        xlDashDotDot = 5
        xlDot = -4118
        xlDouble = -4119
        xlLineStyleNone = -4142
        xlSlantDashDot = 13
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlMedium = -4138
        xlThick = 4
        xlThin = 2
    End Enum

    Public Enum XlSparkType
        xlSparkLine = 1
        xlSparkColumn = 2
        xlSparkColumnStacked100 = 3
    End Enum

    Public Enum XlFileFormat
        xlCSV = 6
        xlOpenXMLWorkbook = 51
        xlOpenXMLWorkbookMacroEnabled = 52
        xlWorkbookDefault = 51
        xlWorkbookNormal = -4143
    End Enum

    Public Enum XlMousePointer
        xlDefault = -4143
        xlIBeam = 3
        xlNorthwestArrow = 1
        xlWait = 2
    End Enum

    Public Enum XlThemeColor
        xlThemeColorDark1 = 1
        xlThemeColorLight1 = 2
        xlThemeColorDark2 = 3
        xlThemeColorLight2 = 4
        xlThemeColorAccent1 = 5
        xlThemeColorAccent2 = 6
        xlThemeColorAccent3 = 7
        xlThemeColorAccent4 = 8
        xlThemeColorAccent5 = 9
        xlThemeColorAccent6 = 10
        xlThemeColorHyperlink = 11
        xlThemeColorFollowedHyperlink = 12
    End Enum

    Public Enum XlThemeFont
        xlThemeFontMajor = 1
        xlThemeFontMinor = 2
        xlThemeFontNone = 0
    End Enum

    Public Enum XlSaveAsAccessMode
        xlExclusive = 3
        xlNoChange = 1
        xlShared = 2
    End Enum

    Public Enum XlPattern
        xlPatternAutomatic = -4105
        xlPatternNone = -4142
        xlPatternSolid = 1
    End Enum

    Public Enum XlSheetType
        xlChart = -4109
        xlWorksheet = -4167
    End Enum

    Public Enum XlSheetVisibility
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
        xlSheetVisible = -1
    End Enum

    Public Enum XlPivotFieldOrientation
        xlColumnField = 2
        xlDataField = 4
        xlHidden = 0
        xlPageField = 3
        xlRowField = 1
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleDouble = -4119
        xlUnderlineStyleNone = -4142
        xlUnderlineStyleSingle = 2
    End Enum

    Public Enum XlReadingOrder
        xlContext = -5002
        xlLTR = -5003
        xlRTL = -5004
    End Enum

    Public Enum XlConsolidationFunction
        xlAverage = -4106
        xlCount = -4112
        xlMax = -4136
        xlMin = -4139
        xlSum = -4157
    End Enum

    Public Enum XlPivotTableSourceType
        xlDatabase = 1
        xlExternal = 2
    End Enum

    Public Enum XlLayoutRowType
        xlCompactRow = 0
        xlOutlineRow = 2
        xlTabularRow = 1
    End Enum

    Public Enum XlTextParsingType
        xlDelimited = 1
        xlFixedWidth = 2
    End Enum

    Public Enum XlTextQualifier
        xlTextQualifierDoubleQuote = 1
        xlTextQualifierNone = -4142
        xlTextQualifierSingleQuote = 2
    End Enum

    Public Enum XlAutoFillType
        xlFillCopy = 1
        xlFillDefault = 0
        xlFillSeries = 2
        xlFillValues = 4
    End Enum

    Public Enum XlPivotTableMissingItems
        xlMissingItemsDefault = -1
        xlMissingItemsMax = 32500
        xlMissingItemsNone = 0
    End Enum

    Public Enum XlPivotFieldRepeatLabels
        xlDoNotRepeatLabels = 1
        xlRepeatLabels = 2
    End Enum

    Public Enum XlCellInsertionMode
        xlInsertDeleteCells = 1
        xlInsertEntireRows = 2
        xlOverwriteCells = 0
    End Enum

    Public Enum XlFilterAction
        xlFilterCopy = 2
        xlFilterInPlace = 1
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum

    Public Enum XlCutCopyMode
        xlCopy = 1
        xlCut = 2
    End Enum

    Public Enum XlChartType
        xl3DArea = -4098
        xl3DAreaStacked = 78
        xl3DAreaStacked100 = 79
        xl3DBarClustered = 60
        xl3DBarStacked = 61
        xl3DBarStacked100 = 62
        xl3DColumn = -4100
        xl3DColumnClustered = 54
        xl3DColumnStacked = 55
        xl3DColumnStacked100 = 56
        xl3DLine = -4101
        xl3DPie = -4102
        xl3DPieExploded = 70
        xlArea = 1
        xlAreaStacked = 76
        xlAreaStacked100 = 77
        xlBarClustered = 57
        xlBarOfPie = 71
        xlBarStacked = 58
        xlBarStacked100 = 59
        xlBubble = 15
        xlBubble3DEffect = 87
        xlColumnClustered = 51
        xlColumnStacked = 52
        xlColumnStacked100 = 53
        xlConeBarClustered = 102
        xlConeBarStacked = 103
        xlConeBarStacked100 = 104
        xlConeCol = 105
        xlConeColClustered = 99
        xlConeColStacked = 100
        xlConeColStacked100 = 101
        xlCylinderBarClustered = 95
        xlCylinderBarStacked = 96
        xlCylinderBarStacked100 = 97
        xlCylinderCol = 98
        xlCylinderColClustered = 92
        xlCylinderColStacked = 93
        xlCylinderColStacked100 = 94
        xlDoughnut = -4120
        xlDoughnutExploded = 80
        xlLine = 4
        xlLineMarkers = 65
        xlLineMarkersStacked = 66
        xlLineMarkersStacked100 = 67
        xlLineStacked = 63
        xlLineStacked100 = 64
        xlPie = 5
        xlPieExploded = 69
        xlPieOfPie = 68
        xlPyramidBarClustered = 109
        xlPyramidBarStacked = 110
        xlPyramidBarStacked100 = 111
        xlPyramidCol = 112
        xlPyramidColClustered = 106
        xlPyramidColStacked = 107
        xlPyramidColStacked100 = 108
        xlRadar = -4151
        xlRadarFilled = 82
        xlRadarMarkers = 81
        xlXYScatter = -4169
        xlXYScatterLines = 74
        xlXYScatterLinesNoMarkers = 75
        xlXYScatterSmooth = 72
        xlXYScatterSmoothNoMarkers = 73
    End Enum

End Namespace
