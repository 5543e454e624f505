' Reads the password-policy and GST settings of the Tally company named in TCmpName over ODBC
' through ADO and lays them out on a new worksheet as a two-column Feature/Status table. The
' recordset feeds an Excel QueryTable at A1 of the new sheet. The header is then relabelled,
' yes/no flags become Yes or No, and the block is transposed so each setting becomes a row. Shared
' state is touched along the way: gReSecFld receives the field list, gFName the report name and
' cDs a new DataSet. Every later step depends on the order of fields in eSecFlds, which fixes both
' the column order and, after transposing, the row order.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub SecurityFeatures()
        Try
            processThread.Show("Loading Security Features Results...Please Wait")
            Dim eSecFlds As String = Nothing
            ' The 14 fields land in columns A to N in this order. The header labels and the
            ' row-based alignment further down rely on these positions, so a field added or moved
            ' here must be matched there.
            eSecFlds = "$EnablePwdPolicy,$RestrictPwdReuse,$ResetPwdOnFirstLogin,$AllowPwdReset,$NotifyOfExpiry,$PwdLength,$LettersInPwd,$NumeralsInPwd,$SpclCharsInPwd,$PwdHistory,$PwdExpiry,$ExpiryNotifPeriod,$IsGSTOn,$IsGSTClassifOn"
            Dim Con As Object = Nothing
            Dim oRS As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is chosen
                ' to match the process bitness. A failed open is swallowed here and surfaces when
                ' the recordset is opened below.
                If (IntPtr.Size = 4) Then
                    Con = CreateObject("ADODB.Connection")
                    Con.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    Con = CreateObject("ADODB.Connection")
                    Con.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
            End Try

            Dim QTable As QueryTable

            Try
                gReSecFld = eSecFlds
            Catch ex As Exception
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Try
                oRS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. The Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                oRS.CursorLocation = 3
                ' The statement is the field list followed by "from  Company " and TCmpName
                ' appended directly. Any failure here, including a missing or unopened connection,
                ' goes to the handler below.
                oRS.Open("Select " + eSecFlds + " from  Company " + TCmpName + "", Con, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' This failure path closes the progress display and the connection if open, and
                ' restores screen updating. It leaves the method before any worksheet is added.
                HttpReplace()
                EndProgressBar()
                ' 1 is adStateOpen.
                If Con IsNot Nothing AndAlso Con.State = 1 Then Con.Close()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
NoRes:
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            gFName = "GeneralInfo_SecurityFeatures"

            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference in this
            ' method means this sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails if a sheet with this name already exists. The fallback appends
                ' the current millisecond, 0 to 999, for example Mst_SecurityFeaturesEnabled_457,
                ' which is 31 characters. If that also fails, the outer handler shows the error.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_SecurityFeaturesEnabled"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_SecurityFeaturesEnabled" & "_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
eCAATReport:
            Try
            Catch ex As Exception
            End Try
            Try
                ' Refresh pulls the recordset into the sheet with the field names in row 1. The
                ' Finally closes the recordset and connection whether or not the refresh succeeds.
                QTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=oRS, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet
                QTable.Refresh()
            Finally
                oRS.Close()
                Con.Close()
                Con = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' A1 extended with End(xlToRight) covers the contiguous header cells, normally
                ' A1:N1.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are written by column position, matching the field order in eSecFlds.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Enable Password Policy"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Restrict Password Reuse"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Reset Password On FirstLogin"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Allow Password Reset"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Notify On Expiry"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Password Length"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Letters in Password"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Numerals in Password"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Special Characters in Password"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Password History"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Password Expiry"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Expiry Notification Period"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Is GST Enabled?"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Is GST Classification Enabled?"
                ' The data starts at A1, so the used-row count is also the last data row. For
                ' example, a header plus one company gives 2.
                Dim lRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                ' xlWhole matches only whole cells, so a value such as 10 is left alone. A yes/no
                ' setting (columns A to E and M to N, in every company's row below the header)
                ' whose whole value is 1 or -1 becomes Yes, and 0 becomes No. The numeric settings
                ' in columns F to L keep their numbers.
                Dim FlagCells As Object = Globals.ThisAddIn.Application.ActiveSheet.Range("A2:E" & lRow & ",M2:N" & lRow)
                FlagCells.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                FlagCells.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                FlagCells.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim _rc As Integer
                ' This is the first empty row below the data. With a header and one company row,
                ' _rc is 3.
                _rc = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The contiguous block from A1 down and to the right is copied, covering the
                ' header plus data rows.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & _rc & "").Select()
                ' Transposing turns columns into rows. A 2-row by 14-column block becomes 14 rows
                ' by 2 columns starting at A3, with labels in column A and each company's values
                ' in B onward.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                SkipBlanks:=False, Transpose:=True)
                ' Rows are deleted from the bottom up so that deleting one row does not shift the
                ' numbers of rows still to be deleted. With _rc = 3, rows 2 and then 1 go, and the
                ' transposed block moves up to start at row 1.
                For i = (_rc - 1) To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next i
                ' After transposing, row n holds field n. Rows 7 to 10 are Letters, Numerals,
                ' Special Characters and Password History, and rows 12 to 13 are Expiry
                ' Notification Period and Is GST Enabled?.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B7:B10").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B12:B13").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Try
                    ' Setting column B back to left alignment overrides the right alignment just
                    ' applied to B7:B13 within column B itself.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 and freezing keeps the feature names in column A
                ' visible when scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                ' Failures in these two calls are ignored so the sheet layout above is kept.
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            Try
                ' A new row 1 is inserted for the Feature and Status headings, pushing the
                ' transposed table down one row.
                Globals.ThisAddIn.Application.Rows("1:1").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, _
                            CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.Range("A1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = " Feature"
                Globals.ThisAddIn.Application.Range("B1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Status"
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.Range("A1").Select
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select
                ' AutoFilter from A1 applies to the current region, with the new heading row as
                ' the filter header.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' The progress display is closed and the error is shown.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
