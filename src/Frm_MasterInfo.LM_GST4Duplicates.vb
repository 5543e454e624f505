' Pulls every ledger's GST fields from an ODBC data source into a new worksheet of the active
' Excel workbook, then formats that sheet as a filterable table. LM_GST4Duplicates opens an ADO
' connection and recordset, records an activity-log entry unless this is a rerun, and binds the
' recordset to a QueryTable at A1. The recordset and connection are closed once the data is
' pasted. The sheet's final name is kept in ActShtName4GSTIN for code that reads it later. Most
' failures are caught and ignored, so a partial sheet can remain.
Imports System.Security.Principal
Imports T_CAAT.PRISAREX_PF.processThread
Imports System.Xml 'Required for Package Addon part3
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub LM_GST4Duplicates()

        ' Screen redraws and Excel prompts are turned off for the whole run, so adding, renaming
        ' and formatting the sheet neither flickers nor stops on a dialog.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Try

                Dim sqlstring As String = Nothing
                Dim Details As String = Nothing
                Dim Extract As String = Nothing
                'Ledger - GST Details
                sqlstring = "$Name As [LedgerName], $GSTApplicable As [GSTApplicable], $GSTType As [GSTType], $GSTRegistrationType As [GSTRegistrationType], $PartyGSTIN As [PartyGSTIN], $GSTTypeofSupply As [GSTTypeofSupply], $LedStateName As [StateName], $_HSNDescription As [HSNDescription], $_HSNCode As [HSNCode], $_IntegratedTax As [IGST], $_CentralTax As [CGST], $_StateTax As [SGST], $_Cess As [Cess]"
                Details = "Ledger"
                PRISAREX_PF.processThread.Show("Extracting Ledger Masters - GST details...Please Wait")
                Dim qt As QueryTable

                Dim cn, rs As Object
                Dim i As Integer
                cn = Nothing
                rs = Nothing
                Try
                    ' The process bitness picks the DSN: a 4-byte pointer means a 32-bit process
                    ' and the first DSN, an 8-byte pointer the 64-bit one. In any other case cn
                    ' stays Nothing and the failure surfaces when the recordset opens.
                    If IntPtr.Size = 4 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' A connection failure leaves the workbook untouched, because no sheet has
                    ' been added yet; the progress display is closed and screen updating restored
                    ' before exiting.
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                i = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' Value 3 is ADO's client-side cursor, so the whole result is fetched before
                    ' the QueryTable reads it.
                    rs.CursorLocation = 3
                    rs.Open("Select " & sqlstring & " From " & Details & "", cn, 1, 3)
                    Try
                        GlobalVariable1.HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A failed query ends the run in the same way as a failed connection, but the
                    ' connection is closed first because it did open.
                    cn.Close()
                    GlobalVariable1.HttpReplace()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                GFName = "LM - GST"
                Try
                    ' On a rerun no activity-log entry is written, so one analysis logs only once.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        'Write into Log File
                        Try
                            GetCompanyName()
                        Catch ex As Exception
                        End Try
                        ALgReActualFuncName = "LM - GST"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ' Each workbook property is read in its own Try, so with no active
                            ' workbook or sheet the log variable keeps its earlier value and the
                            ' remaining fields are still set before the entry is added.
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception
                End Try

                ' The Finally closes the recordset and connection whether the sheet add, rename or
                ' refresh succeeds, so the ODBC link is not left open.
                Try
                'This one is to paste 1st table data
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                ' Sheet names must be unique in a workbook, so if the name is already taken the
                ' current seconds value is appended instead, and counted on while that name is
                ' taken too.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_GST_Org"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("Mst_LM_GST_Org" & "_" & Now.Second)
                End Try
                ' This holds the name the sheet really got, which is the suffixed one when the
                ' plain name was taken.
                ActShtName4GSTIN = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable reads the open recordset directly and writes its field names in
                ' row 1 with data from row 2; Refresh does the actual copy.
                qt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet
                qt.Refresh()
                Finally
                    rs.Close()
                    cn.Close()
                    cn = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' The header row is selected from A1 to the last filled cell on its right, so
                    ' only the header cells are searched for "$".
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    ' Removing "$" turns a header such as "$Name" into "Name"; the fixed header
                    ' texts below then overwrite all 13 cells in query order.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "GSTApplicable"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "GSTType"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "GSTRegistrationType"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "PartyGSTIN"
                    Globals.ThisAddIn.Application.Cells(1, 6).Value = "GSTTypeofSupply"
                    Globals.ThisAddIn.Application.Cells(1, 7).Value = "StateName"
                    Globals.ThisAddIn.Application.Cells(1, 8).Value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 9).Value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 10).Value = "IGST"
                    Globals.ThisAddIn.Application.Cells(1, 11).Value = "CGST"
                    Globals.ThisAddIn.Application.Cells(1, 12).Value = "SGST"
                    Globals.ThisAddIn.Application.Cells(1, 13).Value = "Cess"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes the area above it, so header row
                    ' 1 stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    ' The header row is centred and bolded after the used range was left-aligned,
                    ' so these settings override that for row 1 only.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:I2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:M2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter applied from A1 covers the contiguous block under the
                            ' header, giving a filter drop-down on each of the 13 columns.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try
                        Try
                            ' These run last so they see the final headers and sheet name; any
                            ' error from them is ignored and the sheet stays as formatted.
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' A formatting failure closes the progress display and turns alerts back on,
                    ' leaving the data already pasted in place.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                ' On the normal path only the progress display is closed here.
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                ' Errors outside the inner handlers are swallowed after closing the progress
                ' display, so the caller never sees an exception from this method.
                GlobalVariable1.EndProgressBar()
            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
