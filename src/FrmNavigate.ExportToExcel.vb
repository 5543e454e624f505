' Exports a finished analysis result into a new worksheet of the active Excel workbook, formatted
' according to the analysis named by GFName. For a fixed set of analyses DataGridView1 is first
' rebound to cDs.Tables(0). A new sheet is then added, becomes the active sheet and is renamed
' from a per-analysis base name run through ListOfSheetNames, with the applied name recorded in
' AryClassifyFld and AryClassifyDel. Headers come from the DataTable's columns and the body from
' the grid, written cell by cell and then pasted from clipboard text. Formatting passes driven by
' header text follow, then the form closes and EnableDisableMenuAfterExcelView runs.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Threading
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.ExtensionMethods


Partial Public Class FrmNavigate
    Inherits Form

    ''' <summary>
    ''' Depends on shared state set before the call. GFName picks every branch, and cDs.Tables(0)
    ''' supplies the header row even when the grid was filled elsewhere. ShtName, List_To_Delete,
    ''' MultipleClassifyShtName, TrendLineStatus, OnlyPercentage and OnlyCount steer naming and
    ''' formatting. Header column m+1 comes from the DataTable while body column k+1 comes from the
    ''' grid, so both must list the same columns in the same order. An active workbook must exist,
    ''' because the sheet is added to ActiveWorkbook without a check.
    ''' </summary>
    Public Sub ExportToExcel()
        ' Prompts and redraws are turned off for the many Select, write and column-delete calls
        ' below; no path in this method turns either back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Any exception from NumericSettings is swallowed, so the export continues whether or
            ' not that call succeeded.
            NumericSettings(2, False)
        Catch ex As Exception

        End Try
        ' Only for these GFName values is the grid rebound to cDs.Tables(0); for every other
        ' analysis, such as GSTRMatching or Quick Join, whatever rows DataGridView1 already shows
        ' are what get exported.
        If GFName = "JoinAndCompute2Files" Or GFName = "JoinAndComputeMultipleFiles" Or GFName = "TrendLine" Or GFName = "Aging_TwoFld" Or GFName = "SDate" Or GFName = "SCharacter" Or GFName = "SNumeric" Or GFName = "TopLastRecord" Or GFName = "ABCD Analysis Two" Or GFName = "ABCD Analysis Single" Or GFName = "ABC Analysis Sum" Or GFName = "ABC Analysis" Or GFName = "Pareto Analysis Two" Or GFName = "Pareto Analysis" Or GFName = "Aging" Or GFName = "MIS" Or GFName = "Classify" Or GFName = "Outliers" Or GFName = "MVF" Or GFName = "RSF" Or GFName = "CharacterAnalysis" Or GFName = "ExceptionReport" Or GFName = "NumberAnalysis" Or GFName = "FindAllFromFields" Or GFName = "SmartSearchByRows" Or GFName = "ValidateDate" Or GFName = "Extract Email ID" Or GFName = "Validate Email ID" Or GFName = "Validate Domain" Then
            ' An empty table leaves the grid's current binding as it was, so the RowCount check
            ' below decides whether anything is exported.
            If cDs.Tables(0).Rows.Count <> 0 Then
                DataGridView1.DoubleBuffered(True)
                Try
                    DataGridView1.DataSource = cDs.Tables(0).DefaultView
                Catch ex As Exception
                    ' If the first bind throws, each column the grid currently holds gets
                    ' FillWeight 1 and the bind is retried. DataGridView rejects a total fill
                    ' weight above 65535, so at the default 100 per column, 700 columns would
                    ' total 70000, while at 1 they total 700. A failure of the retry is not caught
                    ' here and leaves the method.
                    For Each col In DataGridView1.Columns
                        col.fillweight = 1
                    Next
                    DataGridView1.DataSource = cDs.Tables(0).DefaultView
                End Try
            End If
        End If
        ' m and k are reused: m indexes columns in the header loop and rows in the body loop,
        ' while k indexes grid columns in the body loop and entries of Ary in the styling loop.
        Dim m As Integer
        Dim k As Integer
        ' With no rows nothing is added to the workbook; TrendLine returns silently and any other
        ' analysis shows a message. In both cases the form stays open, because Me.Close and the
        ' menu update sit only in the Else branch.
        If DataGridView1.RowCount = 0 Then
            If GFName = "TrendLine" Then
                Exit Sub
            End If
            MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Worksheets.Add activates the sheet it creates, so every later ActiveSheet reference
            ' in this method targets the new sheet. GSTRMatching output goes after the last sheet;
            ' every other analysis is inserted directly after the sheet that was active.
            If GFName = "GSTRMatching" Then
                Dim Book As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets _
                      .Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.Sheets.Count))
            Else
                Dim Book As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets _
                      .Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            End If
            ' Each branch below follows one pattern: build a base name, pass it through
            ' ListOfSheetNames, rename the active sheet to the returned name, then add that name
            ' to AryClassifyFld and AryClassifyDel. Because the Add calls come after the rename, a
            ' name is recorded only once it has been applied. Any failure leaves the sheet with
            ' Excel's default name and the export carries on.
            Try
                If GFName = "ValidateDate" Then
                    ' ValidateDate takes its base name from gReIncrVal rather than from a fixed
                    ' string.
                    Dim ExtractName As String = gReIncrVal
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "CharacterAnalysis" Then
                    Dim ExtractName As String = "CharAnalysis_Sampling"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "ExceptionReport" Then
                    Dim ExtractName As String = "Exceptions_Sampling"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "NumberAnalysis" Then
                    Dim ExtractName As String = "NumAnalysis_Sampling"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "FindAllFromFields" Then
                    Dim ExtractName As String = "FindAllFromFields_Sampling"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "SmartSearchByRows" Then
                    Dim ExtractName As String = "SmartSearchByRows_Sampling"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "Outliers" Then
                    ' Outliers chooses its base name from TrendLineStatus: True gives
                    ' ExtractedData_Outliers, otherwise Outliers_Details.
                    If TrendLineStatus = True Then
                        Dim ExtractName As String = "ExtractedData_Outliers"
                        Try
                            Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                            AryClassifyFld.Add(GNameofExtract)
                            AryClassifyDel.Add(GNameofExtract)
                        Catch
                        End Try
                    Else
                        Dim Extractname As String = "Outliers_Details"
                        Try
                            Dim GNameofExtract As String = ListOfSheetNames(Extractname)
                            Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                            AryClassifyFld.Add(GNameofExtract)
                            AryClassifyDel.Add(GNameofExtract)
                        Catch
                        End Try
                    End If
                ElseIf GFName = "RSF" Then
                    Dim ExtractName As String = "ExtractedData_RSF"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "MVF" Then
                    Dim ExtractName As String = "ExtractedData_MVF"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "Classify" Then
                    ' The Classify base name appends MultipleClassifyShtName, so a value of Region
                    ' gives Ext_Classify_Region before ListOfSheetNames is applied.
                    Dim ExtractName As String = "Ext_Classify_" & MultipleClassifyShtName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try

                ElseIf GFName = "MIS" Then
                    Dim ExtractName As String = "ExtractedData_MIS"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "Aging" Then
                    Dim ExtractName As String = "ExtractedData_Aging"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "Pareto Analysis" Then
                    ' The Pareto, ABC and ABCD branches build the name from the result table's own
                    ' TableName, so a table named Sales yields ExtractedData_Sales.
                    Dim ExtractName As String = "ExtractedData_" & cDs.Tables(0).TableName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "Pareto Analysis Two" Then
                    Dim ExtractName As String = "ExtractedData_" & cDs.Tables(0).TableName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try

                ElseIf GFName = "ABC Analysis Sum" Then
                    Dim ExtractName As String = "ExtractedData_" & cDs.Tables(0).TableName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "ABC Analysis" Then
                    Dim ExtractName As String = "ExtractedData_" & cDs.Tables(0).TableName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "ABCD Analysis Two" Then
                    Dim ExtractName As String = "ExtractedData_" & cDs.Tables(0).TableName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try

                ElseIf GFName = "ABCD Analysis Single" Then
                    Dim ExtractName As String = "ExtractedData_" & cDs.Tables(0).TableName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try

                ElseIf GFName = "TopLastRecord" Then
                    ' TopLastRecord, SNumeric, SCharacter, SDate and Aging_TwoFld append GFName
                    ' itself, so SNumeric yields ExtractedData_SNumeric.
                    Dim ExtractName As String = "ExtractedData_" & GFName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                ElseIf GFName = "SNumeric" Then
                    Dim ExtractName As String = "ExtractedData_" & GFName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "SCharacter" Then
                    Dim ExtractName As String = "ExtractedData_" & GFName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "SDate" Then
                    Dim ExtractName As String = "ExtractedData_" & GFName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try

                ElseIf GFName = "Aging_TwoFld" Then
                    Dim ExtractName As String = "ExtractedData_" & GFName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try

                ElseIf GFName = "TrendLine" Then
                    ' TrendLine uses the fixed base name Extracted_Range.
                    Dim ExtractName As String = "Extracted_Range"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "ValidateDate" Then
                    Dim ExtractName As String = "ValidateDate"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "ValidateTotals" Then
                    Dim ExtractName As String = "ValidateTotals"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "ValidateDuplicates" Then
                    Dim ExtractName As String = "ValidateDuplicates"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "SplitColumn" Then
                    Dim ExtractName As String = "SplitColumn"
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch ex As Exception
                    End Try
                ElseIf GFName = "ListToDelete" Then
                    ' List_To_Delete selects the base name; for any value other than List_Delete
                    ' or List_Find, ExtractName stays Nothing and is passed to ListOfSheetNames as
                    ' it is. This branch has no inner Try, so a failure is caught only by the
                    ' outer handler.
                    Dim ExtractName As String = Nothing
                    If List_To_Delete = "List_Delete" Then
                        ExtractName = "List_After_Deletion"
                    ElseIf List_To_Delete = "List_Find" Then
                        ExtractName = "List_Deleted"
                    End If
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "GSTRMatching" Then
                    Dim ExtractName As String = Nothing
                    ' This branch and the ones after it take the base name from ShtName. With no
                    ' inner Try, a failing rename jumps to the outer handler and skips both list
                    ' adds.
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "Quick Join" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "CompareNColumn" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                    ' CompareNColumn also publishes the applied sheet name in the shared
                    ' CompareNColumn_Sts, as JoinSheets and 3_WayMatching_Sec do below.
                    CompareNColumn_Sts = GNameofExtract
                ElseIf GFName = "JoinSheets" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    CompareNColumn_Sts = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "3_WayMatching_Sec" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    CompareNColumn_Sts = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "3_WayMatching_Thd" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    ' 3_WayMatching_Thd stores its applied name in CompareNColumn_SecSheetName
                    ' rather than CompareNColumn_Sts.
                    CompareNColumn_SecSheetName = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "CompareNColumn_Multiple_Sec" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    CompareNColumn_SecSheetName = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "CompareNColumn_Multiple_Thd" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    CompareNColumn_SecSheetName = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "CompareNColumn_Multiple_Sec" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    CompareNColumn_Sts = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "CompareNColumn_Multiple_Thd" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    CompareNColumn_SecSheetName = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "CompareNColumn_Multiple_Fourth" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    ' CompareNColumn_Multiple_Fourth records its applied name in
                    ' CompareNColumn_ThdSheetName.
                    CompareNColumn_ThdSheetName = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "Validate Email ID" Then
                    Dim ExtractName As String = Nothing
                    ' Both e-mail validations name the sheet from EmailIds_SheetName.
                    ExtractName = EmailIds_SheetName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "Validate Domain" Then
                    Dim ExtractName As String = Nothing
                    ExtractName = EmailIds_SheetName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "SampleFunction" Then
                    Dim ExtractName As String = Nothing
                    ' SampleFunction takes its base name from SampleFunction_ShtName.
                    ExtractName = SampleFunction_ShtName
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "IdentifyDuplicates_QuickSummarise" Then
                    ' IdentifyDuplicates_QuickSummarise and AppendFiles use fixed base names and,
                    ' like the ShtName branches, rely only on the outer handler.
                    Dim ExtractName As String = "Unique_GroupBy"
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "AppendFiles" Then
                    Dim ExtractName As String = "AppendFiles"
                    Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                    AryClassifyFld.Add(GNameofExtract)
                    AryClassifyDel.Add(GNameofExtract)
                ElseIf GFName = "QuickSummarise" Then
                    ' QuickSummarise mirrors Classify with the prefix Ext_QckSum_, so Region gives
                    ' Ext_QckSum_Region.
                    Dim ExtractName As String = "Ext_QckSum_" & MultipleClassifyShtName
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try
                Else
                    ' Any other analysis is named after GFName itself, for example
                    ' DupIdentification, unless List_To_Delete holds CashBank_Summary, which then
                    ' sets the name instead.
                    Dim ExtractName As String = Nothing
                    If List_To_Delete = "CashBank_Summary" Then
                        ExtractName = "CashBank_Summary"
                    Else
                        ExtractName = GFName
                    End If
                    Try
                        Dim GNameofExtract As String = ListOfSheetNames(ExtractName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GNameofExtract
                        AryClassifyFld.Add(GNameofExtract)
                        AryClassifyDel.Add(GNameofExtract)
                    Catch
                    End Try

                End If
            Catch ex As Exception
            End Try

            ' Ary collects the names of columns whose DataType is Double. Only those columns later
            ' get right alignment and possibly Comma style, so Decimal or Integer columns keep the
            ' sheet's default layout.
            Dim Ary As New ArrayList
            For m = 0 To cDs.Tables(0).Columns.Count - 1
                ' Headers go in row 1 from the DataTable's columns, one per column starting at
                ' column A.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, m + 1) = cDs.Tables(0).Columns(m).ToString
                ' For these four analyses, a column whose name contains Date is set to Text format
                ' before any body value is written, so Excel keeps the date strings as typed
                ' instead of converting them on entry. The match is case-sensitive, so a name
                ' containing only date is not affected.
                If GFName = "CharacterAnalysis" Or GFName = "ExceptionReport" Or GFName = "NumberAnalysis" Or GFName = "TrendLine" Then
                    If cDs.Tables(0).Columns(m).ToString.Contains("Date") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, m + 1).Entirecolumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
                    End If
                End If
                Dim dtype As String = cDs.Tables(0).Columns(m).DataType.Name.ToString()
                If dtype = "Double" Then
                    Ary.Add(cDs.Tables(0).Columns(m).ToString)
                End If
            Next
            ' CashBank_Duplicates, Quick Join and DupIdentification skip the cell-by-cell write,
            ' so for them the clipboard paste below is the only source of the body.
            If GFName = "CashBank_Duplicates" Or GFName = "Quick Join" Or GFName = "DupIdentification" Then
            Else
                ' Grid row m goes to sheet row m+2 under the header, and grid column k goes to
                ' sheet column k+1; a grid with 3 rows fills sheet rows 2 to 4.
                For m = 0 To DataGridView1.Rows.Count - 1
                    Dim v As String = Nothing
                    For k = 0 To DataGridView1.Columns.Count - 1
                        Try
                            v = DataGridView1.Rows(m).Cells(k).Value.ToString
                            ' Carriage returns are removed, so a CR LF inside a value is written
                            ' as a lone LF.
                            v = v.Replace(vbCr, "")
                            ' Any text containing a dot is tried as a decimal with CDec. Text that
                            ' is not a number, such as an e-mail address, throws and the catch
                            ' writes it unchanged. The same happens for a cell whose Value is
                            ' Nothing, where ToString throws. The value, formatted with "{0:n}", is
                            ' also stored back in the grid cell, which changes what the clipboard
                            ' copy below picks up.
                            If v.Contains(".") Then
                                ' Example: the text 1234.5 converts to 1234.5, and under a culture
                                ' using comma grouping and a period decimal point, n formats it as
                                ' 1,234.50, the string then written to both the grid cell and the
                                ' sheet. Text without a dot, such as 1234, is written unchanged.
                                Dim Val As Decimal = CDec(v)
                                DataGridView1.Rows(m).Cells(k).Value = String.Format("{0:n}", Val)
                                Globals.ThisAddIn.Application.ActiveSheet.cells(m + 2, k + 1) = DataGridView1.Rows(m).Cells(k).Value
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.cells(m + 2, k + 1) = DataGridView1.Rows(m).Cells(k).Value
                            End If
                        Catch ex As Exception
                            ' The fallback writes the raw grid value, so one cell that fails to
                            ' convert never stops the rest of the row.
                            Globals.ThisAddIn.Application.ActiveSheet.cells(m + 2, k + 1) = DataGridView1.Rows(m).Cells(k).Value
                        End Try
                    Next
                Next
            End If

            ' shtx holds a late-bound reference to the new sheet for the bold header, the range
            ' selection and the paste, and is passed to releaseObject1 once pasting is done.
            Dim shtx As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim beginCell As Object = Type.Missing
            ' Passing Type.Missing as the second Range argument makes the range just A1, so the
            ' whole first row becomes bold.
            shtx.Range("A1", beginCell).EntireRow.Font.Bold = True
            ' Selecting every cell and copying without header text yields the grid's body as
            ' Unicode text, with tabs between columns and CR LF between rows. It includes any
            ' values reformatted by the loop above.
            DataGridView1.SelectAll()
            DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Dim asa As String = TryCast(DataGridView1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            ' Removing vbCr leaves a plain LF between rows and also drops any CR still inside
            ' values.
            asa = asa.Replace(vbCr, "")
            Dim newThread As Thread = Nothing
            Try
                ' Clipboard access needs a single-threaded apartment. If the direct SetText
                ' throws, the same text is set from a new STA thread, and Join blocks until that
                ' thread finishes so the paste below runs after the attempt.
                System.Windows.Forms.Clipboard.SetText(asa, TextDataFormat.UnicodeText)
            Catch ex As Exception
                newThread = New Thread(Sub() System.Windows.Forms.Clipboard.SetText(asa, TextDataFormat.UnicodeText))
                newThread.SetApartmentState(ApartmentState.STA)
                newThread.Start()
                newThread.Join()
            End Try
            ' The target runs from A2 to the last grid column in row RowCount + 1. Because + binds
            ' tighter than &, 10 rows give end row 11, the same rows the cell loop filled;
            ' ConvertToLetter supplies the column part.
            shtx.Range("A2:" & ConvertToLetter(DataGridView1.ColumnCount) & DataGridView1.RowCount + 1, beginCell).Select()
            ' Pasting into the selection overwrites any cells already written, so the clipboard
            ' text is what finally stands in the body.
            shtx.Paste()
            Try
                ' The clipboard is cleared so the exported text is not left on it after the paste.
                Clipboard.Clear()
            Catch ex As Exception
                ' newThread is only assigned when the SetText fallback above ran; when it is
                ' Nothing, or has finished, Clear is retried on a new STA thread.
                If newThread Is Nothing OrElse newThread.IsAlive = False Then
                    newThread = New Thread(Sub() System.Windows.Forms.Clipboard.Clear())
                    newThread.SetApartmentState(ApartmentState.STA)
                    newThread.Start()
                    newThread.Join()
                End If
            End Try
            releaseObject1(shtx)

            ' Layout order matters. The whole used range is aligned top-left first, then row 1 is
            ' centered and bold, and Double columns are right-aligned in the loop below; each
            ' later step overrides the earlier ones for its cells.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' With row 2 selected, FreezePanes freezes everything above it, keeping the header row
            ' visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Columns are autofitted again after the header row becomes bold and centered, since
            ' bold text can need more width.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each Double column is located by finding its name in row 1 as a whole cell, ignoring
            ' case, and then its whole column is right-aligned. Names containing No, no, Number or
            ' number stop there, while the rest also get Comma style. For example, Amount gets
            ' right alignment and Comma, but Invoice_No gets right alignment only.
            For k = 0 To Ary.Count - 1
                Dim Str As String = Ary(k).ToString

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    With Globals.ThisAddIn.Application.Selection
                        ' If Find returns Nothing, calling Select on it throws, and the catch
                        ' skips this column, leaving it unstyled.
                        .Find(What:=If(Str = Nothing, "", Str),
                              After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlValues, LookAt:=Excel.XlLookAt.xlWhole,
                              SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                              SearchFormat:=False).Select()
                    End With
                    ' The found header's address, such as $C$1, goes through REMOVEALPHA, and the
                    ' result is joined with 2 to address a cell whose entire column is then
                    ' selected.
                    Dim Address As String = CStr(Globals.ThisAddIn.Application.Selection.Address)
                    Address = REMOVEALPHA(Address)
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Address & "2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    If Str.Contains("No") Then
                        Continue For
                    ElseIf Str.Contains("Number") Then
                        Continue For
                    ElseIf Str.Contains("number") Then
                        Continue For
                    ElseIf Str.Contains("no") Then
                        Continue For
                    End If
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            Next

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            ' For these three analyses, header cells from column 50 back to column 1 are checked,
            ' and columns past 50 are never inspected. A blank header makes address Nothing, so
            ' Contains throws and only that column is skipped.
            If GFName = "CharacterAnalysis" Or GFName = "ExceptionReport" Or GFName = "NumberAnalysis" Then
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Dim address As String = Nothing
                    For h = 50 To 1 Step -1
                        address = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, h).Value

                        Try
                            If address.Contains("Date") Then
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, h).Select()
                                Dim Address1 = Globals.ThisAddIn.Application.Selection.Address()
                                Globals.ThisAddIn.Application.ActiveSheet.Range("" & Address1 & "").Select()
                                ' The range runs from the header down to the last cell before the
                                ' first blank, so values below a gap are not converted.
                                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                                ' TextToColumns reparses the selected cells in place as a single
                                ' tab-delimited field, applying column type 4, xlDMYFormat, so the
                                ' date text kept as Text earlier is read as day-month-year dates.
                                Globals.ThisAddIn.Application.Selection.TextToColumns(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("" & Address1 & ""), DataType:=Excel.XlTextParsingType.xlDelimited,
                                TextQualifier:=Excel.XlTextQualifier.xlTextQualifierDoubleQuote, ConsecutiveDelimiter:=False, Tab:=True, Semicolon:=False, Comma:=False, Space:=False, Other:=False,
                                FieldInfo:=New Integer() {1, 4},
                                TrailingMinusNumbers:=True)
                                Globals.ThisAddIn.Application.Cells(1, 1).Select()

                            End If

                        Catch ex As Exception
                        End Try
                    Next
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try
            End If

            ' For every analysis, headers in columns 50 down to 1 that contain Perc or %_, or else
            ' Sum, get Comma style on their whole column. Blank headers throw inside the inner Try
            ' and are skipped.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim address As String = Nothing
                For h = 50 To 1 Step -1
                    address = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, h).Value
                    Try
                        If address.Contains("Perc") Or address.Contains("%_") Then

                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, h).Select()
                            Dim Address1 = Globals.ThisAddIn.Application.Selection.Address()
                            Address1 = REMOVEALPHA(Address1)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Address1 & "").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        ElseIf address.Contains("Sum") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, h).Select()
                            Dim Address1 = Globals.ThisAddIn.Application.Selection.Address()
                            Address1 = REMOVEALPHA(Address1)
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("" & Address1 & "").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception
            End Try
            Try
                ' Classify output drops optional columns by header text, checking only columns 20
                ' down to 1. Walking right to left matters because deleting a column shifts later
                ' ones left. With headers Region, CountOf_Region, %_Region, PercentageOf_Region
                ' and OnlyPercentage = False, column 4 and then column 3 are deleted. Left to
                ' right, deleting column 3 would move PercentageOf_Region into column 3 after that
                ' column was checked, and it would survive.
                If GFName = "Classify" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' OnlyPercentage and OnlyCount are compared with the text False, so only that
                    ' exact string triggers deletion. The %_ and PercentageOf columns go when
                    ' OnlyPercentage is False, and the CountOf columns when OnlyCount is False.
                    If OnlyPercentage = "False" Then
                        For col = 20 To 1 Step -1
                            Dim colval As String = Nothing
                            colval = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value
                            ' In Visual Basic, comparing a string to Nothing is also true for an
                            ' empty string, so blank headers are skipped here.
                            If colval = Nothing Then
                                Continue For
                            Else
                                If colval.Contains("%_") Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                ElseIf colval.Contains("PercentageOf") Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If

                        Next
                    End If
                    If OnlyCount = "False" Then
                        For col = 20 To 1 Step -1
                            Dim colval As String = Nothing
                            colval = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, col).Value
                            If colval = Nothing Then
                                Continue For
                            Else
                                If colval.Contains("CountOf") Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(col).Select()
                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If
                            End If
                        Next
                    End If
                End If
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception
            End Try
            ' Close does not end this method, so the menu update and the TrendLine step below
            ' still run after the form closes.
            Me.Close()

            EnableDisableMenuAfterExcelView()

            ' For TrendLine runs, alerts and screen updating are set off once more, matching the
            ' state set at the top of the method.
            If TrendLineStatus = True Or GFName = "TrendLine" Then
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
            Else
            End If
        End If
    End Sub


End Class
