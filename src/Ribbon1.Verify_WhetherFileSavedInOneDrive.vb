' Guards an add-in action, then inspects the active sheet, reporting outcomes through "Yes"/"No"
' string fields on GlobalVariable1 rather than a return value. Three Try blocks run in order: an
' https-location check, an optional prompt when several workbooks are open, and a search of the
' header row and rows 2 to 9. Either of the first two checks can exit before the sheet is touched.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms

Partial Public Class Ribbon1
    Inherits RibbonBase

    Public Shared Sub Verify_WhetherFileSavedInOneDrive()
        ' Reset first so a stale "Yes" never survives; if reading FullName fails, for example with
        ' no active workbook, the catch keeps "No" and processing continues.
        GlobalVariable1.File_StoredInOneDrive = "No"
        Try
            Dim File_Path As String
            File_Path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            If File_Path.Contains("https://") Then
                GlobalVariable1.File_StoredInOneDrive = "Yes"
                MessageBox.Show("This function cannot be performed on a file stored online (ex: OneDrive). Please save copy of the file in local drive & perform this function.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
            GlobalVariable1.File_StoredInOneDrive = "No"
        End Try
        Try

            ' The prompt is skipped only when the flag is exactly "False"; any other value runs
            ' the workbook count.
            If GlobalVariable1.Chk_MultipleInstanceStatus = "False" Then
            Else
                GlobalVariable1.Multiple_InstanceStatus = "No"
                Dim sheet_Count As Integer = Globals.ThisAddIn.Application.Workbooks.Count
                ' Workbooks.Count counts open workbooks, so a single workbook passes silently with
                ' Multiple_InstanceStatus left "No".
                If sheet_Count > 1 Then
                    Dim Msg As Object = MessageBox.Show("Multiple instances of Excel Workbook are open. Please close all Excel workbooks except the active workbook in which you want to perform the eCAAT Function. This will optimize processing speed." & vbNewLine & " Click ""Yes"" to continue with multiple instances." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                    If Msg = DialogResult.Yes Then
                        GlobalVariable1.Multiple_InstanceStatus = "No"
                    ElseIf Msg = DialogResult.No Then
                        GlobalVariable1.Multiple_InstanceStatus = "Yes"
                        Exit Sub
                    End If
                End If
            End If
        Catch ex As Exception

            ' A failure here sets the check flag back to "True" for later calls.
            GlobalVariable1.Multiple_InstanceStatus = "No"
            GlobalVariable1.Chk_MultipleInstanceStatus = "True"

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Dim Last_Col As Integer
            Dim hdr_text As String
            Dim NextColumn As String
            Dim SumCol As String
            Dim Numeric_Value As String
            GlobalVariable1.ExcelReplacedStatus = "No"
            ' The column count is used as a column index, which matches the last column only when
            ' the used range starts in column A.
            Last_Col = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            hdr_text = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Last_Col).Value

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()

            Globals.ThisAddIn.Application.Selection.Find(What:=hdr_text, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
            Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
            Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

            NextColumn = Globals.ThisAddIn.Application.Selection.Address

            NextColumn = GlobalVariable1.REMOVEALPHA(NextColumn)

            ' The REMOVEALPHA result is spliced in as the end column, so the range spans rows 2 to
            ' 9 up to the last header.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & NextColumn & "9").Select()
            ' Searching by rows finds the first blank cell left to right in row 2, then row 3, and
            ' so on.
            Globals.ThisAddIn.Application.Selection.Find(What:="", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
            Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
           Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

            SumCol = Globals.ThisAddIn.Application.Selection.Address
            SumCol = GlobalVariable1.REMOVEALPHANUMERIC(SumCol)
            Globals.ThisAddIn.Application.ActiveSheet.Range(SumCol).Select()
            Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown).Select()
            ' An empty cell gives Nothing here, which IsNumeric rejects.
            Numeric_Value = Globals.ThisAddIn.Application.Selection.Value

            ' Only a numeric end value marks the column as reformatted; any error above is
            ' swallowed and the status stays "No".
            If IsNumeric(Numeric_Value) = True Then
                GlobalVariable1.ExcelReplacedStatus = "Yes"
                Dim Column_Name As String
                Column_Name = GlobalVariable1.REMOVEALPHA(SumCol)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(Column_Name & ":" & Column_Name & "").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Else

            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
