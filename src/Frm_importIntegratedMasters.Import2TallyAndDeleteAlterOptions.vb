' Sends an XML request to a Tally server on this machine's IPv4 address at port 9000, checks the
' reply for rejection markers and then shows a result message chosen from form-level status flags.
' Four radio-button handlers refill the chkl_Masters checklist with the names of active-workbook
' sheets that contain a keyword, then call SelectAll on it. ListOfLedgers opens an ODBC data
' source picked by process bitness and queries all ledger names. It loads them into a new
' worksheet through a QueryTable, formats the sheet and saves the workbook. Failure paths stop the
' progress display before showing a message and leaving.
Imports System.Net
Imports System.IO
Imports WinForms = System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Posts XMLData and reads Tally's reply. Each failure path calls EndPrb, shows a message box
    ''' and exits, so the status messages at the end appear only after a reply that has neither
    ''' rejection marker and that parses as XML.
    ''' </summary>
    Private Sub TallyPushData_Import2Tally(ByVal XMLData As String)
        Dim objRequest As WebRequest = Nothing
        Dim StrXml As String = ""
        StrXml = XMLData

        Try
            Dim strHostName As String
            Dim strIPAddress As String
            ' Resolves the host name and takes its first IPv4 address. If there is none,
            ' FirstOrDefault gives Nothing and the concatenation leaves the URL with an empty
            ' host.
            strHostName = System.Net.Dns.GetHostName()
            Dim iphe As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(strHostName)
            strIPAddress = iphe.AddressList.FirstOrDefault(Function(ip) ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork)?.ToString()
            objRequest = WebRequest.Create("http://" & strIPAddress & ":9000")
        Catch ex As Exception
            ' Reached when the host lookup or WebRequest.Create throws.
            EndPrb()
            WinForms.MessageBox.Show("Unable to connect to the tally server", "Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
            Exit Sub
        End Try

            ' This runs outside both Try blocks. The routine has already returned if the address
            ' lookup above failed.
            CType(objRequest, HttpWebRequest).UserAgent = ".NET Framework Example Client"
            ' The body is UTF-8 bytes, and ContentLength is the byte count rather than the
            ' character count; for example "₹" is one character but three bytes.
            objRequest.Method = "POST"
            Dim myData As String = StrXml
            Dim byteData() As Byte = System.Text.UTF8Encoding.UTF8.GetBytes(myData)
            objRequest.ContentType = "application/strXml-www-form-urlencoded"
            objRequest.ContentLength = byteData.Length
            Dim objStream As Stream
            Try
                ' The request stream must be written and closed before GetResponse sends the
                ' request.
                objStream = objRequest.GetRequestStream()
                objStream.Write(byteData, 0, byteData.Length)
                objStream.Close()
            Dim objResponse As WebResponse = objRequest.GetResponse()
            Dim StrResponse As String = CType(objResponse, HttpWebResponse).StatusDescription.ToString
            objStream = objResponse.GetResponseStream()
            Dim objSR As StreamReader = New StreamReader(objStream)
            Dim StrResult As String = objSR.ReadToEnd.ToString
            ' Compares the whole reply to an exact string that includes the trailing CRLF, so any
            ' other spacing does not match and falls through to the marker checks. exitStatusG is
            ' set True only on this path.
            If StrResult = "<RESPONSE>Unknown Request, cannot be processed</RESPONSE>" & vbCrLf Then
                objSR.Close()
                objResponse.Close()
                EndPrb()
                exitStatusG = True
                WinForms.MessageBox.Show("Unknown Request, cannot be processed.", "Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim intLinePos As Integer = 0
            ' InStrRev returns the 1-based position of the last "<LINEERROR>", or 0 when the tag
            ' is absent.
            intLinePos = InStrRev(StrResult, "<LINEERROR>")
            Dim IsCreated As Boolean
            Dim StrResultCheck As String = Nothing
            Dim linerror As String = Nothing
            linerror = ""
            Dim dt As New DataTable
            StrResultCheck = StrResult
            ' Any ERRORS count above 0 sets IsCreated, with or without a LINEERROR tag.
            IsCreated = System.Text.RegularExpressions.Regex.IsMatch(StrResultCheck, "<ERRORS>[1-9]")
            Dim ColumnCount As Integer = 1
            Dim ColumnCountXml As Integer = 1
            Dim XmlColumnName As String = Nothing
            ' If either marker is present, this block is skipped: the reply is not parsed and the
            ' Else branch below closes the reader and reports the rejection.
            If intLinePos = 0 And IsCreated = False Then
                ' ReadXml loads the reply into a DataSet. A reply that yields no tables makes
                ' Tables(0) throw, which takes the same exit as a parse error.
                Try
                    Dim ds As New DataSet
                    Dim s As New StringReader(StrResult)
                    ds.ReadXml(s)

                    dt = ds.Tables(0)
                Catch ex As Exception
                    objSR.Close()
                    objResponse.Close()
                    EndPrb()
                    WinForms.MessageBox.Show("Please check tally.imp file for details", "Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
                    Exit Sub
                End Try
                ' The reader, stream and response are closed here only after a successful parse;
                ' the error exits close the reader and response themselves.
                objSR.Close()
                objStream.Close()
                objResponse.Close()
                byteData = Nothing
                StrResponse = Nothing
                StrResult = Nothing
                StrResponse = Nothing
                objStream = Nothing
                EndPrb()
                Try
                    ' Brings the matching Excel window to the front. Errors, such as no window
                    ' with that title, are swallowed.
                    AppActivate("Microsoft excel")
                Catch ex As Exception
                End Try

            Else
                objSR.Close()
                objResponse.Close()
                EndPrb()
                WinForms.MessageBox.Show("Please check tally.imp file for details", "Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch ex As Exception
            EndPrb()
            WinForms.MessageBox.Show("Unable to connect to the tally server", "Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' The flags are strings compared with "True" and checked in order, so only the first match
        ' is reported. For example, with both DeleteLedgers_Status and DeleteStockItems_Status set
        ' to "True", only the ledger message appears; with none set, the rename message appears.
        If DeleteLedgers_Status = "True" Then
            WinForms.MessageBox.Show("Specified ledgers (" & CountOfDeletedLedgers & ") are deleted successfully.", "Delete Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
        ElseIf AlterParentAsPerLedgers_Status = "True" Then
            WinForms.MessageBox.Show("Specified parent altered successfully.", "Parent", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
        ElseIf DeleteStockItems_Status = "True" Then
            WinForms.MessageBox.Show("Specified stock items (" & CountOfDeletedStockItems & ") are deleted successfully.", "Delete StockItems", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
        ElseIf AlterStockGrpAsPerStockItems_Status = "True" Then
            WinForms.MessageBox.Show("Specified stock group altered successfully.", "StockGroup", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
        Else
            WinForms.MessageBox.Show("LedgerNames altered successfully.", "Ledgers", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Lists the sheets whose names contain "Ledger" (a case-sensitive match). Each sheet is
    ''' selected in turn so its name can be read from ActiveSheet, which leaves the last worksheet
    ''' active afterward.
    ''' </summary>
    Private Sub Rb_DeleteLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DeleteLedgers.CheckedChanged

        If Rb_DeleteLedgers.Checked = True Then
            chkl_Masters.Items.Clear()
            Dim itm As Integer = 0
            itm = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For x As Integer = 1 To itm
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(x).Select()
                Dim s As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                If s.Contains("Ledger") Then
                    chkl_Masters.Items.Add(s)
                End If
            Next
            SelectAll(chkl_Masters)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same "Ledger" filter and sheet walk as the delete-ledgers option.
    ''' </summary>
    Private Sub Rb_AlterParentsOfLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_AlterParentsOfLedgers.CheckedChanged
        If Rb_AlterParentsOfLedgers.Checked = True Then
            chkl_Masters.Items.Clear()
            Dim itm As Integer = 0
            itm = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For x As Integer = 1 To itm
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(x).Select()
                Dim s As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                If s.Contains("Ledger") Then
                    chkl_Masters.Items.Add(s)
                End If
            Next
            SelectAll(chkl_Masters)
        End If
    End Sub

    ''' <summary>
    ''' Lists the sheets whose names contain "StockItems", walking and selecting every worksheet in
    ''' the same way.
    ''' </summary>
    Private Sub Rb_DeleteStockItems_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DeleteStockItems.CheckedChanged
        If Rb_DeleteStockItems.Checked = True Then
            chkl_Masters.Items.Clear()
            Dim itm As Integer = 0
            itm = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For x As Integer = 1 To itm
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(x).Select()
                Dim s As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                If s.Contains("StockItems") Then
                    chkl_Masters.Items.Add(s)
                End If
            Next
            SelectAll(chkl_Masters)
        End If
    End Sub
    ''' <summary>
    ''' Lists the sheets whose names contain "StockGroup", walking and selecting every worksheet in
    ''' the same way.
    ''' </summary>
    Private Sub Rb_AlterStockGrp4StockItems_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_AlterStockGrp4StockItems.CheckedChanged
        If Rb_AlterStockGrp4StockItems.Checked = True Then
            chkl_Masters.Items.Clear()
            Dim itm As Integer = 0
            itm = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For x As Integer = 1 To itm
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(x).Select()
                Dim s As String = Globals.ThisAddIn.Application.ActiveSheet.Name

                If s.Contains("StockGroup") Then
                    chkl_Masters.Items.Add(s)
                End If
            Next
            SelectAll(chkl_Masters)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new sheet of all ledger names pulled from Tally over ODBC, with screen updating and
    ''' alerts turned off while it runs.
    ''' </summary>
    Private Sub ListOfLedgers()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim QueryText As String
        QueryText = Nothing

        Dim Cn As Object = Nothing
        Dim Rs As Object = Nothing
        Try
            Dim aft As Excel.QueryTable
            STartProgressBar()
            Dim aftIntegration As Excel.QueryTable
            Dim y As Integer
            y = 1
            Try
                ' An IntPtr.Size of 4 means a 32-bit process and 8 means a 64-bit one, so the DSN
                ' matches the driver's bitness. With any other size, Cn stays Nothing.
                If System.IntPtr.Size = 4 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then
                    ' 64-bits
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                WinForms.MessageBox.Show("Tally is not Connected.", "eCAAT", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try

                Rs = CreateObject("ADODB.Recordset")
                ' Uses the ADO constants 3 = adUseClient for the cursor location, then 1 =
                ' adOpenKeyset and 3 = adLockOptimistic when opening the recordset.
                Rs.CursorLocation = 3
                Rs.Open("Select $Name As [Name] From ListofAllLedgers Order By $Name", Cn, 1, 3)

                Try
                    ' HttpReplace runs on both the success and failure paths; on the success path
                    ' its errors are ignored.
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                If Cn IsNot Nothing Then Cn.Close()
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                WinForms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active. If the name "LedgersList" is already taken,
            ' the current millisecond is appended, for example "LedgersList_417".
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgersList"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LedgersList" & "_" & Now.Millisecond
            End Try


            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Adds a QueryTable at A1 of the active sheet, found by its index, bound to the open
            ' recordset. Refresh copies the rows onto the sheet.
            aft = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New System.Data.DataSet
            aft.Refresh()
            ' The recordset and connection are closed only after Refresh has pulled the rows.
            Rs.Close()
            Cn.Close()
            Cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the header row from A1 rightward to the last contiguous filled cell and
                ' removes "₹" from those header cells only.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="₹", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes is set, so row 1 is frozen and the header
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                ' Saves the workbook. A formatting error calls EndProgressBar inside the Catch,
                ' and the call after it runs again either way.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Catch ex As Exception
                EndProgressBar()
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' A State of 0 is adStateClosed, so only objects that are still open get closed here.
            If Rs IsNot Nothing AndAlso Rs.State <> 0 Then Rs.Close()
            If Cn IsNot Nothing AndAlso Cn.State <> 0 Then Cn.Close()
            EndProgressBar()
            WinForms.MessageBox.Show("Unable to create the ledger list.", "eCAAT", WinForms.MessageBoxButtons.OK, WinForms.MessageBoxIcon.Information)
        End Try

    End Sub

End Class
