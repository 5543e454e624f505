' Fetches an XML response, loads it into the grid Dgv_Display, and exports the grid to a new,
' formatted Excel worksheet. Rerun_TransHoliday puts gReSecFld into RequestXML before calling
' Response_TallyRequest. It reads each field of the ENVELOPE element into its own list, then
' rebuilds one grid row per voucher date by pairing list entries at the same index. The grid is
' copied through the clipboard into a sheet added after the active one. That sheet is then
' aligned, stripped of some columns by header text, and deleted again if its first cell tests as
' empty.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Math
Partial Public Class Frm_TransHoliday
    Inherits System.Windows.Forms.Form

#Region "Re Run"
    ''' <summary>
    ''' Every exit path calls EndProgressBar to match the STartProgressBar call. The early exits
    ''' also set ScreenUpdating back to True, so Excel does not stay frozen after an error or an
    ''' empty result.
    ''' </summary>
    Public Sub Rerun_TransHoliday()
        ' This outer handler catches anything the inner blocks let through, mostly sheet creation,
        ' header writing and clipboard steps that have no handler of their own. It shows the
        ' message and ends the run.
        Try
            STartProgressBar()
            Dim tallydata As String = Nothing
            RequestXML = Nothing
            Try
                ' RequestXML is cleared and then filled from gReSecFld before
                ' Response_TallyRequest runs. The string that call returns is the only data source
                ' for the rest of the method.
                RequestXML = gReSecFld
                tallydata = Nothing
                tallydata = Response_TallyRequest()
                Try
                    ' Every "?" is stripped from the whole response before parsing, including any
                    ' inside text values. If the response is Nothing, Replace throws and the empty
                    ' Catch lets execution go on.
                    tallydata = tallydata.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    ' A failure in HttpReplace is swallowed, so it cannot be mistaken for a
                    ' connection error by the surrounding handler.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed request ends the run here, before any grid row or worksheet has been
                ' created.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try
            Try
                ' HttpReplace is called a second time on the normal path, outside the connection
                ' handler. Any error it raises is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try
            ' For strings, VB's = Nothing test also holds for "", so both a missing and an empty
            ' response end the run quietly without a message.
            If tallydata = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            ''Reading data from XML
            Try
                Dim xmlDoc As XmlDocument = New XmlDocument()
                Try
                    ' The response is parsed straight from memory first. If that parse throws, the
                    ' raw text goes to GetNewXMLFile and the fixed file test_Db.XML under
                    ' pfFolderPath is loaded instead. If that load also fails, the enclosing Catch
                    ' reports it.
                    xmlDoc.Load(New IO.StringReader(tallydata)) 'load the xml string
                Catch ex As Exception
                    GetNewXMLFile(tallydata)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The path is absolute, so it matches only when the document root is named
                ' ENVELOPE. The outer loop therefore runs at most once. With any other root it
                ' runs zero times, no row is added, and the later "No Records" message is shown.
                Dim prodNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim VDate As String = Nothing
                Dim LastFromDate As String = Nothing
                ' Each field gets its own ArrayList. The grid loop below joins the i-th entries of
                ' all lists into one row, so the values line up only if each element appears once
                ' per voucher, in the same order.
                Dim ArrVDate As New ArrayList
                Dim VVoucherType As String = Nothing
                Dim ArrVVoucherType As New ArrayList
                Dim VReason As String = Nothing
                Dim arrVReason As New ArrayList
                Dim VLedger As String = Nothing
                Dim ArrVLedger As New ArrayList
                Dim ManualS As String = Nothing
                Dim arrManualS As New ArrayList
                Dim VType As String = Nothing
                Dim ArrVType As New ArrayList
                Dim VNO As String = Nothing
                Dim ArrVNO As New ArrayList
                Dim Amt As String = Nothing
                Dim ArrAmt As New ArrayList
                Dim AuditS As String = Nothing
                Dim ArrAuditS As New ArrayList
                Dim AuditN As String = Nothing
                Dim ArrAuditN As New ArrayList
                Dim VAccount As String = Nothing
                Dim ArrVAccount As New ArrayList
                Dim VDrVal As String = Nothing
                Dim ArrVDrVal As New ArrayList
                Dim VCrVal As String = Nothing
                Dim ArrVCrVal As New ArrayList
                For Each Detail As XmlNode In prodNodes
                    ' These queries are relative to ENVELOPE, so only direct children are
                    ' collected. The two value queries further down reach one level deeper, into
                    ' DSPVCHEXPLVALUE.
                    Dim SubDetailsNodes As XmlNodeList = Detail.SelectNodes("DSPVCHDATE")
                    For Each SubDetails As XmlNode In SubDetailsNodes
                        Try
                            VDate = SubDetails.InnerText
                            ArrVDate.Add(VDate)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes1 As XmlNodeList = Detail.SelectNodes("DSPHOLIDAYVCHDAY")
                    For Each SubDetails1 As XmlNode In SubDetailsNodes1
                        Try
                            VVoucherType = SubDetails1.InnerText
                            ArrVVoucherType.Add(VVoucherType)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes2 As XmlNodeList = Detail.SelectNodes("DSPHOLIDAYVCHREASON")
                    For Each SubDetails2 As XmlNode In SubDetailsNodes2
                        Try
                            VReason = SubDetails2.InnerText
                            arrVReason.Add(VReason)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes3 As XmlNodeList = Detail.SelectNodes("TNETSAHOLIDAYVCHPARTICULARS")
                    For Each SubDetails3 As XmlNode In SubDetailsNodes3
                        Try
                            VLedger = SubDetails3.InnerText
                            ArrVLedger.Add(VLedger)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes4 As XmlNodeList = Detail.SelectNodes("TNETSAVCHMANUALSAMPLING")
                    For Each SubDetails4 As XmlNode In SubDetailsNodes4
                        Try
                            ManualS = SubDetails4.InnerText
                            arrManualS.Add(ManualS)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes5 As XmlNodeList = Detail.SelectNodes("DSPVCHTYPE")
                    For Each SubDetails5 As XmlNode In SubDetailsNodes5
                        Try
                            VType = SubDetails5.InnerText
                            ArrVType.Add(VType)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes6 As XmlNodeList = Detail.SelectNodes("DSPVCHNUMBER")
                    For Each SubDetails6 As XmlNode In SubDetailsNodes6
                        Try
                            VNO = SubDetails6.InnerText
                            ArrVNO.Add(VNO)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes7 As XmlNodeList = Detail.SelectNodes("TNETSAHOLIDAYVCHAMOUNT")
                    For Each SubDetails7 As XmlNode In SubDetailsNodes7
                        Try
                            Amt = SubDetails7.InnerText
                            ArrAmt.Add(Amt)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes8 As XmlNodeList = Detail.SelectNodes("TNETSAVCHAUDITSTATUS")
                    For Each SubDetails8 As XmlNode In SubDetailsNodes8
                        Try
                            AuditS = SubDetails8.InnerText
                            ArrAuditS.Add(AuditS)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes9 As XmlNodeList = Detail.SelectNodes("TNETSAVCHAUDITNOTE")
                    For Each SubDetails9 As XmlNode In SubDetailsNodes9
                        Try
                            AuditN = SubDetails9.InnerText
                            ArrAuditN.Add(AuditN)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes10 As XmlNodeList = Detail.SelectNodes("DSPVCHEXPLACCOUNT")
                    For Each SubDetails10 As XmlNode In SubDetailsNodes10
                        Try
                            VAccount = SubDetails10.InnerText
                            ArrVAccount.Add(VAccount)
                        Catch ex As Exception

                        End Try
                    Next
                    ' The debit and credit values sit inside DSPVCHEXPLVALUE, which is why these
                    ' two queries use a two-step path.
                    Dim SubDetailsNodes11 As XmlNodeList = Detail.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLDRAMTEXCELEXPORT")
                    For Each SubDetails11 As XmlNode In SubDetailsNodes11
                        Try
                            VDrVal = SubDetails11.InnerText
                            ArrVDrVal.Add(VDrVal)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim SubDetailsNodes12 As XmlNodeList = Detail.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLCRAMTEXCELEXPORT")
                    For Each SubDetails12 As XmlNode In SubDetailsNodes12
                        Try
                            VCrVal = SubDetails12.InnerText
                            ArrVCrVal.Add(VCrVal)
                        Catch ex As Exception

                        End Try
                    Next
                    ' The row count comes from the number of DSPVCHDATE nodes alone. If another
                    ' list is shorter, indexing past its end throws and the per-cell Catch leaves
                    ' that cell blank; extra entries in a longer list are ignored. Example: 5
                    ' dates and 3 amounts give 5 rows, and rows 4 and 5 have no amount.
                    For i As Integer = 0 To SubDetailsNodes.Count - 1
                        ' Rows.Add appends one row, and RowCount - 1 then addresses that new last
                        ' row for every cell write in this pass.
                        Dgv_Display.Rows.Add()
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ArrVDate(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ArrVVoucherType(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = arrVReason(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ArrVLedger(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = arrManualS(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ArrVType(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ArrVNO(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' The amount is placed by sign text. Any value containing "-" goes to
                            ' grid column 7, and all others go to column 8. For example,
                            ' "-1500.00" lands in column 7 and "1500.00" in column 8.
                            If ArrAmt(i).Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = ArrAmt(i)
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = ArrAmt(i)
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = ArrAuditS(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = ArrAuditN(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(11).Value = ArrVAccount(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(12).Value = ArrVDrVal(i)
                        Catch ex As Exception

                        End Try
                        Try
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(13).Value = ArrVCrVal(i)
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' A parse or grid failure ends the run before any worksheet is added.
                EndProgressBar()
                MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ''''Exporting to Excel

            GFName = "Trans_Holiday"

            ' An empty grid means no sheet is created at all.
            If Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Transactions on Holidays: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' The new sheet is added After the currently active sheet, since the second argument
            ' of Worksheets.Add is After. Excel activates the added sheet, so every later
            ' ActiveSheet call targets it.
            Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
            Dim Sheetname As String = GFName
            Try
                ' The sheet name comes from ListOfSheetNames(GFName). If that call or the rename
                ' fails, the sheet keeps the name Excel gave it.
                Dim activeSheetName As String = ListOfSheetNames(Sheetname)
                Globals.ThisAddIn.Application.ActiveSheet.Name = activeSheetName
            Catch

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's header texts. Excel columns are 1-based, so grid column t is
            ' written to sheet column t + 1.
            For t As Integer = 0 To Dgv_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, (t + 1)) = Dgv_Display.Columns(t).HeaderText.ToString()
            Next
            Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = Missing.Value
            Dim wSheet As Object = xlSheet
            wSheet.Range("A1", misValue).EntireRow.Font.Bold = True
            '//Clipboard
            Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Dgv_Display.SelectAll()
            ' All grid cells are copied as tab-separated Unicode text and placed on the system
            ' clipboard. This replaces whatever the user had there, and the clipboard is cleared
            ' again after the paste.
            Dim formatted As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(formatted, TextDataFormat.UnicodeText)
            ' The paste range starts at A2 and ends at the column letter for ColumnCount, on row
            ' RowCount + 1, because one row is taken by the headers. With 10 grid rows, the range
            ' ends on row 11.
            wSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()
            wSheet.Paste()
            Clipboard.Clear()

            wSheet = Nothing
            ' After xlSheet is released, every later step reaches the sheet again through
            ' Globals.ThisAddIn.Application.ActiveSheet instead of the released reference.
            releaseObject1(xlSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            ' After autofit, any column wider than 80 is capped at 80 and set to wrap text. This
            ' keeps long text values from producing very wide columns.
            For col = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select
            Next
            Try
                ' These fixed column letters are aligned before the header-based deletions below
                ' run. The deletions then shift columns left, so the alignment may no longer sit
                ' on the same data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("I2:K2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("L2:M2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are scanned from 50 down to 1 so that deleting a column does not shift
                ' any column still waiting to be checked. Only the first 50 header cells are
                ' examined. Four header names cause deletion, and "Transaction Value" only gets
                ' the Comma style.
                For colNo = 50 To 1 Step -1
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colNo).Value = "Sampling" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colNo).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colNo).Value = "Account" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colNo).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colNo).Value = "Dr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colNo).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colNo).Value = "Cr Export" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colNo).Select
                        Globals.ThisAddIn.Application.Selection.Delete
                    End If
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colNo).Value = "Transaction Value" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(colNo).Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
                ' Column G is read after the deletions, so the data that lands there depends on
                ' how many deleted columns lay to its left. xlPart removes every hyphen anywhere
                ' in the column, including the header cell. For example, "-1500.00" becomes
                ' "1500.00".
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
     :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
     ReplaceFormat:=False)
            Catch ex As Exception

            End Try
            Try
                ' G and H are right-aligned again after the deletions, which have changed what
                ' those letters hold.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                ' Both calls run after all column changes. An error in either one is ignored, and
                ' the rest of the cleanup still runs.
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' DisplayAlerts is turned off so the Delete below runs without Excel's confirmation
            ' prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' VariantType.Empty has the value 0 here, and an empty late-bound cell compares
                ' equal to it. The sheet to delete is looked up by GFName, not through
                ' ActiveSheet. Any failure in this block is swallowed.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                    EndProgressBar()
                    MessageBox.Show("Transactions on Holidays: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try
            ' Alerts and screen updating are turned back on at the end of the normal path, whether
            ' or not the sheet was deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()
        Catch ex As Exception
            ' This handler ends the progress bar, reports the message and turns screen updating
            ' back on, so the user is not left with a frozen Excel window.
            EndProgressBar()
            MessageBox.Show("Transactions on Holidays: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Exit Sub
        End Try
    End Sub
#End Region
End Class
