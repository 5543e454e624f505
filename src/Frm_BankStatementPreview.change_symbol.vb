' Rewrites the text of every cell in a named worksheet's used range with Excel's Find/Replace.
' Ampersands and double quotes become entity text, and angle brackets become parentheses. Screen
' redraws and alert dialogs are switched off while it runs.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SheetName is looked up in Application.Worksheets, the collection of the active workbook.
    ''' </summary>
    Protected Sub change_symbol(ByVal SheetName As String)
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Selecting the used range matters because each Replace below acts on
        ' Application.Selection, so only that range changes.
        Globals.ThisAddIn.Application.Worksheets(SheetName).UsedRange.Select()
        ' Ampersands must be escaped first; otherwise the "&" inside "&quot;" would be escaped
        ' again, giving "&amp;quot;". With xlPart, "A&B" becomes "A&amp;B".
        Globals.ThisAddIn.Application.Selection.Replace(What:="&", Replacement:="&amp;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="""", Replacement:="&quot;", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ' Angle brackets are swapped for parentheses rather than escaped, so "<5>" becomes "(5)".
        ' No earlier replacement adds "<" or ">", so this step can run last.
        Globals.ThisAddIn.Application.Selection.Replace(What:="<", Replacement:="(", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:=">", Replacement:=")", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        ' Turns redraws and alerts back on, but only when every replacement has finished without
        ' error.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
