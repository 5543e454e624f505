' Reads the GST fields of every ledger master from an ODBC data source into a new, formatted
' worksheet. The flow runs in order: open a late-bound ADO connection, open a client-side
' recordset, record the run in the activity log, add a sheet, and fill it through a QueryTable
' bound to the recordset. After that the recordset and connection are closed and the headers and
' layout are fixed. The method relies on form-level state set elsewhere or read later, such as
' GFName, cDs, TCAAT_Rerun_Status and the ActivityLog and ALg variables. Each failing step either
' shows a message and returns before any sheet exists, or is swallowed so the sheet still gets
' made.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO.Packaging
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Windows
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel.Application
Imports Microsoft.Office.Interop.Excel.XlRgbColor
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub LM_GST()
        ' Screen updating and alerts are switched off for the whole import. The early-exit paths
        ' below turn screen updating back on before showing their message, so the user is not left
        ' with a frozen window.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Try
                Dim strFields4 As String = Nothing
                Dim SQLText4 As String = Nothing
                Dim TableName As String = Nothing
                ' Each "$" field is aliased to a bracketed column name. Their order fixes the
                ' column order written to the sheet, which the header cells and the A:I / J:M
                ' formatting ranges further down depend on. Adding, removing or moving a field
                ' means updating all three places.
                strFields4 = "$Name As [LedgerName], $GSTApplicable As [GSTApplicable], $GSTType As [GSTType], $GSTRegistrationType As [GSTRegistrationType], $PartyGSTIN As [PartyGSTIN], $GSTTypeofSupply As [GSTTypeofSupply], $LedStateName As [StateName], $_HSNDescription As [HSNDescription], $_HSNCode As [HSNCode], $_IntegratedTax As [IGST], $_CentralTax As [CGST], $_StateTax As [SGST], $_Cess As [Cess]"
                TableName = "Ledger"
                ' The progress display stays up until one of the EndProgressBar calls on the
                ' success or failure paths closes it.
                Call WINCER_PF.processThread.Show("Extracting Ledger Masters - GST details...Please Wait")
                Dim oConn1 As Object = Nothing
                Dim oRs1 As Object = Nothing
                Dim iCnt1 As Integer
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. An ODBC DSN must
                ' match the bitness of the calling process, so each case opens its own data source
                ' name.
                If IntPtr.Size = 4 Then
                    Try
                        oConn1 = CreateObject("ADODB.Connection")
                        With oConn1
                            .Open("DSN=TallyODBC_9000;")
                        End With
                    Catch ex As Exception
                        ' A failed connection ends here, before any worksheet is added or any
                        ' activity is logged, so nothing is left half-made in the workbook.
                        Call HttpReplace()
                        Call EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                ElseIf IntPtr.Size = 8 Then
                    Try
                        oConn1 = CreateObject("ADODB.Connection")
                        With oConn1
                            .Open("DSN=TallyODBC64_9000;")
                        End With
                    Catch ex As Exception
                        Call HttpReplace()
                        Call EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                End If
                iCnt1 = 1
                Try
                    oRs1 = CreateObject("ADODB.Recordset")
                    ' The value 3 is ADO's adUseClient, so the rows are fetched to the client.
                    ' This lets the QueryTable read the recordset after the call returns.
                    oRs1.CursorLocation = 3
                    ' The statement is built only from the two constants above, giving "Select
                    ' $Name As [LedgerName], ... From Ledger". The arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic.
                    oRs1.Open("Select " & strFields4 & " From " & TableName & "", oConn1, 1, 3)
                    Try
                        Call HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' When the recordset fails to open, the connection that did open is closed
                    ' before returning, and the same message is shown as for a failed connection.
                    Call HttpReplace()
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    oConn1.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                'excel write data table'
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
' GFName is set before logging so that the logging step and the later calls can read it.
GFName = "LM - GST"
                Try
                    ' When the run is a rerun, logging is skipped, so a repeated extraction does
                    ' not add a second activity entry.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            Call GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "LM - GST"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        ' Each workbook and sheet property is read in its own Try. If no workbook
                        ' is active, that value keeps whatever it held before, and logging still
                        ' goes ahead with the rest.
                        Try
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
                        Call TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                Try
                ' The new sheet becomes the active sheet. Every ActiveSheet reference from here to
                ' the end therefore targets it, so nothing may activate another sheet in between.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_GST"
                Catch ex As Exception
                    ' If the name is already taken, the current second is appended, for example
                    ' "Mst_LM_GST_37", and counted on while that name is taken too.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_GST_" & Now.Second)
                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception

                End Try
                Dim objQueryTable As QueryTable
                ' A QueryTable given an ADO recordset as its connection writes the field names as
                ' row 1 and the rows beneath, starting at A1. Refresh is what actually copies the
                ' data.
                objQueryTable = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=oRs1, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet
                objQueryTable.Refresh()
                Finally
                    ' The Finally closes the recordset and connection whether or not the sheet was
                    ' filled. The recordset is not read after this point.
                    oRs1.Close()
                    oConn1.Close()
                    oConn1 = Nothing
                End Try

                '        'Formatting Part '        
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet _
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection _
                    .End(XlDirection.xlToRight)).Select()
                    ' Stripping "$" from the header row and then writing the thirteen names in the
                    ' order of strFields4 gives fixed headers, whatever names the driver returned.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart _
                    , SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False _
                    , ReplaceFormat:=False)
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

                    ' Selecting row 2 before setting FreezePanes freezes exactly row 1, so the
                    ' headers stay visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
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
                            ' AutoFilter on A1 applies to the contiguous block of data written by
                            ' the QueryTable, with row 1 as the filter headers.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try
                        Try

                            Call HormoniseColName()
                            Call HormoniseWorksheetName()

                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' When formatting fails, the data sheet is kept as it is. Only the progress
                    ' display is closed and alerts are turned back on.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                ' This is the normal end of the import. The progress display is closed after all
                ' formatting has been attempted.
                Call EndProgressBar()
            Catch ex As Exception
                ' Any other failure inside the import shows the exception text to the user instead
                ' of the fixed connection message.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception

        End Try
    End Sub
End Class
