' Pulls ledger contact fields from a Tally company through an ODBC DSN and lays them out on a new
' Excel worksheet as a formatted, filterable table. LM_ContactDetails opens an ADODB connection
' whose DSN depends on process bitness and runs a SELECT over the Ledger table. It hands the open
' recordset to an Excel QueryTable, which writes the rows starting at A1. If the connection or the
' query fails, it ends the progress display, restores screen updating, shows a message and
' returns. Once the data lands, it rewrites the header row with fixed names, aligns columns,
' freezes the header and adds an AutoFilter, then runs the shared HormoniseColName and
' HormoniseWorksheetName steps.
Imports System.Data
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_Tab.CustomTabControl
Imports System.Linq
Imports System.Management
Imports Microsoft.VisualBasic.FileIO
Imports itextsharp.text
Imports itextsharp.text.pdf
Imports System.Windows.Forms
Imports System.Math
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Net.Mail
Imports System.Net.NetworkInformation
Imports Microsoft.Win32.TaskScheduler
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Reflection.Emit
Imports System.Web
Imports System.Web.Script.Serialization
Imports WINCER_PF

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "Audit Report Mapping"
    ''' <summary>
    ''' Everything runs against the active workbook, and every step after the new sheet is added
    ''' works through ActiveSheet or Selection, so that sheet must stay active until the method
    ''' ends.
    ''' </summary>
    Sub LM_ContactDetails()
        ' Screen updating and alerts stay off for the whole extraction; the early-exit paths turn
        ' screen updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim connsn As Object = Nothing
        Dim oReadRst As Object = Nothing
        Try
            Try


                Dim fildnames As String = Nothing
                Dim tbnames As String = Nothing

                ' The seven aliased fields must keep this order, because the header cells written
                ' later are assigned by fixed column position 1 to 7.
                fildnames = "$Name As [LedgerName], $LedgerContact As [ContactPerson], $LedgerPhone As [PhoneNumber], $LedgerMobile As [MobileNumber], $EMail As [EMailAddress], $EmailCC As [CC_To_IfAny], $Website As [WebSite]"
                tbnames = "Ledger"

                processThread.Show("Extracting Contact Details...Please Wait")
                Dim QT As Excel.QueryTable

                Try
                    ' A 4-byte pointer means a 32-bit process and an 8-byte one a 64-bit process,
                    ' and each uses its own DSN. Any other size leaves connsn as Nothing, so the
                    ' query below fails and goes to its catch.
                    If IntPtr.Size = 4 Then
                        connsn = CreateObject("ADODB.Connection")
                        connsn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        connsn = CreateObject("ADODB.Connection")
                        connsn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End Try

                Dim c As Integer

                c = 1
                Try
                    oReadRst = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO client-side cursor location; the Open call below passes cursor
                    ' type 1 (keyset) and lock type 3 (optimistic).
                    oReadRst.CursorLocation = 3

                    oReadRst.Open("Select " & fildnames & " From " & tbnames & "" & "", connsn, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    If connsn IsNot Nothing Then connsn.Close()
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' GFName is shared state set before the sheet is created.
                GFName = "LM - ContactDetails"
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                ' Renaming throws if a sheet with this name already exists. The fallback appends
                ' the current second and passes the result through ListOfSheetNames.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_LM_ContactDetails"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("Mst_LM_ContactDetails_" & Now.Second)
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable reads straight from the open recordset, so the recordset and
                ' connection may only be closed after Refresh has written the rows.
                QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oReadRst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                ' Resets the shared DataSet to a new empty one each time this extraction runs.
                GlobalVariable1.cDs = New DataSet
                QT.Refresh()
                oReadRst.Close()
                oReadRst = Nothing
                connsn.Close()
                connsn = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' Selects from A1 to the last contiguous filled cell on the right, which is
                    ' the header row, and strips "$" from those cells. The headers are then
                    ' overwritten by name below.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "LedgerName"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "ContactPerson"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "PhoneNumber"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "MobileNumber"
                    Globals.ThisAddIn.Application.Cells(1, 5).Value = "EMailAddress"
                    Globals.ThisAddIn.Application.Cells(1, 6).Value = "CC_To_IfAny"
                    Globals.ThisAddIn.Application.Cells(1, 7).Value = "WebSite"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' header row 1 stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' Autofit runs a second time because bolding and centring the header can widen
                    ' it.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                    Try

                        ' Columns A and B (ledger name and contact person) are left-aligned, C and
                        ' D (phone and mobile) are right-aligned, and E to G (email, CC and
                        ' website) are left-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                        Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter on A1 applies to the contiguous region around it, so it
                            ' covers the whole imported table.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try
                        Try
                            ' Failures in these shared steps are ignored, so the sheet keeps
                            ' whatever names it already has.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                If oReadRst IsNot Nothing Then oReadRst.Close()
                If connsn IsNot Nothing Then connsn.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception

        End Try

    End Sub

#End Region


End Class
