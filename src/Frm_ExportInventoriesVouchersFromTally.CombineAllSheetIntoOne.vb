' Merges the worksheets the user picked into one new sheet, and drives the option buttons and tab
' of this form. CombineAllSheetIntoOne adds a sheet after the active one and stacks each picked
' sheet's used range from column B onward, keeping the first sheet's header only once. It tags
' each block with its source sheet name in column A, fills those tags down, formats and highlights
' them, and then deletes the source sheets. Ary_SelectedWorkSheetNames must already hold the sheet
' names, and Ary_SelectedCells is shared scratch state that each run rebuilds. The option-button
' handlers show or hide the period and filter groups, and the category options open a modal
' category picker before stock items load.
Imports Microsoft.Office.Interop
Imports System.Web.Script.Serialization
Imports System.IO.Directory
Imports System.Text.RegularExpressions
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Tools.Ribbon
Imports System
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Office.Interop.Excel
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualBasic
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every Excel step works through Selection, ActiveSheet or ActiveCell, so the order of the
    ''' Select calls decides which sheet and range each action touches. The outer Try swallows any
    ''' failure, so EndProgressBar still runs after it.
    ''' </summary>
    Private Sub CombineAllSheetIntoOne()
        GlobalVariable1.STartProgressBar()
        ' Holds the column A cell where each source block starts; clearing it keeps highlights
        ' from an earlier run from being applied again.
        Ary_SelectedCells.Clear()
        Try
            Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            ' Worksheets.Add with only the After argument puts the new sheet right after the
            ' active one and makes it active, and the rename below depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(SheetName))

            Dim Str_StockItm As String = "InvTrans_StockItem"
            ' The combined sheet's name comes from GlobalVariable1.ListOfSheetNames under this
            ' key, and the same name is used to return to the sheet after each copy.
            Dim FirstSheetName As String = GlobalVariable1.ListOfSheetNames(Str_StockItm)
            Globals.ThisAddIn.Application.ActiveSheet.Name = FirstSheetName

            Globals.ThisAddIn.Application.Range("A1").Select()
            ' This is the header for column A; each source sheet's data lands from column B, which
            ' leaves this column free for the source name.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "WorkSheetName"

            ' Holds the last used row of the combined sheet so far; it is 0 before the first
            ' paste, so the first block starts at row 1.
            Dim intCount As Integer = 0
            For index As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                Dim Name As String = Ary_SelectedWorkSheetNames.Item(index).ToString
                ' Dollar signs are removed before the name is used to find the sheet and to tag
                ' the rows.
                Name = Name.Replace("$", "")

                Globals.ThisAddIn.Application.Sheets(Name).Select()
                Dim UsedRange As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                ' The address looks like "$A$1:$K$40", so ary(1) becomes "K40". A single-cell used
                ' range has no colon, so its address is doubled to give the same form.
                If Not UsedRange.Contains(":") Then UsedRange &= ":" & UsedRange
                Dim ary As String() = UsedRange.Split(":")
                ary(1) = ary(1).Replace("$", "")

                ' Only the first sheet is copied from row 1, so the header appears once at the
                ' top; later sheets start at row 2 and are appended below it.
                If index = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:" & ary(1) & "").Select()
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ary(1) & "").Select()
                End If
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.Sheets(FirstSheetName).Select()
                ' Pastes into column B one row below the last used row. Example: a first sheet
                ' using A1:K10 lands in B1:L10 and leaves intCount at 10, and a second sheet using
                ' A1:K6 copies A2:K6 into B11:L15.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B" & intCount + 1 & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ' The source name goes on the first data row of the block: row 2 for the first
                ' sheet, because row 1 is the header, and otherwise the row where the paste began.
                ' The address is saved so the cell can be highlighted later.
                If index = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & intCount + 2 & "").Select()
                    Ary_SelectedCells.Add("A" & intCount + 2 & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A" & intCount + 1 & "").Select()
                    Ary_SelectedCells.Add("A" & intCount + 1 & "")
                End If

                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = Name

                ' Read after both the paste and the name write; A1 is filled, so the used range
                ' starts at row 1 and its row count equals the last used row.
                intCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    ' Goes back to the source sheet and selects A1 there; any failure is ignored.
                    Globals.ThisAddIn.Application.Sheets(Name).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception

                End Try
            Next

            Try
                Dim ssText As String = Nothing
                Dim RowPos1 As String = Nothing
                Dim Rowstr1 As Integer = 1
                Dim RowEnd1 As Integer = intCount
                Dim LastRowPos1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                ssText = "WorkSheetName"
                RowPos1 = Regex.Replace(ssText, "[^A-Za-z0-9_]", "")

                Globals.ThisAddIn.Application.Worksheets((FirstSheetName)).Select()
                ' Column A from row 3 to the last row, because row 1 is the header and row 2
                ' already holds the first sheet's name.
                Dim Rtext As Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, Rowstr1), Globals.ThisAddIn.Application.Cells(RowEnd1, Rowstr1))
                Rtext.Select()
                Dim Str_NumberFormat As String = Nothing
                ' Selecting Rtext makes A3 the active cell, so its number format is captured here
                ' and applied to the filled cells later.
                Str_NumberFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                Dim val As String = Nothing
                Try
                    ' Cells whose value reads as an empty string are cleared of both contents and
                    ' formats, so the blank tests below find them.
                    For Each r As Range In Rtext
                        val = r.Value
                        If val = "" Then
                            r.Clear()
                        End If
                    Next
                Catch ex As Exception
                End Try
                Dim Row_EndNo As Integer = 1
                Rtext.Select()
                Try
                    For Each r As Range In Rtext
                        val = r.Value
                        If val = "" Then

                            ' An address such as $A$5 splits on the dollar sign into an empty
                            ' string, A and 5, so item 2 is the row number. If no cell in the
                            ' range is empty, Row_EndNo stays 1.
                            Row_EndNo = Split(r.Address(), "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.Worksheets((FirstSheetName)).Select()
                ' The range runs from the first empty tag cell down to the last row.
                Dim Rtext2 As Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(Row_EndNo, Rowstr1), Globals.ThisAddIn.Application.Cells(RowEnd1, Rowstr1))
                Rtext2.Select()

                Try
                    ' Each blank cell gets a formula pointing at the cell above it, which copies
                    ' each block's name down to the next name. Example: with Sheet1 in A2 and
                    ' Sheet2 in A11 in 15 rows, A3:A10 become Sheet1 and A12:A15 become Sheet2.
                    ' SpecialCells raises an error when there are no blanks, and the Catch absorbs
                    ' it.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                    ' Writing the values back over themselves turns the fill-down formulas into
                    ' fixed text.
                    Rtext2.Value = Rtext2.Value
                    Globals.ThisAddIn.Application.Selection.NumberFormat = Str_NumberFormat
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                Catch ex As Exception
                End Try

            Catch ex As Exception
            End Try

            Try
                ' Column A below the header takes B2's formats, and A1 then takes B1's header
                ' format.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & intCount & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Try
                ' Each block's first tag cell gets a light accent fill, so it marks where each
                ' source sheet begins.
                For index As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim str_cells As String = Ary_SelectedCells.Item(index).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range("" & str_cells & "").Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlSolid
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception
            End Try

            Try
                ' Read again after the fill, so the alignment covers every tagged row.
                Dim int_lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & int_lastRow & "").Select()
                ' Format the text to the left of each cell.
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .VerticalAlignment = Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.CutCopyMode = False

            ' Column widths are fitted only after all content and formats are in place.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Try
                ' With alerts off, Excel deletes each source sheet without asking for
                ' confirmation; the combined sheet is then selected again.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                For index As Integer = 0 To Ary_SelectedWorkSheetNames.Count - 1
                    Dim name As String = Ary_SelectedWorkSheetNames.Item(index).ToString.Replace("$", "")
                    Globals.ThisAddIn.Application.Sheets(name).Delete
                Next
                Globals.ThisAddIn.Application.Sheets(FirstSheetName).Select()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' This line is reached even after an error, because every step catches its own exceptions.
        GlobalVariable1.EndProgressBar()
    End Sub

    Private Sub Rb_EM_ActiveYr_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_ActiveYr.CheckedChanged
        ' Only the button that becomes checked acts; the event raised on the button that loses its
        ' check does nothing here.
        If Rb_EM_ActiveYr.Checked = True Then
            Grp_EM_Period.Visible = False
        End If
    End Sub

    Private Sub Rb_EM_CustomYr_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_CustomYr.CheckedChanged
        If Rb_EM_CustomYr.Checked = True Then
            ' The year's start and end are loaded before the period group becomes visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()

            Grp_EM_Period.Visible = True
        End If
    End Sub

    Private Sub Rb_EM_Category_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_EM_Category.CheckedChanged
        ' Only the category group stays visible. The category picker is shown modally, and no
        ' stock items load when it leaves GlobalVariable1.Close_LoadingBox set to Close. The
        ' progress bar is ended in either case.
        If Rb_EM_Category.Checked = True Then
            Grp_EM_Category.Visible = True
            Grp_EM_Group.Visible = False
            Grp_EM_Parent.Visible = False
            Grp_EM_Containing.Visible = False
            Grp_EM_StockItem.Visible = False

            Using obj As New Frm_InventoryTransaction_Category
                obj.ShowDialog()
            End Using
            If GlobalVariable1.Close_LoadingBox <> "Close" Then
                Load_StockItem_UnderCategory_EM()
            End If
            GlobalVariable1.EndProgressBar()

        End If
    End Sub

    Private Sub Rb_Inv_ActiveFinYr_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_ActiveFinYr_New.CheckedChanged
        ' As Rb_EM_ActiveYr on the monthly tab: only the newly checked button acts.
        If Rb_Inv_ActiveFinYr_New.Checked = True Then
            Grp_CustomYr_New.Visible = False
        End If
    End Sub

    Private Sub Rb_Inv_CustomYr_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_CustomYr_New.CheckedChanged
        If Rb_Inv_CustomYr_New.Checked = True Then
            ' The active financial year bounds are loaded before the period group is shown.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomYr_New.Visible = True
        End If
    End Sub

    Private Sub Rb_Inv_Category_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_Category_New.CheckedChanged
        ' Follows the same steps as Rb_EM_Category on the monthly tab, but uses this tab's groups
        ' and Load_StockItem_UnderCategory.
        If Rb_Inv_Category_New.Checked = True Then
            Grp_inv_Category_New.Visible = True
            Grp_Inv_Group_New.Visible = False
            Grp_Inv_Parent_New.Visible = False
            Grp_Inv_Contains_New.Visible = False
            Grp_Inv_StockItem_New.Visible = False
            Using obj As New Frm_InventoryTransaction_Category
                obj.ShowDialog()
            End Using
            If GlobalVariable1.Close_LoadingBox <> "Close" Then
                Load_StockItem_UnderCategory()
            End If
            GlobalVariable1.EndProgressBar()
        End If
    End Sub

    Private Sub Frm_ExportInventoriesVouchersFromTally_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The tip form keeps a tip under this key for the inventory transactions screen.
        QuickTip = "Inventory - Transactions"
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' As in the register forms: the monthly tab starts from the company's active financial
        ' year. Its ledger lists load when a ledger option is picked (LoadValidLedger1).
        If TabControl1.SelectedTab IsNot Nothing AndAlso TabControl1.SelectedTab.Name = "Monthly" Then
            ' EndProgressBar is still reached when loading the year fails, because the Try catches
            ' the error.
            STartProgressBar()
            Try
                GettingActiveFinYearStart()
                ' Txt_FinYear shows Mon_Year as it stands after GettingActiveFinYearStart has run.
                Txt_FinYear.Text = Mon_Year
            Catch ex As Exception
            End Try
            EndProgressBar()
        End If
    End Sub

End Class
