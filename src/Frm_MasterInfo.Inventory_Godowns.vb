' Copies the list of godowns from an ODBC data source into a new Excel worksheet and formats it as
' a report. Two radio buttons choose the columns: Rb_Default selects a fixed set of 18 fields, and
' Rb_Display_Flds selects the user's list in TCAAT_DisplayFldList6. The query runs through an ADO
' connection and recordset. A QueryTable then writes the recordset to the sheet, after which the
' headers are cleaned, the sheet is formatted, and it is reduced to "No Records Found" if no rows
' came back. The method also sets the shared fields GFName, CurrentSheetName and cDs.
Imports System.Drawing
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports dg = System.Windows.Forms.DialogResult
Imports System
Imports System.Collections.Generic
Imports Mixpanel
Imports System.Data
Imports WINCER_GRD

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

     ''' <summary>
     ''' Every failure path calls EndProgressBar and returns without raising. The outer Catch also
     ''' closes any open connection.
     ''' </summary>
     Public Sub Inventory_Godowns()
        Dim cn As Object = Nothing
        Try
            Dim selFields As String = Nothing
            Dim sourceTable As String = Nothing
            If Rb_Default.Checked = True Then
                ' Each field is aliased with a readable name. Fields without an alias come back
                ' with a "$" prefix in the header, which a later step removes.
                selFields = "$Name,$Address,$ExciseRegistrationType as [Excise Registration Type],$ExciseManufacturerType as [Excise Manufacturer Types],$TaxUnitName as [Tax Unit Name],$_OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_CreditTotals as [Credit Totals],$_DebitTotals as [Debit Totals],$_OpeningValue as [Opening Value],$_ClosingValue as [Closing Value],$_InwardValue as [InwardValue],$_OutwardValue as [Outward Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$$Alias as [Alias]"
            ElseIf Rb_Display_Flds.Checked = True Then
                ' The result is comma-separated with a trailing comma. For example, fields A and B
                ' give "A,B,", and the TrimEnd below turns that into "A,B".
                For i = 0 To TCAAT_DisplayFldList6.Count - 1
                    selFields = selFields & TCAAT_DisplayFldList6(i).ToString & ","
                Next
                ' selFields starts as Nothing and is only assigned inside the loop, so Nothing
                ' here means the list was empty.
                If selFields Is Nothing Then
                    MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                selFields = selFields.TrimEnd(",")
            End If

            sourceTable = "ListofGodowns"

            processThread.Show("Loading List Of Godowns Results...Please Wait")

            Dim rs As Object = Nothing
            Dim rc As Integer = Nothing

            Try
                ' An ADO connection must use an ODBC driver that matches the process bitness. A
                ' 4-byte pointer means a 32-bit process and uses the first data source name; an
                ' 8-byte pointer uses the 64-bit one.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any error while opening the connection is reported as the source application not
                ' being open, and no sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                ' Errors from HttpReplace are ignored here and at each later call, so it never
                ' stops the import.
                HttpReplace()
            Catch
            End Try
            rc = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location. The Open arguments 1 and 3 are a
                ' keyset cursor and optimistic locking.
                rs.CursorLocation = 3
                ' The query text is built by joining the chosen field list and the fixed table
                ' name.
                rs.Open("Select " & selFields & " from  " & sourceTable & " ", cn, 1, 3)

                Try
                    HttpReplace()
                Catch
                End Try
            Catch ex As Exception
                ' The connection is already open when this step fails, so it is closed before
                ' returning. Screen updating is turned back on.
                EndProgressBar()
                cn.Close()
                cn = Nothing
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Try
                HttpReplace()
            Catch
            End Try

            GFName = "Godowns"

            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference points
            ' to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Godowns"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails if a sheet called Mst_Godowns already exists. The fallback adds
                ' the current millisecond, for example Mst_Godowns_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Godowns" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch : End Try

            ' The QueryTable takes its data from the open recordset and writes the header row and
            ' the data starting at A1.
            Dim QT As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
               .Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            ' Refresh copies the rows onto the sheet. It must run before the recordset and
            ' connection below are closed.
            QT.Refresh()
            rs.Close()
            rs = Nothing
            cn.Close()
            cn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects the header row from A1 to the last filled cell on its right. The replace
                ' then removes every "$" in it, so "$Name" becomes "Name".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' In default mode all 18 headers are overwritten with fixed labels in query order,
                ' so an alias such as InwardValue is shown as "Inward Value".
                If Rb_Default.Checked = True Then
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Excise Registration Type"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Excise Manufacturer Types"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Tax Unit Name"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Opening Value"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Closing Value"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Inward Value"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Outward Value"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Previous Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Previous Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Alias"

                End If


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes freezes only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Columns F to Q hold the balance and value fields in the default layout and
                    ' are right-aligned. In custom-field mode, whichever fields fall in those
                    ' columns get the same alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F2:Q2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try

                Try
                    ' The Comma style is applied to columns J to Q, which are Opening Value
                    ' through Previous Quarter Balance in the default layout.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:Q").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try


                Try
                    ' These run after the headers and sheet name are final. Any errors they raise
                    ' are ignored.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' The result counts as empty when the first five cells of row 2 are all empty.
                    ' Layouts with fewer than five columns still pass, because their extra cells
                    ' are always empty.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value Is Nothing Then
                        ' A1:XFD1048576 covers the whole worksheet, so every imported value is
                        ' cleared before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' Formatting errors do not remove the sheet, which keeps whatever data was already
                ' loaded. Alerts are turned back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            EndProgressBar()
            ' cn may still be Nothing if the failure came before connecting. Errors from Close are
            ' ignored so that cleanup always finishes.
            If cn IsNot Nothing Then
                Try
                    cn.Close()
                Catch
                End Try
                cn = Nothing
            End If
        End Try
    End Sub
End Class
