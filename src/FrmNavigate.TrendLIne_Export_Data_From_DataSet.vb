' Copies the first table of a DataSet onto a new Excel worksheet and then formats that sheet. The
' table is bound to a WinForms DataGridView, copied to the clipboard as text and pasted into the
' sheet. The global GFName picks the new sheet's name through ListOfSheetNames, and it also
' decides how an empty table is reported in TL_ExtractValue. Column value types read from the grid
' set tags, and those tags later right-align numeric and date columns. TrendLineStatus decides
' whether screen updating is turned back on and a success message is shown.
Imports System.Drawing.Printing
Imports Microsoft.Win32.TaskScheduler

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    Public Sub TrendLIne_Export_Data_From_DataSet(ByVal DrillDataSet1 As DataSet)
        Try
            ' k% declares k as an Integer. It holds the row count of the first table only; any
            ' other tables in the DataSet are ignored.
            Dim k%
            Dim Str As String = Nothing
            k = 0
            k = DrillDataSet1.Tables(0).Rows.Count
            ' With no rows, nothing is written to Excel. For CompareFiles the method exits without
            ' touching the progress bar or TL_ExtractValue. Every other GFName ends the progress
            ' bar and reports "Empty".
            If k < 1 Then
                If GFName = "CompareFiles" Then
                Else
                    EndProgressBar()
                    TL_ExtractValue = "Empty"
                End If
                Exit Sub
            End If
            ' From here on a non-empty table is being exported, so TL_ExtractValue changes from
            ' "Empty" to this marker. The outer Catch sets it back to "Empty" if a later step
            ' throws.
            TL_ExtractValue = "KA_Empty"

            ' Each branch builds a base sheet name and passes it to ListOfSheetNames, which
            ' returns the name actually used. A failed call is swallowed and leaves Str as
            ' Nothing. An unlisted GFName also leaves Str as Nothing, so the later rename attempt
            ' fails silently and the sheet keeps Excel's default name.
            If GFName = "Outliers" Then
                Dim New_sheet As String = "ExtractedData_Outliers"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "RSF" Then
                Dim New_sheet As String = "ExtractedData_RSF"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "MVF" Then
                Dim New_sheet As String = "ExtractedData_MVF"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "Classify" Then
                Dim New_sheet As String = "ExtractedData_Classify"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "MIS" Then
                Dim New_sheet As String = "ExtractedData_MIS"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "Aging" Then
                Dim New_sheet As String = "ExtractedData_Aging"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "Pareto Analysis" Then
                ' The Pareto and ABC variants take the sheet suffix from cDs, not from the
                ' DrillDataSet1 parameter. Their sheet name therefore follows whichever table cDs
                ' currently holds.
                Dim New_sheet As String = "ExtractedData_" & cDs.Tables(0).TableName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "Pareto Analysis Two" Then
                Dim New_sheet As String = "ExtractedData_" & cDs.Tables(0).TableName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "ABC Analysis Sum" Then
                Dim New_sheet As String = "ExtractedData_" & cDs.Tables(0).TableName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "ABC Analysis" Then
                Dim New_sheet As String = "ExtractedData_" & cDs.Tables(0).TableName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "ABCD Analysis Two" Then
                Dim New_sheet As String = "ExtractedData_" & cDs.Tables(0).TableName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "ABCD Analysis Single" Then
                Dim New_sheet As String = "ExtractedData_" & cDs.Tables(0).TableName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "TopLastRecord" Then
                Dim New_sheet As String = "ExtractedData_" & GFName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch
                End Try
            ElseIf GFName = "SNumeric" Then
                Dim New_sheet As String = "ExtractedData_" & GFName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch ex As Exception
                End Try
            ElseIf GFName = "SCharacter" Then
                Dim New_sheet As String = "ExtractedData_" & GFName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch ex As Exception
                End Try
            ElseIf GFName = "SDate" Then
                Dim New_sheet As String = "ExtractedData_" & GFName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch ex As Exception
                End Try
            ElseIf GFName = "Aging_TwoFld" Then
                Dim New_sheet As String = "ExtractedData_" & GFName
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch ex As Exception
                End Try
            ElseIf GFName = "TrendLine" Then
                Dim New_sheet As String = "Extracted_Range"
                Try
                    Str = ListOfSheetNames(New_sheet)
                Catch ex As Exception
                End Try
            End If
            ' Screen updating is turned off before the sheet is built, which hides the
            ' intermediate selections and pastes.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            StartPrB()
            Try
                '---Creating Sheet here
                DataGridView1.DataSource = DrillDataSet1.Tables(0).DefaultView
                Dim j As Integer
                Dim IntegerTagColumns As New ArrayList
                Try
                    ' The loop variable is typed as DataGridViewColumn, so every column type,
                    ' including check box columns, gets a tag before DateSettings is called.
                    For Each dataColumn As DataGridViewColumn In DataGridView1.Columns
                        ' Columns are tagged S for text-like types, c for numeric types and D for
                        ' date or time types. A column whose ValueType full name matches no case
                        ' keeps no tag. A column with a Nothing ValueType throws here, and the
                        ' Catch below then skips the rest of the tagging loop and the DateSettings
                        ' call.
                        Select Case dataColumn.ValueType.FullName
                            Case "S", "System.String", "System.Boolean", "System.Byte", "System.Char"
                                dataColumn.Tag = "S"
                            Case "N", "c", "System.Decimal", "System.Double", "System.Int16", "System.Int32", "System.Int64",
                                "System.SByte", "System.Single", "System.UInt16", "System.UInt32", "System.UInt64"
                                dataColumn.Tag = "c"
                            Case "D", "System.DateTime", "System.TimeSpan"
                                dataColumn.Tag = "D"
                        End Select
                    Next
                    DateSettings("dd' 'MMM' 'yyyy")

                Catch ex As Exception

                End Try
                Try
                    ' The new sheet is inserted after the sheet named by AVSheet. If that fails,
                    ' Worksheets.Add with no arguments inserts it before the active sheet instead.
                    ' Either way the new sheet becomes the active sheet, which every later
                    ' ActiveSheet call relies on.
                    objExcel.ActiveWorkbook.Worksheets.Add(After:=objWorkBook.Sheets(AVSheet))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add()
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = Str
                Catch
                End Try

                ' Headers go in row 1, with Excel's 1-based column j+1 matching grid column j. A
                ' "%" in a header becomes "PerCentageOf", so "Growth %" is written as "Growth
                ' PerCentageOf".
                For j = 0 To DataGridView1.Columns.Count - 1         'Setting Column headers in Excel
                    If DataGridView1.Columns.Item(j).HeaderText.ToString().Contains("%") Then
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DataGridView1.Columns.Item(j).HeaderText.ToString().Replace("%", "PerCentageOf")
                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DataGridView1.Columns.Item(j).HeaderText.ToString()
                    End If
                Next
                Try
                    For Each gridColumn As DataGridViewColumn In DataGridView1.Columns
                        ' The indexes of columns tagged N, c or D are collected here for the right
                        ' alignment applied near the end.
                        If gridColumn.Tag = "N" Or gridColumn.Tag = "c" Or gridColumn.Tag = "D" Then
                            IntegerTagColumns.Add(gridColumn.Index)
                        End If
                    Next
                Catch ex As Exception
                End Try
                ' Creating and Selecting formatted table and Copy after putting into clipboard.
                Dim item As Object, cell As Object
                item = Globals.ThisAddIn.Application.ActiveSheet
                cell = System.Reflection.Missing.Value
                Dim selection As Object = item
                With selection
                    ' Passing Missing as the second Range argument makes this the single cell A1,
                    ' so only row 1 is set to bold.
                    .Range("A1", cell).EntireRow.Font.Bold = True
                End With

                ' Header text is left out of the clipboard copy because row 1 already holds the
                ' headers. The pasted data therefore starts at A2.
                DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DataGridView1.SelectAll()
                Dim dataObj As DataObject = DataGridView1.GetClipboardContent()
                Dim s As String
                ' The grid's content is taken as tab-separated Unicode text and put back on the
                ' clipboard as plain text. Excel splits that text into cells when it pastes.
                s = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                System.Windows.Forms.Clipboard.SetText(s, TextDataFormat.UnicodeText)
                With selection
                    ' The target range spans rows 2 to RowCount+1. With 10 grid rows, the range
                    ' ends at row 11, in the column letter that ConvertToLetter returns for the
                    ' column count.
                    .Range("A2:" & ConvertToLetter(DataGridView1.ColumnCount) & DataGridView1.RowCount + 1, cell).Select()
                End With
                selection.Paste()

                ' The clipboard is cleared so the exported text does not stay there after the
                ' paste.
                System.Windows.Forms.Clipboard.Clear()

                ' Clean up local variables.
                selection = Nothing
                releaseObject1(item)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Top and left alignment are applied to the whole used range first. The row 1
                ' settings below then override it for the header row only.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' AutoFit runs again here because the header row has just been re-formatted with
                ' bold and centring.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    For indexCounter As Integer = 0 To IntegerTagColumns.Count - 1
                        ' Grid indexes are 0-based and Excel columns are 1-based, so index 2
                        ' right-aligns Excel column 3. Any failure stops the loop, and the columns
                        ' not yet reached stay left-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.columns(IntegerTagColumns.Item(indexCounter) + 1).select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Next
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try

                EndPrb()
                ' When TrendLineStatus is set, screen updating stays off and no message is shown.
                ' Otherwise it is restored and the user sees a confirmation.
                If TrendLineStatus Then
                    Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                Else
                    Globals.ThisAddIn.Application.Cursor = Microsoft.Office.Interop.Excel.XlMousePointer.xlDefault
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    System.Windows.Forms.MessageBox.Show("Successfully Extracted the selected records.", "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
                End If
            Catch ex As Exception
                ' A failure while building the sheet ends the progress bar, turns screen updating
                ' back on and shows the exception text. TL_ExtractValue stays "KA_Empty" in this
                ' case.
                EndPrb()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk)
            End Try
            ' EndPrb is called here once the inner block finishes, whether it succeeded or failed.
            ' It has already run inside that block on both paths.
            EndPrb()
        Catch ex As Exception
            ' Errors outside the inner block are reported only through TL_ExtractValue, with no
            ' message to the user. One example is a DataSet that has no tables.
            TL_ExtractValue = "Empty"
        End Try
    End Sub
End Class
