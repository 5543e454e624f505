' Imports the Stock Group table from an ODBC data source into a new Excel worksheet, after the
' user confirms. The click handler opens an ADO connection and recordset and binds the recordset
' to a QueryTable on a freshly added sheet. It then renames the headers, formats and filters the
' columns, and replaces the sheet contents with a notice when no rows arrive. Screen updating and
' alerts are switched off for the whole import and restored on every exit path. Activity logging
' through shared module state runs only when the rerun flag is not "Yes".
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports System.Security
Imports System.Management
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.ApplicationServices
Imports WINCER_Tab.CustomTabControl
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions

Partial Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Nested Try blocks separate the failures: connecting, opening the recordset, and formatting
    ''' each get their own handler. Connection and query errors restore Excel settings and exit
    ''' early. Formatting errors are swallowed so that a partly formatted sheet still stays.
    ''' </summary>
    Private Sub Inven_Stock_GroupDetails_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_GroupDetails.Click
        Try
            Dim response As DialogResult
            ' Declining the prompt goes to the Else branch, which only re-enables alerts and
            ' screen updating; no connection is opened.
            response = MessageBox.Show("Do you want to import ""Stock Group Details report"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
            If response = System.Windows.Forms.DialogResult.Yes Then
                ' Redrawing and alerts stay off during the import so that sheet edits are not
                ' drawn step by step and the later clear and replace calls raise no prompts; each
                ' exit path below turns them back on.
                Me.Application.ScreenUpdating = False
                Me.Application.DisplayAlerts = False

                Try
                    ' The connection and recordset are late-bound Objects, so the ADO calls below
                    ' are resolved at run time and the outer catch can test them for Nothing
                    ' before closing.
                    Dim cn As Object = Nothing
                    Dim rs As Object = Nothing
                    Try

                        Dim ColmunName As String = Nothing
                        Dim TableName As String = Nothing
                        ' The fields are selected in a fixed order that the header renaming and
                        ' column formatting further down rely on: field 1 lands in column A, field
                        ' 19 in column S.
                        ColmunName = "$Name,$Parent,$_BaseUnits,$_OpeningBalance,$_OpeningValue,$_InwardQuantity,$_InwardValue,$_OutwardQuantity,$_OutwardValue,$_ClosingBalance,$_ClosingValue,$_Consumption,$_ThisYearBalance,$_HSNDescription,$_HSNCode,$_IntegratedTax,$_CentralTax,$_StateTax,$_Cess"
                        TableName = "StockGroup"

                        Try
                            ' The pointer size picks the DSN that matches the bitness of the
                            ' running process: 4 bytes selects the 32-bit data source and 8 bytes
                            ' selects the 64-bit one.
                            If IntPtr.Size = 4 Then
                                ' 32-bit code.
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC_9000;")
                            ElseIf IntPtr.Size = 8 Then
                                ' 64-bit code.
                                cn = CreateObject("ADODB.Connection")
                                cn.Open("DSN=TallyODBC64_9000;")
                            End If
                        Catch ex As Exception
                            ' A failed connection means nothing has been added to the workbook
                            ' yet, so this handler only restores Excel settings and tells the
                            ' user. Exit Sub skips the restore at the end of the method, which is
                            ' why the settings are reset here.
                            GlobalVariable1.HttpReplace()
                            GlobalVariable1.EndProgressBar()
                            Me.Application.ScreenUpdating = True
                            Me.Application.DisplayAlerts = True
                            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End Try

                        Dim i As Integer = 1

                        Try
                            rs = CreateObject("ADODB.Recordset")
                            ' A CursorLocation of 3 is ADO's client-side cursor. In the Open call
                            ' below, 1 and 3 are ADO's keyset cursor and optimistic locking.
                            rs.CursorLocation = 3
                            rs.Open("Select " & ColmunName & " From " & TableName & "", cn, 1, 3)
                            Try
                                GlobalVariable1.HttpReplace()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                            GlobalVariable1.HttpReplace()
                            GlobalVariable1.EndProgressBar()
                            Me.Application.ScreenUpdating = True
                            Me.Application.DisplayAlerts = True
                            ' The connection is already open at this point, so it is closed before
                            ' the early exit; the recordset failed to open and is left alone.
                            If cn IsNot Nothing Then cn.Close()
                            MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            Exit Sub
                        End Try

                        Try
                            GlobalVariable1.HttpReplace()
                        Catch ex As Exception
                        End Try

                        ' GFName and the ALg and ActivityLog fields are module-level state shared
                        ' with the GlobalVariable1 calls. Each property read is wrapped on its
                        ' own, so a missing workbook or sheet leaves only that field unset.
                        GFName = "StockGroupDetails"
                        Try
                            ' When the rerun flag is "Yes", the empty Then branch skips the
                            ' company lookup and activity logging entirely.
                            If TCAAT_Rerun_Status = "Yes" Then
                            Else
                                Try
                                    GetCompanyName()
                                Catch ex As Exception

                                End Try
                                ALgReActualFuncName = "StockGroupDetails"
                                ALgReFirstFld = gReFirstFld
                                ALgReSecFld = gReSecFld
                                Try
                                    ActivityLogWrkBkName = Application.ActiveWorkbook.Name
                                Catch ex As Exception


                                End Try
                                Try
                                    ActivityLogWrkShtName = Application.ActiveSheet.Name
                                Catch ex As Exception


                                End Try
                                Try
                                    ActivityLogFilePath = Application.ActiveWorkbook.FullName
                                Catch ex As Exception

                                End Try
                                ALgReintFld = "Master Info"

                                Call GlobalVariable1.TCAAT_AddTo_Table(1)
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' The new sheet goes right after the active sheet. If that fails,
                            ' Sheets.Add with no arguments inserts it before the active sheet
                            ' instead. Either way the new sheet becomes active, and the code below
                            ' targets it.
                            Application.ActiveWorkbook.Sheets.Add(After:=Application.ActiveWorkbook.Sheets(Application.ActiveSheet.Name))
                        Catch ex As Exception
                            Application.ActiveWorkbook.Sheets.Add()
                        End Try

                        Try
                            Me.Application.ActiveSheet.Name = "StockGroupDetails"
                        Catch ex As Exception
                            ' The fallback name adds the current second to avoid a clash with an
                            ' existing sheet; for example, at 10:15:42 the sheet becomes
                            ' "StockGroupDetails_42". A second clash in this line is not caught
                            ' here, so it falls to the outer handler.
                            Me.Application.ActiveSheet.Name = "StockGroupDetails" & "_" & Now.Second
                        End Try
                        Try
                            Call GlobalVariable1.Delimiters()
                        Catch ex As Exception

                        End Try

                        Dim objQueryTable As Microsoft.Office.Interop.Excel.QueryTable

                        ' The QueryTable takes the open ADO recordset as its connection and writes
                        ' into cell A1 of the active sheet, which is the sheet just added.
                        objQueryTable = Me.Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Me.Application.Worksheets(Application.ActiveSheet.index).Range("A1"))

                        cDs = New System.Data.DataSet
                        ' Refresh copies the recordset onto the sheet, with field names in row 1
                        ' and one row per stock group below.
                        objQueryTable.Refresh(Type.Missing)

                        ' The recordset and connection are closed only after Refresh, because Refresh is where
                        ' the QueryTable reads the recordset onto the sheet.
                        rs.Close()
                        rs = Nothing
                        cn.Close()
                        cn = Nothing

                        Try
                            Me.Application.DisplayAlerts = False

                            Me.Application.Cells(1, 1).select()

                            ' The selection runs from A1 to the last filled cell of row 1 on the
                            ' right, so the replace touches only the header row.
                            Me.Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                            ' The partial-match replace strips every "$" from the selected
                            ' headers; for example, "$_OpeningValue" becomes "_OpeningValue".
                            Me.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                    SearchFormat:=False, ReplaceFormat:=False)

                            ' The headers are then set to fixed names in the same order as the
                            ' query fields: $Name becomes StockItem in column A, $Parent becomes
                            ' StockGroup in column B, and so on up to $_Cess as Cess in column S.
                            Me.Application.Cells(1, 1).value = "StockItem"
                            Me.Application.Cells(1, 2).value = "StockGroup"
                            Me.Application.Cells(1, 3).value = "BaseUnits"
                            Me.Application.Cells(1, 4).value = "OpeningBalance"
                            Me.Application.Cells(1, 5).value = "OpeningValue"
                            Me.Application.Cells(1, 6).value = "InwardQuantity"
                            Me.Application.Cells(1, 7).value = "InwardValue"
                            Me.Application.Cells(1, 8).value = "OutwardQuantity"
                            Me.Application.Cells(1, 9).value = "OutwardValue"
                            Me.Application.Cells(1, 10).value = "ClosingBalance"
                            Me.Application.Cells(1, 11).value = "ClosingValue"
                            Me.Application.Cells(1, 12).value = "Consumption"
                            Me.Application.Cells(1, 13).value = "ThisYearBalance"
                            Me.Application.Cells(1, 14).value = "HSNDescription"
                            Me.Application.Cells(1, 15).value = "HSNCode"
                            Me.Application.Cells(1, 16).value = "IntegratedTax"
                            Me.Application.Cells(1, 17).value = "CentralTax"
                            Me.Application.Cells(1, 18).value = "StateTax"
                            Me.Application.Cells(1, 19).value = "Cess"

                            Me.Application.ActiveSheet.Tab.ColorIndex = 33

                            Me.Application.ActiveSheet.columns.autofit

                            Me.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                            Me.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Me.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            ' Selecting row 2 before FreezePanes freezes everything above it, so
                            ' the header row stays visible while scrolling.
                            Me.Application.ActiveSheet.Rows(2).Select()
                            Me.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                            Me.Application.ActiveSheet.cells(1, 1).select()

                            ' Row 1 is centred and bolded after the whole used range was set to
                            ' top and left alignment, so the header overrides those settings.
                            Me.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                            Me.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                            Me.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                            Me.Application.ActiveSheet.columns.autofit

                            Try
                                ' The alignment follows the field order. Columns A to C and N hold
                                ' text and are left aligned. Columns D to M, the balances,
                                ' quantities and values, and O to S, the HSN code and tax fields,
                                ' are right aligned.
                                Me.Application.ActiveSheet.Range("A2:C2").Select()
                                Me.Application.Selection.entirecolumn.select()
                                Me.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                                Me.Application.ActiveSheet.Range("D2:M2").Select()
                                Me.Application.Selection.entirecolumn.select()
                                Me.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                                Me.Application.ActiveSheet.Range("N2").Select()
                                Me.Application.Selection.entirecolumn.select()
                                Me.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                                Me.Application.ActiveSheet.Range("O2:S2").Select()
                                Me.Application.Selection.entirecolumn.select()
                                Me.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                                Me.Application.ActiveSheet.Range("E2").Select()
                                Me.Application.Selection.EntireColumn.Select()
                                Me.Application.Selection.Style = "Comma" 'For match from Tally in Stock Group Details
                                Me.Application.ActiveSheet.Range("G2").Select()
                                Me.Application.Selection.EntireColumn.Select()
                                Me.Application.Selection.Style = "Comma"
                                Me.Application.ActiveSheet.Range("I2").Select()
                                Me.Application.Selection.EntireColumn.Select()
                                Me.Application.Selection.Style = "Comma"
                                Me.Application.ActiveSheet.Range("K2:M2").Select()
                                Me.Application.Selection.EntireColumn.Select()
                                Me.Application.Selection.Style = "Comma"
                                Try 'Added on 19082024
                                    Me.Application.Range("A1").Select()
                                    ' AutoFilter applied from A1 covers the contiguous header row
                                    ' and data below it.
                                    Me.Application.Selection.AutoFilter()
                                Catch ex As Exception

                                End Try

                                Try
                                    Call GlobalVariable1.HormoniseColName()
                                    Call GlobalVariable1.HormoniseWorksheetName()
                                Catch ex As Exception

                                End Try

                                Try
                                    ' If the first five cells of row 2 are all empty, the result
                                    ' is treated as having no data rows. The whole sheet is then
                                    ' cleared and only a "No Records Found" notice is left in A1.
                                    If (Me.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Me.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Me.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Me.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Me.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                                        Me.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                        Me.Application.Selection.ClearContents()
                                        Me.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                        Me.Application.ActiveSheet.Columns.Autofit()
                                        'modification for removed the '0' after clear the content
                                        '02-09-2022
                                    End If
                                Catch ex As Exception

                                End Try

                                Me.Application.ActiveSheet.cells(1, 1).select()
                            Catch ex As Exception

                            End Try

                            ' Alerts stay off on success; they are switched back on only after the
                            ' whole outer block, at the end of the Yes branch.
                            Application.DisplayAlerts = False
                        Catch ex As Exception
                            ' A failure while formatting lands here after the sheet and data
                            ' exist. The progress bar is ended and alerts come back on, but the
                            ' partly formatted sheet is kept.
                            GlobalVariable1.EndProgressBar()
                            Application.DisplayAlerts = True
                        End Try
                        GlobalVariable1.EndProgressBar()
                        ' Screen updating is switched off again here and only turned on after the
                        ' enclosing Try, so the finished sheet is redrawn once.
                        Me.Application.ScreenUpdating = False
                    Catch ex As Exception
                        '1.Tally is not opened
                        '2.Data is not available
                        GlobalVariable1.EndProgressBar()
                        ' The recordset and connection are set to Nothing right after a successful
                        ' refresh. These checks therefore close them only when the failure came
                        ' before that point.
                        If rs IsNot Nothing Then rs.Close()
                        If cn IsNot Nothing Then cn.Close()
                        Me.Application.ScreenUpdating = True
                        MessageBox.Show("Stock Group Details report could not be imported from Tally. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                    End Try
                Catch ex As Exception
                End Try


                ' The success path and the caught-error path both reach this restore. Only the
                ' early Exit Sub returns skip it, and those restore the settings themselves.
                Me.Application.ScreenUpdating = True
                Me.Application.DisplayAlerts = True
            Else
                Me.Application.DisplayAlerts = True
                Me.Application.ScreenUpdating = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
