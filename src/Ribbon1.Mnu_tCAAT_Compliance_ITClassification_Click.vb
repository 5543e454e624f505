' Imports the income tax classification list over ODBC into a new worksheet when its ribbon menu
' item is clicked. Control runs through an early-exit check, a temporary save of a never-saved
' workbook, and a Yes/No prompt. It then opens an ADODB connection and recordset, fills the
' activity-log fields and binds the recordset to a QueryTable on a fresh sheet. After the refresh,
' the header row and the exemption flag column are rewritten and the sheet is formatted. Screen
' updating and alerts are switched off for the import and restored on every exit path that passes
' through the prompt. A usage event is posted in the background when the handler finishes normally
' or after a caught error.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Net.Http
Imports Newtonsoft
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System
Imports System.ComponentModel
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Drawing
Imports System.Net.Mail
Imports System.Management
Imports System.Diagnostics
Imports System.IO.IsolatedStorage
Imports System.Windows.Forms
Imports Microsoft

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Any exception escaping the inner blocks is caught by the outermost Try with no message, and
    ''' control still reaches the usage-event call at the end.
    ''' </summary>
    Private Sub Mnu_tCAAT_Compliance_ITClassification_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Classification.Click

        Try

            TallyCrush()
            ' CrushTally is read right after TallyCrush() runs; a "Yes" value ends the handler
            ' before any application setting is changed, and the usage event is not sent.
            If CrushTally = "Yes" Then Exit Sub

            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Dim FPath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A FullName without a path separator means the workbook has never been saved, so
                ' only that case is saved to the per-user temporary folder. A failed save is
                ' ignored and the import continues.
                If FPath.Contains("\") Or FPath.Contains("/") Then

                Else

                    ' The date and time to the millisecond are appended to avoid name clashes in the temp
                    ' folder.
                    Dim T_FNac As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' A workbook named Book1 becomes Book1_ followed by the yyyyMMdd_HHmmss_fff
                    ' stamp and then ".xlsx". With DisplayAlerts off, Excel shows no prompts
                    ' during the save.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\WINCER\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & T_FNac & ".xlsx", XlFileFormat.xlOpenXMLWorkbook)

                End If
            Catch ex As Exception

            End Try

            ' Answering No restores both application flags and leaves before any connection object
            ' is created.
            If MessageBox.Show("Do you want to import ""Income Tax Classifications"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            Dim obCN, obRs As Object
            Try
                Dim sysFld As String = Nothing
                Dim Venwzs As String = Nothing

                ' Fields without an alias come back with a leading "$" in their headers, which is
                ' stripped later. The aliased fields get readable headers directly.
                sysFld = "$Name,$Category,$TaxType as [Tax Type],$Section,$ExemptionSection as [Exemption Section],$DeductionSection as [Deduction Section],$IsITExempted as [IS IT Exempted]"
                Venwzs = "IncomeTaxClassificationList"
                STartProgressBar()
                Dim qtBom1 As QueryTable

                ' Create OBJ Connection
                obCN = Nothing
                obRs = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. A separate DSN
                    ' is used for each, so the bitness of the ODBC driver matches the host Excel
                    ' process.
                    If IntPtr.Size = 4 Then

                        ' Here we know we're running in a 32-bit process.
                        obCN = CreateObject("ADODB.Connection")
                        obCN.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then

                        ' Here we know we're running in a 64-bit process.
                        obCN = CreateObject("ADODB.Connection")
                        obCN.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Before the message, the progress bar is closed and screen updating and
                    ' alerts are restored so Excel is not left frozen.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


                Dim CommandTimeOut As Integer = 1
                Try

                    obRs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is a client-side cursor. In the Open call, 1 is a keyset
                    ' cursor and 3 is optimistic locking.
                    obRs.CursorLocation = 3

                    obRs.Open("Select " & sysFld & " from  " & Venwzs & " ", obCN, 1, 3)

                    Try

                        HttpReplace()

                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' The connection may already be open when only the query fails, so it is
                    ' closed before leaving.
                    If obCN IsNot Nothing Then obCN.Close()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try

                    HttpReplace()
                Catch ex2 As Exception
                End Try


                GFName = "IT Classification"

                Try
                    ' When the rerun flag is "Yes", Exit Try skips all activity-log bookkeeping
                    ' and goes straight to creating the sheet.
                    If TCAAT_Rerun_Status = "Yes" Then
                        Exit Try
                    End If


                    Try

                        GetCompanyName()

                    Catch ex2 As Exception

                    End Try
                    ' These fields are assigned just before TCAAT_AddTo_Table(1). Each workbook
                    ' lookup has its own Try, so a failure such as having no active sheet only
                    ' leaves that one field unchanged.
                    ALgReActualFuncName = "IT Classification"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try

                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name

                    Catch ex2 As Exception
                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Catch ex2 As Exception
                    End Try
                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

                    Catch ex2 As Exception
                    End Try

                    ALgReintFld = "Classification"

                    TCAAT_AddTo_Table(1)

                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet active. Every later ActiveSheet, Cells and
                ' Selection reference depends on it staying active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_IncomeTaxClassifyList"
                Catch ex As Exception
                    ' Renaming fails if a sheet of that name already exists; the fallback appends
                    ' Now.Millisecond (0 to 999), for example "Mst_IncomeTaxClassifyList_457". A
                    ' clash there too falls to the outer catch.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_IncomeTaxClassifyList" & "_" & Now.Millisecond
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable is bound to the open recordset at A1. Refresh writes the headers
                ' and rows, and only after that can the connection be closed.
                qtBom1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=obRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet
                qtBom1.Refresh()
                obCN.Close()
                obCN = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' Selects the contiguous header cells from A1 to the right and removes every
                    ' "$" from them.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' The headers are overwritten by position, so this order must match the field
                    ' order in the select list.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Category"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Tax Type"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Section"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Exemption Section"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Deduction Section"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Is IT Exempted"

                    ' The selection runs from G2 down to the last contiguous value in the
                    ' exemption flag column.
                    Globals.ThisAddIn.Application.Cells(2, 7).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    ' "-1" must be replaced before "1". Otherwise the partial match would turn -1
                    ' into "-Yes". With this order, -1 and 1 become Yes and 0 becomes No.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes the header row above it.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select
                        ' Toggles the AutoFilter on the header block. A failure here is ignored so
                        ' formatting continues.
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception

                    End Try


                    Try

                        HormoniseColName()


                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A formatting failure still closes the progress bar and restores alerts. Data
                    ' already written stays on the sheet.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' obCN is set to Nothing after the normal close, so it is closed here only when an
                ' error came before that point.
                If obCN IsNot Nothing Then obCN.Close()
            End Try
            ' Reached after both normal completion and caught errors inside the import block,
            ' leaving Excel interactive again.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
        End Try
        Try
            ' Task.Run sends the menu, group and parent-menu labels without waiting for the
            ' result. The early Exit Sub paths never reach this call.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Income Tax - " & Mnu_TCAAT_Classification.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_IncomeTax.Label))
        Catch ex As Exception

        End Try

    End Sub
End Class
