' Builds a sheet of ledgers from the connected Tally company whose closing, previous-year and
' current-year balances are all zero and whose names also appear in column A of the sheet named by
' Org_ActShtName. ADO pulls the zero-balance list into a new sheet through a QueryTable. The
' method cuts that list down to names, marks matching names on the Org_ActShtName sheet with a
' MATCH formula, and moves the marked column back into the new sheet. The form fields
' Org_ActShtName and DupShtName carry the two sheet names between these steps. Most steps act on
' whichever sheet is active, so the order of the Select calls matters.
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each stage reports its own failure with a message box and returns early, and the outer Catch
    ''' handles anything else that escapes.
    ''' </summary>
    Private Sub ListOfLedgers2Delete()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim Ledgers2Delete As String = Nothing
        Dim MyCnn As Object = Nothing

        Try
            Call STartProgressBar()
            Dim oCnn As Microsoft.Office.Interop.Excel.QueryTable
            Dim m_Rst As Object = Nothing
            Try
                'Make the ADO connection.
                If IntPtr.Size = 4 Then
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN that
                    ' matches the process bitness is opened. Otherwise MyCnn stays Nothing and the
                    ' recordset open below fails into its error branch.
                    MyCnn = CreateObject("ADODB.Connection")
                    MyCnn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    MyCnn = CreateObject("ADODB.Connection")
                    MyCnn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Tally is not Connected.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Dim i As Integer = 1
            Try
                'Open the Record Set.
                m_Rst = CreateObject("ADODB.Recordset")
                ' The query below reads ListofAllLedgers for rows whose three balances are zero,
                ' sorted by name, and opens with keyset cursor (1) and optimistic locking (3). Its
                ' four columns become A to D on the new sheet.
                m_Rst.CursorLocation = 3
                'Use a client-side cursor.
                m_Rst.Open("Select $Name As [Name],$_ClosingBalance As [ClosingBalance],$_PrevYearBalance As [TransDebit],$_ThisYearBalance as [TransCredit] From ListofAllLedgers Where $_ClosingBalance = 0 And ($_PrevYearBalance = 0 And $_ThisYearBalance = 0) Order By $Name", MyCnn, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failure here, after the connection opened, is reported as Tally having no open
                ' company, and the connection is closed before returning.
                Call HttpReplace()
                Call EndProgressBar()
                If MyCnn IsNot Nothing Then MyCnn.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every ActiveSheet call up to the switch
            ' to Org_ActShtName acts on it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' A name clash makes the rename throw, so the fallback adds the current
                ' millisecond, for example Ledgers2Delete_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers2Delete"
            Catch ex As Exception
                'If sheet name is already exist
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers2Delete_" & Now.Millisecond
            End Try

            ' DupShtName keeps the name actually given, because the MATCH formula and the later
            ' Select both refer to it.
            DupShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try

            oCnn = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=m_Rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh writes a header row plus one row per record starting at A1. The recordset is
            ' not needed after this, so the connection can be closed.
            oCnn.Refresh()
            MyCnn.Close()
            MyCnn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' The headers arrive with a leading $, so the $ is stripped from the header row
                ' only.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True

                Dim LastRowCnt As Integer
                ' For example, a UsedRange of 51 rows means a header plus 50 ledgers, and row 51
                ' then bounds both the filter and the MATCH lookup range.
                LastRowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                RowCnt4LedTrans = LastRowCnt

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRowCnt & "").Select()
                    ' The filter shows rows whose second column is not blank, and deleting the
                    ' earlier row selection removes only those visible rows. Rows with a blank
                    ' ClosingBalance cell stay, and ShowAllData then clears the filter.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & LastRowCnt & "").AutoFilter(Field:=2, Criteria1:="<>")
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Dropping the three balance columns leaves only ledger names in column A of
                    ' the new sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").Delete()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Select()

                    Dim bLastRowCnt As Integer
                    bLastRowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                    ' A new column B is inserted on the Org_ActShtName sheet, so the data already
                    ' in column A stays in place.
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight, CopyOrigin:=Microsoft.Office.Interop.Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LedgerNames"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                    ' RC[-1] is column A of the same row. For row 7 with 51 rows on the new sheet,
                    ' MATCH looks up A7 in A2:A51 of that sheet. It yields the name on a match and
                    ' #N/A otherwise, since IF does not catch MATCH's error.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(MATCH(RC[-1]," & DupShtName & "!R2C1:R" & LastRowCnt & "C1,0),RC[-1],"""")"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & bLastRowCnt))
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & bLastRowCnt & "").Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                    ' Pasting values freezes the results before column A of DupShtName is shifted
                    ' and deleted, which would otherwise break the formula's references.
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                    Globals.ThisAddIn.Application.CutCopyMode = False
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                    Call EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    DupShtName = Nothing
                    Return
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                    ' This clears the #N/A results, so only matched names stay in column B.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                    ' The cut column is inserted as column A of DupShtName, which pushes the
                    ' zero-balance list into column B, and that column is then deleted.
                    Globals.ThisAddIn.Application.Selection.Cut()
                    Globals.ThisAddIn.Application.Sheets(DupShtName).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
                    Globals.ThisAddIn.Application.Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToRight)
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Try
                        Dim i1, er As Long
                        er = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' Rows are checked from the bottom up so that deleting a row does not
                        ' shift rows not yet checked. This removes the gaps left by unmatched
                        ' names.
                        For i1 = er To 1 Step -1
                            'Check Row is empty
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(i1)) = 0 Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows(i1).EntireRow.Delete()
                            End If
                        Next
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                ' Visiting Org_ActShtName and then DupShtName leaves the original sheet at A1 and
                ' the result sheet active when the workbook is saved.
                Globals.ThisAddIn.Application.Sheets(Org_ActShtName).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Sheets(DupShtName).Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            Catch ex As Exception
                ' The progress bar is ended here on error and again on the next line on the normal
                ' path.
                Call EndProgressBar()
            End Try
            Call EndProgressBar()
        Catch ex As Exception
            Call EndProgressBar()
            ' A State of 0 is adStateClosed, so only a connection that is still open is closed.
            If MyCnn IsNot Nothing AndAlso MyCnn.State <> 0 Then MyCnn.Close()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
