' Builds an index worksheet for the active Excel workbook from a Word/Excel add-in ribbon action.
' First it strips every sheet name down to letters, digits and underscores. Then it adds a new
' sheet, names it, and writes one row per other worksheet: a link or plain name, a type label, and
' used-range row, column and cell counts. Both phases share the Excel application's alert and
' screen-updating flags, which are turned off during the work and restored at the end. The
' progress display opened at the start is closed on both the success and the failure path.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Tools.Ribbon
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Timers
Imports System.Data.SqlClient
Imports System.Transactions
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.ComponentModel.ComponentResourceManager
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Web.Script.Serialization
Imports WINCER_VAR
Imports WINCER_PF
Imports System.Web
Imports T_CAAT.HttpUploader
Imports SELECTPDF
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml.XPath

Partial Public Class GlobalVariable1
    ''' <summary>
    ''' The first Try must finish before the second, because the index hyperlinks are built from the
    ''' sheet names as they stand after renaming.
    ''' </summary>
    Public Shared Sub eCAAT_IndexSheets()
        processThread.Show("Adding Index Sheets...Please Wait")
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim i As Integer
        Dim sheet As String
        Dim PreString As String
        Try
            ' Sheets counts chart sheets as well as worksheets. Renaming does not change the count
            ' or the order, so looping by position stays valid while names change.
            Dim sheetcount As Integer = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Count
            For i = 1 To sheetcount
                sheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(i).Name.ToString
                ' For example, "My Sheet-1" becomes "MySheet1". If the result is empty or matches
                ' another sheet's name, the rename throws. Control then jumps to the Catch, which
                ' skips the remaining sheets, and the second Try still runs.
                PreString = Regex.Replace(sheet, "[^A-Za-z0-9_]", "")

                ' Only visible sheets can be activated. Hidden sheets are renamed without being
                ' activated.
                If Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(sheet).Visible = Excel.XlSheetVisibility.xlSheetVisible Then Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(sheet).Activate()
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(sheet).Name = PreString
                ' A chart sheet has no Cells, so A1 is selected only when the active sheet is a
                ' worksheet.
                If TypeOf Globals.ThisAddIn.Application.ActiveSheet Is Excel.Worksheet Then Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Next

        Catch ex As Exception
            ' A failure here closes the progress display but does not stop the index from being
            ' built.
            EndProgressBar()
        End Try

        Try
            Dim sheet_inc As Long = 1
            ' After the loop the last visible renamed sheet is active, and the index is inserted after it
            ' (second argument of Add).
            Dim my_sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim headSheet As String
            GFName = "Index"
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Worksheets.Add with only the After argument places the new sheet right after the
            ' active one and makes it the active sheet. Later calls to ActiveSheet and
            ' Application.Cells therefore refer to this new sheet.
            Dim sheet_name = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(my_sheetname))
            Try
                ' Any earlier "IndexSheet" is deleted while alerts are still off, so Excel shows
                ' no delete prompt. If no such sheet exists, the error is ignored.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("IndexSheet").delete
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            headSheet = "IndexSheet"
            Try
                ' If this lookup or the rename throws, the sheet is named from GFName and
                ' gReFirstFld instead, giving "Index_" followed by that value.
                Dim vheadSheet As String = ListOfSheetNames(headSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Name = vheadSheet
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = GFName & "_" & gReFirstFld
            End Try

            'header sheetname
            With Globals.ThisAddIn.Application.ActiveSheet
                .Columns(1).ClearContents
                .Cells(1, 1) = "INDEX"
                .Cells(1, 1) = "SheetName"
                .cells(1, 2) = "Type"
                .cells(1, 3) = "No_Rows"
                .cells(1, 4) = "No_Columns"
                .cells(1, 5) = "No_OfCells"
                .Cells(1, 1).font.bold = True
                .Cells(1, 2).font.bold = True
                .Cells(1, 3).font.bold = True
                .Cells(1, 4).font.bold = True
                .Cells(1, 5).font.bold = True
                .Cells(1, 1).font.Color = RGB(240, 30, 40)
                .Cells(1, 2).font.Color = RGB(240, 30, 40)
                .Cells(1, 3).font.Color = RGB(240, 30, 40)
                .Cells(1, 4).font.Color = RGB(240, 30, 40)
                .Cells(1, 5).font.Color = RGB(240, 30, 40)
                ' Each header cell also becomes a workbook-level defined name matching its
                ' caption.
                .Cells(1, 1).Name = "SheetName"
                .cells(1, 2).Name = "Type"
                .cells(1, 3).Name = "No_Rows"
                .cells(1, 4).Name = "No_Columns"
                .cells(1, 5).Name = "No_OfCells"
            End With

            Dim wb As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
            ' Row 1 holds the headers, so each sheet is written to row rowIndex + 1, starting at
            ' row 2.
            Dim rowIndex As Integer = 1
            For Each ws As Object In wb.Worksheets
                ' The index sheet itself is skipped by comparing each name with the active sheet's
                ' name.
                If ws.Name <> Globals.ThisAddIn.Application.ActiveSheet.Name Then
                    Dim sheetname As String = ws.Name
                    ' Hidden and very hidden sheets get only their name as text, with no
                    ' hyperlink, because a jump to them could not display them.
                    If ws.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden Then
                        Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1).value = sheetname
                        Globals.ThisAddIn.Application.Cells(rowIndex + 1, 2).value = "Hidden Sheet"

                    ElseIf ws.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVeryHidden Then
                        Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1).value = sheetname
                        Globals.ThisAddIn.Application.Cells(rowIndex + 1, 2).value = "Very Hidden Sheet"

                    ElseIf ws.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetVisible Then
                        ' A sheet reference containing a space must be wrapped in single quotes.
                        ' For example, the link target becomes 'My Sheet'!A1.
                        If sheetname.Contains(" ") = True Then
                            Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1).Hyperlinks.Add(Anchor:=Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1), Address:="", SubAddress:="'" & sheetname & "'!A1", TextToDisplay:=sheetname)
                        ElseIf sheetname.Contains("@") = True Or sheetname.Contains("!") = True Or sheetname.Contains("#") = True Or sheetname.Contains("$") = True Or sheetname.Contains("%") = True Or sheetname.Contains("^") = True Or sheetname.Contains("&") = True Or sheetname.Contains("*") = True Or sheetname.Contains("`") = True Or sheetname.Contains("-") = True Then
                            Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1).Hyperlinks.Add(Anchor:=Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1), Address:="", SubAddress:="'" & sheetname & "'!A1", TextToDisplay:="'" & sheetname & "")
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1).Hyperlinks.Add(Anchor:=Globals.ThisAddIn.Application.ActiveSheet.cells(rowIndex + 1, 1), Address:="", SubAddress:=sheetname & "!A1", TextToDisplay:=sheetname)
                        End If
                        ' The type label is chosen by the first matching substring, so a name
                        ' containing both "Mst_" and "Vch_" is labelled Masters.
                        Try
                            If sheetname.Contains("Mst_") Then
                                Globals.ThisAddIn.Application.Cells(rowIndex + 1, 2).value = "Masters"
                            ElseIf sheetname.Contains("Vch_") Then
                                Globals.ThisAddIn.Application.Cells(rowIndex + 1, 2).value = "Vouchers"
                            ElseIf sheetname.Contains("Led_") Then
                                Globals.ThisAddIn.Application.Cells(rowIndex + 1, 2).value = "Ledgers"
                            Else
                                Globals.ThisAddIn.Application.Cells(rowIndex + 1, 2).value = "Sheet"
                            End If

                        Catch ex As Exception

                        End Try
                    End If
                    Globals.ThisAddIn.Application.Cells(rowIndex + 1, 3).value = Globals.ThisAddIn.Application.Worksheets(sheetname).UsedRange.Rows.count
                    Globals.ThisAddIn.Application.Cells(rowIndex + 1, 4).value = Globals.ThisAddIn.Application.Worksheets(sheetname).UsedRange.Columns.count
                    Globals.ThisAddIn.Application.Cells(rowIndex + 1, 5).value = Globals.ThisAddIn.Application.Cells(rowIndex + 1, 3).value * Globals.ThisAddIn.Application.Cells(rowIndex + 1, 4).value
                    ' After this increment, rowIndex equals the row just written. For example, the
                    ' first sheet goes to row 2, rowIndex becomes 2, and the font change below
                    ' applies to A2.
                    rowIndex = rowIndex + 1
                    Try
                        ' The colour branches repeat the same substring order as the type label.
                        ' Mst_ and Led_ names get a darkened accent theme colour, and all other
                        ' names get a fixed colour.
                        If sheetname.Contains("Mst_") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowIndex & "").Select()
                            With Globals.ThisAddIn.Application.Selection.Font
                                .ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent6
                                .TintAndShade = -0.249977111117893
                            End With
                        ElseIf sheetname.Contains("Vch_") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowIndex & "").Select()
                            With Globals.ThisAddIn.Application.Selection.Font
                                .Color = -4165632
                                .TintAndShade = 0
                            End With
                        ElseIf sheetname.Contains("Led_") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowIndex & "").Select()
                            With Globals.ThisAddIn.Application.Selection.Font
                                .ThemeColor = Microsoft.Office.Interop.Excel.XlThemeColor.xlThemeColorAccent6
                                .TintAndShade = -0.249977111117893
                            End With
                        Else

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rowIndex & "").Select()
                            With Globals.ThisAddIn.Application.Selection.Font
                                .Color = -4165632
                                .TintAndShade = 0
                            End With
                        End If
                    Catch ex As Exception

                    End Try


                End If
            Next
            ' The formatting calls run on the index sheet, which is still active.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.Columns.WrapText = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            ' Moving the index before the first worksheet puts it at the front of the tabs.
            Globals.ThisAddIn.Application.ActiveSheet.Move(before:=Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1))
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' This menu refresh runs only when the index was built without an exception.
            EnableDisableMenuAfterExcelView()
        Catch ex As Exception
            ' On failure, the exception message is shown to the user and the partly built index
            ' sheet is left in place.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' These lines run on both paths, so alerts and screen updating are always switched back on
        ' before the progress display closes.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        EndProgressBar()
    End Sub
End Class
