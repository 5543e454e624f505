' Handles option toggles on the ledger voucher form and fills a voucher-type checklist from an
' ODBC data source. The checkbox and radio-button handlers keep dependent controls in step:
' ledger-wise mode forces the opening/closing balance option on, and that option stays enabled
' only while the picked dates match the period text boxes. LoadVchType1 opens an ADO connection
' whose DSN depends on process bitness and queries the voucher types that have vouchers. It puts
' the rows on a temporary worksheet through a QueryTable, reads them back through the clipboard
' into the checklist, then deletes the sheet. Excel screen updating and alerts are switched off
' during the load and turned back on before each exit.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Excel.Extensions
Imports Microsoft.VisualBasic.Logging
Imports WINCER_PF
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing
Imports WINCER_GRD.GridControl
Imports WINCER_GRD.GridControl.GridMessageBox
Imports WINCER_GRD.GridControl.GridPopup
Imports WINCER_GRD.GridControl.GridTally
Imports WINCER_GRD.GridControl.GrdHTTPput
Imports System.Xml.XPath
Imports System.Net.Http
Imports System.Net.Security
Imports System.IO.Compression
Imports System.Data.OleDb
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports Mixpanel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Data.Odbc
Imports System.Drawing.Printing
Imports WINCER_TAB.CustomTabControl
Imports Newtonsoft.Json.Linq
Imports System.Windows.Forms.DataVisualization.Charting
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Net.Mail
Imports System.Windows.Forms.DataVisualization
Imports System.Data.SqlClient

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grp_SavedLocation As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The two date pickers are compared with the period text boxes to decide whether the
    ''' opening/closing balance option may be used.
    ''' </summary>
    Friend WithEvents Input_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Input_StrDate As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Turning ledger-wise mode on also ticks the opening/closing balance option, and turning it
    ''' off clears that option and hides the saved-location group.
    ''' </summary>
    Private Sub Chk_Ledgerwise_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Ledgerwise1.CheckedChanged


        If Chk_Ledgerwise1.Checked = True Then
            Chk_OpBalClsBal1.Checked = True

            ' The saved-location group is shown only when the ledger list holds more than 255
            ' items; at 255 or fewer it keeps its current visibility.
            If Chk_SelectLedger1.Items.Count > 255 Then
                Grp_SavedLocation.Visible = True
            End If
        Else
            Chk_OpBalClsBal1.Checked = False
            Grp_SavedLocation.Visible = False
        End If


        Try
            ' The pickers' dates are compared with the text boxes' contents. When both match, the
            ' balance option is enabled; on any mismatch it is unchecked and disabled. If
            ' comparing throws, the exception is swallowed and the state set above is kept.
            If Input_StrDate.Value = Txt_StartingPeriod1.Text And Input_EndDate.Value = Txt_EndingPeriod1.Text Then
                Chk_OpBalClsBal1.Enabled = True
            Else
                Chk_OpBalClsBal1.Checked = False
                Chk_OpBalClsBal1.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Choosing all voucher types hides the voucher-type checklist, and clearing that choice shows
    ''' it again.
    ''' </summary>
    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All1.CheckedChanged

        If Rb_Ext_All1.Checked = True Then
            Chk_Ext_VchType1.Visible = False

        ElseIf Rb_Ext_All1.Checked = False Then
            Chk_Ext_VchType1.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Choosing specific voucher types shows the checklist and then calls
    ''' SpecificVchTypeIn_InputTab.
    ''' </summary>
    Private Sub Rb_SpecificVch_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SpecificVch1.CheckedChanged

        If Rb_SpecificVch1.Checked = True Then
            Chk_Ext_VchType1.Visible = True

            Call SpecificVchTypeIn_InputTab()

        ElseIf Rb_SpecificVch1.Checked = False Then
            Chk_Ext_VchType1.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Each failure to connect or query shows a message and leaves early, after ending the progress
    ''' bar and turning screen updating and alerts back on.
    ''' </summary>
    Private Sub LoadVchType1()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Ext_VchType.Items.Clear()

        Try

            Dim OdbcCommand As String = Nothing
            Dim OdbcColumn As String = Nothing
            Dim OdbcFromTable As String = Nothing
            OdbcColumn = "$MailingName as [Mailing Name]"
            OdbcFromTable = "VoucherType"

            Dim qtLoadLedger As QueryTable
            Dim db As Object = Nothing
            Dim rs As Object = Nothing

            ' A 4-byte IntPtr means a 32-bit process and an 8-byte one a 64-bit process, and each
            ' opens its own DSN. With any other size no recordset is opened, so the QueryTable
            ' step below throws and the outer handler catches it.
            If IntPtr.Size = 4 Then
                Try
                    db = CreateObject("ADODB.Connection")
                    db.Open("DSN=TallyODBC_9000;")

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim c As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is the ADO client-side cursor, and the Open arguments 1 and
                    ' 3 ask for a keyset cursor with optimistic locking.
                    rs.CursorLocation = 3

                    ' Only voucher types whose total voucher count is above zero are returned.
                    rs.Open("Select " & OdbcColumn & " from  " & OdbcFromTable & " where $_TotalVouchers > 0", db, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try


            ElseIf IntPtr.Size = 8 Then
                Try
                    db = CreateObject("ADODB.Connection")
                    db.Open("DSN=TallyODBC64_9000;")

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim c As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3

                    rs.Open("Select " & OdbcColumn & " from  " & OdbcFromTable & " where $_TotalVouchers > 0", db, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

            End If

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' If a sheet named LoadLedger already exists the rename fails and is ignored. The
                ' code below works on the active sheet, so it still runs.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LoadLedger"
            Catch ex As Exception

            End Try

            qtLoadLedger = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()

            ' Refreshing in the foreground writes all rows to the sheet before the recordset and
            ' connection are closed on the next lines.
            qtLoadLedger.Refresh(BackgroundQuery:=False)
            rs.Close()
            rs = Nothing
            db.Close()
            db = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Strips "$" from the header row, and A1 is then overwritten with a fixed caption
                ' anyway.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                OdbcColumn = "$MailingName as [Mailing Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Mailing Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last filled cell of the block and copies it, so the
                ' names reach the clipboard as text with one name per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()


                ' Retrieve from clipboard and trim trailing empty rows
                Dim CResult As String = Clipboard.GetText
                Try
                    ' Quotes are removed and Trim drops the trailing line break. Without that, the
                    ' split below would produce an empty last entry.
                    CResult = CResult.Replace("""", "").Trim
                Catch ex As Exception
                End Try

                Dim EachLine() As String = CResult.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                ' Distinct keeps the first occurrence of each name in order. For example, "Sales",
                ' "Payment", "Sales" becomes "Sales", "Payment".
                Dim Stringlines As String() = EachLine.Distinct.ToArray

                ' An empty clipboard result adds nothing. Splitting it would otherwise add one
                ' blank item.
                If CResult = vbNullString Then
                Else
                    For Each line As String In Stringlines
                        Chk_Ext_VchType.Items.Add(line)
                    Next
                End If

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Select()
                ' Alerts are off, so the temporary sheet is deleted without a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Catch ex As Exception

                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try


            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try


        ' Screen updating and alerts are turned back on here as well, so paths that end in either
        ' catch block leave Excel usable.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
End Class
