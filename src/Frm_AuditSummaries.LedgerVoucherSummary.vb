' For each checked ledger in Chk_SelectLedger1, builds a Tally "Ledger Vouchers" XML export
' request for the chosen date range and reads the response text. It cleans that text, parses it,
' and adds one row per voucher entry to DGV_LedVch_Summary1. Rows come from parallel lists of
' date, account, type, number, debit, credit and narration that are matched by position. Once all
' ledgers are done, the grid goes to a new Excel sheet through the clipboard. The sheet is then
' formatted, sorted and given parent and group lookups plus a net amount column, and the workbook
' is saved. Every Excel step acts on whatever sheet is active, so the order of calls matters, and
' Del_EmpCol is one of those steps.
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml
Imports System.Data.SqlClient
Imports WINCER_PF

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub LedgerVoucherSummary()
        ' GetData and the shared request are reset once here. GetData is reset again for each
        ' ledger before the request is sent.
        Dim GetData As String = Nothing : GlobalVariable1.RequestXML = Nothing
        GlobalVariable1.STartProgressBar() : LoadValidLedger1()
        GlobalVariable1.SelectAll(Chk_SelectLedger1)
        ' Alerts stay off so the sheet deletions below run without a confirmation prompt. Screen
        ' updating is switched off for the whole run.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim LastRow As Integer
        ' Ledger is a field shared with the rest of the method. It holds the name in XML-escaped
        ' form until it is unescaped for the grid.
        For Each Ln In Chk_SelectLedger1.CheckedItems
            Ledger = Ln.ToString
            ' Each check below runs in turn, so a name with both '&' and a quote has both handled.
            If Ledger.Contains("&") Then
                Try
                    ' Ampersands are escaped before any other character. If they were not, the "&"
                    ' inside "&quot;", "&lt;" or "&gt;" would be escaped a second time. For
                    ' example, "A & B" becomes "A &amp; B".
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("'") Then
                Try
                Catch ex As Exception
                End Try
            End If
            If Ledger.Contains("""") Then
                Try
                    ' Double quotes are escaped in the name. The escape is undone before the name is
                    ' written to the grid.
                    Ledger = Ledger.Replace("""", "&quot;")
                Catch ex As Exception
                End Try
            Else
                Ledger = Ledger
            End If
            ' This escaping lets the name sit inside the LEDGERNAME element. For example, "Cash
            ' <HO>" becomes "Cash &lt;HO&gt;".
            Ledger = Ledger.Replace("<", "&lt;").Replace(">", "&gt;")
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Dates are written as day/month/year with no zero padding. For example, day 5
                    ' of month 4 gives "5/4/" followed by the four-digit year. The two radio
                    ' options build the same request.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""No""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                ' GetData is cleared first so that a failing call leaves it Nothing instead of
                ' holding the previous ledger's response.
                GetData = Nothing : GetData = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Every "?" is stripped from the response. A Nothing response throws here and
                    ' the error is swallowed.
                    GetData = GetData.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' If this step fails, the user is told and the loop still goes on, with GetData
                ' left Nothing, so that ledger produces no rows.
                GlobalVariable1.EndProgressBar() : Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndProgressBar()
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Dim cb As String = Nothing
            cb = RTxt_XML1.Text
            cb = GetData
            ' Clipboard.SetText throws on Nothing or empty text. The empty Catch lets the loop
            ' continue in that case.
            Try : Clipboard.SetText(cb) : Catch ex As Exception : End Try
            ' Excel makes a newly added sheet the active one, so the ActiveSheet.Delete further
            ' down removes this same sheet.
            Dim strWorkSheet11 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try 'remove break
                ' Carriage returns and line feeds become spaces. The text is then one line, so the
                ' tag patterns below can match across the original line breaks.
                Try : cb = cb.Replace(vbCr, " ") : Catch ex As Exception : End Try
                Try : cb = cb.Replace(vbLf, " ") : Catch ex As Exception : End Try
                If cb.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    ' Empty date elements are removed. The later count of DSPVCHDATE nodes then
                    ' includes only dated entries, and that count sets how many grid rows each
                    ' ledger adds.
                    cb = cb.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If cb.Contains("</DSPVCHCRAMT>") Then
                    ' An empty narration element is placed after every credit amount, so each
                    ' entry has a narration node even when the response sent none.
                    cb = cb.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT>" & "<VCHLEDNARREXPLOSION>" & "</VCHLEDNARREXPLOSION>")
                End If
                If cb.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' Where a real narration already followed the credit amount after exactly six
                    ' spaces, the inserted empty one is removed again. For example,
                    ' "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" grows at the step above and is
                    ' restored here.
                    cb = cb.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>" & "      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            GetData = cb
            Try
                ' Every double quote is removed, including any around attribute values, and the
                ' ends are trimmed.
                GetData = GetData.Replace("""", "").Trim()
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                ' Alerts are turned off again for the delete and then set back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
            ' Ledger is still escaped at this point, so a name such as "A & B" shows as "A &amp;
            ' B" in this message.
            processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic an empty string equals Nothing, so both an empty and a missing
            ' response skip the regex step.
            If GetData = Nothing Then
                GlobalVariable1.EndProgressBar()
            Else
                Try
                    Dim ptg As String
                    ptg = GetData
                    ' The pattern matches the character references for CRLF, LF and CR, plus
                    ' "&quot;". The CRLF pair is listed first so it is removed as one match.
                    Const ptnr As String = "&#13;&#10;|&#10;|&#13;|&quot;"  ' Define pattern
                    Dim ptrgx As New System.Text.RegularExpressions.Regex(ptnr, System.Text.RegularExpressions.RegexOptions.Compiled)   ' Create a Regex object.
                    Dim ReplacedText As String = ptrgx.Replace(ptg, "")

                    GetData = ReplacedText
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character 5 is not allowed in XML 1.0 text, so it is replaced with a space
                ' before parsing.
                GetData = GetData.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim XmlDoc As New XmlDocument
                ' If the text will not parse, it is written to a file and loaded from there
                ' instead. That file is deleted once it has been loaded.
                Try : XmlDoc.Load(New StringReader(GetData))
                Catch ex As Exception
                    GetNewXMLFile(GetData)
                    Try : XmlDoc.Load(GlobalVariable1.pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML")
                    Finally
                        ' Finally deletes the file whether or not the load succeeds. A failed load
                        ' then reaches the outer Catch, which records this ledger as having no
                        ' records.
                        Try : IO.File.Delete(GlobalVariable1.pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML") : Catch ex2 As Exception : End Try
                    End Try
                End Try

                Try : GetData = GetData.Replace("&amp:", "&")
                Catch ex As Exception
                End Try
                Dim nodes As XmlNodeList
                ' Only the ENVELOPE root is selected. Its children are flat sequences of DSP
                ' elements, and the i-th element of each kind is taken to belong to the same
                ' entry.
                nodes = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim LedgVchData As String = Nothing
                ' These ArrayLists are parallel: index i across all of them forms one grid row.
                ' Each one is rebuilt for every ledger.
                Dim DspVchDate As New ArrayList
                Dim DspVchLedAccount As String = Nothing
                Dim DspVchLedAccount1 As New ArrayList
                Dim DspVchType As String = Nothing
                Dim DspVchType_1 As New ArrayList

                Dim DspVchNumber As String = Nothing
                Dim DspVchNumber_1 As New ArrayList

                Dim DspVchDR_AMT As String = Nothing
                Dim DspVchDR_AMT_1 As New ArrayList

                Dim DsPVchCR_AMT As String = Nothing
                Dim DsPVchCR_AMT_1 As New ArrayList

                Dim VchledNarrExplosion As String = Nothing
                Dim VchledNarrExplosion_1 As New ArrayList
                For Each node As XmlNode In nodes
                    Dim ExplodeFlag As Integer = 0
                    Dim Elist As XmlNodeList = node.SelectNodes("DSPVCHDATE")
                    For Each Enode As XmlNode In Elist
                        Try
                            LedgVchData = Enode.InnerText

                            DspVchDate.Add(LedgVchData)
                        Catch ex As Exception
                        End Try


                    Next
                    Dim Elist_1 As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each Enode_1 As XmlNode In Elist_1
                        Try
                            DspVchLedAccount = Enode_1.InnerText
                            DspVchLedAccount1.Add(DspVchLedAccount)
                        Catch ex As Exception
                        End Try


                    Next
                    Dim Elist_2 As XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                    For Each Enode_2 As XmlNode In Elist_2
                        Try
                            ' An empty voucher type is stored as "-", so the position still lines
                            ' up with the dates.
                            If Enode_2.InnerText <> "" Then : DspVchType = Enode_2.InnerText
                            Else : DspVchType = "-" : End If
                            DspVchType_1.Add(DspVchType)
                        Catch ex As Exception
                        End Try

                    Next
                    Dim Elist_3 As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each Enode_3 As XmlNode In Elist_3
                        Try
                            ' An empty number becomes "-" so the list keeps its position. A
                            ' non-empty value shorter than six characters throws in Remove, and
                            ' the catch then adds "-" so the list still keeps its position.
                            If Enode_3.InnerText <> "" Then
                                DspVchNumber = Enode_3.InnerText
                                ' Example: "ABCDEF123)" loses its first six characters to give
                                ' "123)", and the trimmed last character is then dropped to give
                                ' "123". A value of exactly six characters leaves an empty string,
                                ' Remove(-1) throws, and "-" is stored.
                                DspVchNumber = DspVchNumber.Remove(0, 6)
                                DspVchNumber = DspVchNumber.Trim().Remove(DspVchNumber.Trim().Length - 1)
                            Else : DspVchNumber = "-" : End If
                            DspVchNumber_1.Add(DspVchNumber)
                        Catch ex As Exception
                            DspVchNumber_1.Add("-")
                        End Try
                    Next

                    Dim Elist_4 As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                    For Each Enode_4 As XmlNode In Elist_4
                        Try

                            DspVchDR_AMT = Enode_4.InnerText
                            ' Every minus sign is removed from debit amounts, so "-1500.00" is
                            ' stored as "1500.00". Credit amounts are kept as given.
                            DspVchDR_AMT = DspVchDR_AMT.Replace("-", "")
                            DspVchDR_AMT_1.Add(DspVchDR_AMT)

                        Catch ex As Exception
                        End Try
                    Next
                    Dim Elist_5 As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                    For Each Enode_5 As XmlNode In Elist_5
                        Try

                            DsPVchCR_AMT = Enode_5.InnerText
                            DsPVchCR_AMT_1.Add(DsPVchCR_AMT)

                        Catch ex As Exception
                        End Try
                    Next
                    Try
                        Dim Elist_6 As XmlNodeList = node.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each Enode_6 As XmlNode In Elist_6
                            Try
                                If Enode_6.InnerText <> "" Then : VchledNarrExplosion = Enode_6.InnerText
                                Else : VchledNarrExplosion = "-" : End If
                                VchledNarrExplosion_1.Add(VchledNarrExplosion)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                        ' If the selection itself fails, a single "-" is added so the narration
                        ' list is not left empty.
                        VchledNarrExplosion = "-" : VchledNarrExplosion_1.Add(VchledNarrExplosion)
                    End Try
                    ' The number of rows follows the number of dates. Where another list is
                    ' shorter, its index throws and the empty Catch leaves that cell blank.
                    For i = 0 To Elist.Count - 1
                        DGV_LedVch_Summary1.Rows.Add()
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(0).Value = DspVchDate(i)
                        Catch ex As Exception : End Try
                        Try
                            ' The escaping is undone in reverse order, with "&amp;" last. This
                            ' keeps a name containing a literal "&lt;", sent as "&amp;lt;", from
                            ' turning into "<".
                            Ledger = Ledger.Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """").Replace("&amp;", "&")
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(2).Value = DspVchLedAccount1(i)
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(3).Value = DspVchType_1(i)
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(4).Value = DspVchNumber_1(i)
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(5).Value = DspVchDR_AMT_1(i)
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(6).Value = DsPVchCR_AMT_1(i)
                        Catch ex As Exception : End Try
                        Try : DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(7).Value = VchledNarrExplosion_1(i)
                        Catch ex As Exception : End Try
                    Next
                Next
            Catch ex As Exception
                ' Any failure while parsing or filling the grid records the ledger in NoRecord_All
                ' and moves on to the next ledger.
                NoRecord_All.Add(Ledger)
                GlobalVariable1.EndProgressBar()
            End Try
        Next
        GlobalVariable1.GFName = "Ledger_Voucher"
        ' No rows at all gives a sheet reading only "No Records Found". The Exit Sub below skips
        ' all the later steps.
        If DGV_LedVch_Summary1.RowCount = 0 Then
            ' Every checked ledger is added here, so a ledger already recorded after a failure
            ' appears twice in NoRecord_All.
            For Each NoRecItem In Chk_SelectLedger1.CheckedItems
                NoRecord_All.Add(NoRecItem.ToString())
            Next
            Dim strWorkSheet11 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Tbl As String = "All_LedgerVouchers"
            Try
                Dim SheetFileName As String = GlobalVariable1.ListOfSheetNames(Tbl)
                ' The sheet name is "Vch_" followed by whatever ListOfSheetNames returns for the
                ' All_LedgerVouchers table.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                GlobalVariable1.EndProgressBar()
                LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' This Exit Sub sits inside the Try. If any step before it throws, the Catch lets
                ' execution fall through to the formatting and lookup code below on this sheet.
                Exit Sub
            Catch ex As Exception
            End Try
        Else
            Dim strWorkSheet11 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim Tbl As String = "All_LedgerVouchers"
            Try
                SheetFileName = GlobalVariable1.ListOfSheetNames(Tbl)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            ' The new sheet's name is kept in LedgerVchSummary_Del whether or not the rename above
            ' worked.
            LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            Dim rowcount As Integer = 0 : For Col = 0 To Me.DGV_LedVch_Summary1.Columns.Count - 1
                ' Row 1 gets the grid's column headers in grid order, so grid column n maps to
                ' sheet column n+1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col + 1) = Me.DGV_LedVch_Summary1.Columns(Col).HeaderText.ToString : Next
            Dim Currentsheet7 = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With Currentsheet7
                .Range("A1", misValue).EntireRow.Font.Bold = True
            End With
            ' Headers are left out of the copy because row 1 already holds them. The data is
            ' pasted from A2 downward.
            Me.DGV_LedVch_Summary1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Me.DGV_LedVch_Summary1.SelectAll()
            ' GetClipboardContent returns the selected cells as tab-separated text, one line per
            ' row, which Excel splits into cells when pasting.
            Dim result As String = TryCast(DGV_LedVch_Summary1.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(result, TextDataFormat.UnicodeText)
            With Currentsheet7
                ' The paste target spans one sheet row per grid row, shifted down by one. For
                ' example, 10 grid rows fill rows 2 to 11.
                .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_LedVch_Summary1.ColumnCount) & (DGV_LedVch_Summary1.RowCount + 1), misValue).Select()
                .Paste()
            End With
            Clipboard.Clear()
            releaseObject1(Currentsheet7) : Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                .EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            End With
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.Font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            For h = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn : .select : End With
                ' Any column wider than 80 is capped at 80, and its text is wrapped so the full
                ' value stays readable.
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1).entirecolumn.WrapText = True
                End If
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, h + 1) : .select : End With
            Next
        End If

        ' ShtArrangement collects the created sheet names in order.
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

        Try
            GlobalVariable1.HormoniseColName() : GlobalVariable1.HormoniseWorksheetName()

        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

        Try

            ' Column H holds the narration, which comes from grid cell 7.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            ' F and G are the debit and credit columns (grid cells 5 and 6), so they get the Comma
            ' number style.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try
        Try

            ' Rows with a blank voucher type in D are removed. Empty types were already stored as
            ' "-", so only rows past the end of a shorter type list are blank. SpecialCells throws
            ' when no blanks exist, and the Catch ignores it.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

        Try


            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Clear()
            ' The sort uses ledger name in B as the first key and date in A as the second, and
            ' treats row 1 as the header.
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            ' If the sort fails, the run is treated as having no records: the form closes and the
            ' method returns before any lookups or saving.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
            Exit Sub
        End Try
        GlobalVariable1.EndProgressBar()


        Try
            ' The fallback parse file is removed if it is still present.
            If IO.File.Exists(GlobalVariable1.pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML") = True Then
                IO.File.Delete(GlobalVariable1.pfFolderPath & "\" & "WINCER" & "\" & "T_CAAT" & "\" & "test_Db.XML")
            End If
        Catch ex As Exception

        End Try

        GlobalVariable1.EndProgressBar()
        Try
            GlobalVariable1.HormoniseColName() : GlobalVariable1.HormoniseWorksheetName()

        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        GlobalVariable1.EndProgressBar()
        Del_EmpCol()
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select

        LedgerVoucherSummaryClassify()
        ' LastRow is read after the classify step, so the fills below cover the rows as they stand
        ' at this point.
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        '****************************************inserting additional column
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            ' The two columns at D:E are cut and inserted before B. The former B and C each move
            ' right by two.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Try
                ' The check runs on whatever sheet is active. A1 reading "No Records Found" ends
                ' the method, which skips the save and the final rename.
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then Exit Sub
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            ' Two blank columns are inserted at B to hold the parent and primary group of the
            ' ledger in A.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)


            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfLedgername"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfCorrLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfCorrLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select


            ' Both lookups use the value in column A and an exact match against columns 1 to 3 of
            ' the sheet named in Deleted_ShtName1. Column 2 gives the parent and column 3 the
            ' primary group. For example, if LedgersCnt is 50, the range is R2C1:R50C3.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastRow & ""))
            Catch ex As Exception
            End Try


            ' The formulas are replaced by their values, so the results no longer depend on the
            ' lookup sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & LastRow & "").Select
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            ' E and F look up the corresponding ledger in D: RC[-1] from E and RC[-2] from F both
            ' point at D.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & LastRow & ""))
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & LastRow & "").Select
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Try
                ' The row count is read again here because columns have been inserted since
                ' LastRow was taken.
                Dim LnNo As Integer = Nothing : LnNo = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").Select
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                ' NetAmount is H minus I, that is debit minus credit. For example, a debit of 1500
                ' with a blank credit gives 1500, since Excel treats a blank as 0.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & LnNo & ""))
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & LnNo & "").Select
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
            Catch ex As Exception
                ' A failure in the net amount step is shown to the user, but the workbook is still
                ' saved below.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The sheet named by the LedgerVchSummary field is selected and renamed. Screen updating
        ' and alerts are left switched off.
        Globals.ThisAddIn.Application.Sheets(Me.LedgerVchSummary & "").Select
        Globals.ThisAddIn.Application.ActiveSheet.Name = GlobalVariable1.ListOfSheetNames("LedgerVoucherSummary")

    End Sub

    ''' <summary>
    ''' Deletes every column of the active sheet that has no non-blank cell within the used column
    ''' count. Errors are swallowed.
    ''' </summary>
    Private Sub Del_EmpCol()
        Try
            Dim lIntToNum As Long, lIntDltCnt As Long
            lIntToNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The loop runs right to left, so deleting a column only shifts columns that have
            ' already been checked. For example, deleting column 5 moves 6 to 10 left, and all of
            ' those were visited first.
            For lIntDltCnt = lIntToNum To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(lIntDltCnt).EntireColumn.Delete()
                End If
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch ex As Exception
        End Try
    End Sub

End Class
