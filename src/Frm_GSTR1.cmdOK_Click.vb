' Builds an XML export request for the GSTR-1 return from the form's period and nil-amendment
' choices, sends it through Response_TallyRequest and turns the reply into grid rows. The reply is
' stripped of question marks, encoded line breaks and quote entities, then parsed from memory or,
' failing that, from a rewritten fallback file. Each tag under the ENVELOPE root is read into its
' own list, and the lists are joined by position. Activity-log fields are taken from the request
' and the workbook before a new sheet is added, and the grid then reaches that sheet through the
' clipboard.
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class Frm_GSTR1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks the accounting program for the GSTR-1 return (report "GSTR1 Trgl", the same request the
    ''' GSTR-2 and GSTR-3B forms send for theirs), fills DGV_Display with one row per table of the
    ''' return and writes it to a new GSTR1_ sheet.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts stay off for the run, and each Exit Sub below turns them back
        ' on first, so an early exit never leaves Excel frozen.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            STartProgressBar()
            ' Only the date parts are compared, so equal start and end dates pass.
            If (Dtp_StartDate.Value.Date) > (Dtp_EndDate.Value.Date) Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim lResponse1 As String = Nothing
            ' The tick box becomes the literal Yes or No of the ShowNilAmmendments setting.
            Dim lResponse2 As String = If(Chk_Ammen_ZeroVal.Checked = True, "Yes", "No")
            ' With the custom option unchecked this stays empty, and the request carries only the
            ' nil-amendment setting.
            Dim Period As String = ""
            ' A custom period is sent as day/month/year without zero padding, as on the siblings.
            If Rb_Custom.Checked = True Then
                ' Day 5 and month 4 are sent as 5/4, not 05/04.
                Period = "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD>" &
                         "<ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD>"
            End If
            Try
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>GSTR1 Trgl</ID></HEADER>" &
                    "<BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES>" &
                    "<TDL><TDLMESSAGE><REPORT NAME=""GSTR1 Trgl"" ISMODIFY=""Yes"">" & Period &
                    "<ADD> SET: GST ShowNilAmmendments: " & lResponse2 & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' The request text is kept in gReSecFld so it can later be copied into the
                    ' activity-log field ALgReSecFld.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                lResponse1 = Response_TallyRequest()
                Try
                    ' On a null reply Replace throws, the error is swallowed and lResponse1 stays
                    ' Nothing, which the check below catches. Question marks inside data values
                    ' are removed too.
                    lResponse1 = lResponse1.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' In VB string comparison an empty string equals Nothing, so an empty reply also ends
            ' the run, silently and with the form still open.
            If lResponse1 = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Try
                ' The combined CR/LF entity comes first in the alternation so the pair is removed
                ' as one match; for example "X&#10;Y" becomes "XY".
                lResponse1 = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled).Replace(lResponse1, "")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc = New XmlDocument()
                Try
                    xmlDoc.Load(New StringReader(lResponse1))
                Catch ex As Exception
                    ' A second load failure falls to the outer handler and is shown as a warning.
                    GetNewXMLFile(lResponse1)
                    xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' The grid's columns in order: table number, particulars, voucher count, then the
                ' amounts. Rows are paired by position, one per GSTVCHPARTICULARS.
                Dim Tags() As String = {"GSTTABLENUMBER", "GSTVCHPARTICULARS", "GSTVCHCOUNT", "GSTVCHASSESSABLEVALUE", "GSTVCHIGSTAMOUNT", "GSTVCHCGSTAMOUNT", "GSTVCHSGSTAMOUNT", "GSTVCHADDCESSAMOUNT", "GSTVCHTOTALTAXAMOUNT", "GSTVCHTOTALINVOICEAMOUNT"}
                ' The path is absolute, so this yields the root alone when it is ENVELOPE and
                ' nothing otherwise; the loop runs at most once.
                For Each xlfNodeRef As XmlNode In xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                    Dim Values As New List(Of ArrayList)
                    For t As Integer = 0 To Tags.Length - 1
                        Dim ar As New ArrayList()
                        ' Only direct children of ENVELOPE match, each tag collected in document
                        ' order.
                        For Each xNRef As XmlNode In xlfNodeRef.SelectNodes(Tags(t))
                            ' Amounts are shown unsigned, as on the GSTR-2 sheet.
                            If t >= 3 Then ar.Add(xNRef.InnerText.Replace("-", "")) Else ar.Add(xNRef.InnerText)
                        Next
                        Values.Add(ar)
                    Next
                    ' Row count comes from the particulars list alone. A shorter list throws on
                    ' its missing index, the error is swallowed and that cell stays blank; extra
                    ' entries in a longer list are ignored. Rows are appended to whatever the grid
                    ' already holds.
                    For i As Integer = 0 To Values(1).Count - 1
                        DGV_Display.Rows.Add()
                        For t As Integer = 0 To Tags.Length - 1
                            Try
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(t).Value = Values(t)(i)
                            Catch ex As Exception
                            End Try
                        Next
                    Next
                Next
                GFName = "GSTR1_"
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try
                ALgReActualFuncName = "GSTR1_"
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                ' Set again after GetCompanyName, so sheet naming below uses "GSTR1_" whatever
                ' that call does.
                GFName = "GSTR1_"
                Try
                    ' These names are read before the new sheet is added, so they describe the
                    ' sheet that was active when the button was pressed.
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
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            ' The new sheet goes after the active one and becomes active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                ' If the name is rejected, for example because it is taken, the millisecond (0 to
                ' 999) is appended, as in the name followed by 437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(GFName)
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = String.Concat(ListOfSheetNames(GFName), Now().Millisecond)
            End Try
            ' An empty grid still leaves a new sheet, holding only the "No Records Found" note.
            If DGV_Display.RowCount <> 0 Then
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                For i = 0 To (DGV_Display.Columns.Count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_Display.Columns(i).HeaderText.ToString
                Next
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
                ' Row 1 holds the headers, so the grid is copied without them and pasted from A2.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim dataObj As DataObject = DGV_Display.GetClipboardContent()
                ' This replaces the user's clipboard contents, which are cleared after the paste.
                Clipboard.SetText(dataObj.GetData(DataFormats.UnicodeText), TextDataFormat.UnicodeText)
                ' The range starts below the header row; 10 columns and 5 rows give "A2:J6".
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Clipboard.Clear()
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes row 1, so the headers stay visible
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Try
                    ' Counts and amounts (C to J) are right-aligned, the amounts (D to J) in Comma
                    ' style; the header row stays centred.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:J").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:J").Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Catch ex As Exception
                End Try
                ' Autofit runs after the Comma style so widths suit the formatted amounts.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' The filter is applied from A1, putting drop-downs on the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
            Else
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            End If
            EndProgressBar()
            Try
                ' The fallback file is removed only when the run reaches this point; the early
                ' exits leave it in place.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            EndProgressBar()
            ' A failure here keeps the form open and restores the Excel settings before leaving.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End Try
        ' The form closes only after a run; the earlier exits leave it open for another try.
        Me.Close()
        ' These run after Close, so Excel redraws only once the form is gone.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
