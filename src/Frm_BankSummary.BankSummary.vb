' Builds a bank summary worksheet in the active Excel workbook from an XML response. BankSummary
' fetches the response string and cleans it, then parses it and pairs each DSPACCNAME node with
' the DSPACCINFO node at the same position, adding one DataGridView row per account. The form's
' radio buttons and check boxes decide which amounts fill which columns. The grid is then pasted
' through the clipboard onto a new sheet under a header row, formatted, trimmed of unticked
' columns and filtered before the form closes. GFName, set during the loop, later picks the sheet
' name.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports PRISAREX_PF
Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form


    Public Sub BankSummary()
        Try
            ' Both settings stay off for the whole run. Each Exit Sub below and the outer Catch
            ' set them back to True, so any new early return must do the same.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Call STartProgressBar()

            Dim TallyXML As String = Nothing
            ' Both shared fields end up Nothing before the request on the following lines is made.
            RequestXML = Nothing
            Try
                gReSecFld = RequestXML
                TallyXML = Nothing
                ' If the request throws, the Catch below restores Excel settings, reports and
                ' leaves. If it returns Nothing, the Replace on the next line throws, that error
                ' is swallowed, and the Nothing check further down ends the run.
                TallyXML = Response_TallyRequest()
                Try
                    ' Every question mark in the response is removed before parsing, including any
                    ' inside element text.
                    TallyXML = TallyXML.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Runs HttpReplace, closes the progress bar and restores both Excel settings
                ' before reporting the connection error and returning, so no worksheet is touched
                ' on this path.
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' In Visual Basic a String compared with = Nothing is also True for an empty string,
            ' so both a missing and an empty response end the run here, with no message shown.
            If TallyXML = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim inputString As String
            Dim regex As Regex
            Dim replacedString As String
            Try
                inputString = TallyXML
                ' The encoded line breaks and quotes are removed outright, not replaced by a
                ' space, so "A&#13;&#10;B" becomes "AB".
                regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                replacedString = regex.Replace(inputString, "")
                TallyXML = replacedString
            Catch ex As Exception
            End Try
            Try
                ' Character code 5 becomes a space rather than being dropped, so text on either
                ' side of it stays separated.
                TallyXML = TallyXML.Replace(ChrW(5), " ")
            Catch ex As Exception
            End Try

            Try
                ' The document is parsed straight from the string first; the file fallback is used
                ' only if that parse throws.
                Dim DOC As New XmlDocument
                Try
                    DOC.Load(New StringReader(TallyXML))
                Catch ex As Exception
                    ' GetNewXMLFile is handed the cleaned text, and the document is then loaded
                    ' from test_Db.XML under pfFolderPath. That file is deleted near the end of a
                    ' successful run. If this second load also throws, the Catch further down
                    ' shows the error and exits.
                    GetNewXMLFile(TallyXML)
                    DOC.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' These values are declared outside the loops and each read swallows its own
                ' error. The amounts are cleared for each account before they are read, so a
                ' missing node leaves its cell empty.
                Dim BankName As String = Nothing

                Dim OpBalA As String = Nothing
                Dim NetTransA As String = Nothing
                Dim ClBalA As String = Nothing

                Dim DrAMT As String = Nothing
                Dim CrAMT As String = Nothing

                Dim ClDrAMT As String = Nothing
                Dim ClCrAMT As String = Nothing
                ' An absolute path from SelectNodes matches only the document root, and only when
                ' that root is named ENVELOPE. Any other root yields no rows and ends with the
                ' no-records message.
                For Each xn As XmlNode In DOC.DocumentElement.SelectNodes("/ENVELOPE")
                    ' j is the position of the current DSPACCNAME node; only the DSPACCINFO node
                    ' whose position i equals j is written for it.
                    Dim j As Integer = 0
                    For Each Address As XmlNode In xn.SelectNodes("DSPACCNAME")
                        Try
                            ' BankName is not cleared between accounts. If DSPDISPNAME is missing,
                            ' the previous account's name is reused for this row, or the cell
                            ' stays empty for the first account.
                            BankName = Address.SelectSingleNode("DSPDISPNAME").InnerText

                        Catch ex As Exception

                        End Try
                        ' Every DSPACCINFO node under the envelope is walked again for each name,
                        ' counting positions in i. Example with names A, B and infos X, Y: for j =
                        ' 0, X (i = 0) is written with A and Y is skipped; for j = 1, X is skipped
                        ' and Y (i = 1) is written with B. Infos beyond the number of names, and
                        ' names beyond the number of infos, never get a row.
                        Dim i As Integer = 0
                        For Each Add As XmlNode In xn.SelectNodes("DSPACCINFO")
                            ' The position check runs only for the three known mode combinations.
                            ' If none of them is selected, nothing below writes a row and GFName
                            ' is not set, so with an empty grid the run ends with the no-records
                            ' message.
                            If Rb_LedgerWise.Checked = True Then
                                If Not j = i Then
                                    GoTo Skip
                                End If
                            ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                                If Not j = i Then
                                    GoTo Skip2
                                End If
                            ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then
                                If Not j = i Then
                                    GoTo Skip1
                                End If
                            End If
                            OpBalA = Nothing : NetTransA = Nothing : ClBalA = Nothing : DrAMT = Nothing : CrAMT = Nothing : ClDrAMT = Nothing : ClCrAMT = Nothing
                            ' Three read modes follow. With both transaction boxes ticked, signed
                            ' opening, net and closing amounts are read. With only Chk_ShowTrans
                            ' ticked, signed opening and closing amounts are read, plus separate
                            ' debit and credit. Otherwise only debit and credit pairs are read.
                            If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                Try
                                    OpBalA = Add.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception
                                End Try

                                Try
                                    NetTransA = Add.SelectSingleNode("DSPNETTAMT/DSPNETTAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    ClBalA = Add.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try
                            ElseIf Chk_ShowTrans.Checked = True Then
                                Try
                                    OpBalA = Add.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                                Catch ex As Exception
                                End Try
                                Try
                                    DrAMT = Add.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    CrAMT = Add.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                                Catch ex As Exception

                                End Try

                                Try
                                    ClBalA = Add.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                                Catch ex As Exception

                                End Try
                            Else
                                ' In this mode DrAMT and CrAMT carry the opening debit and credit,
                                ' and ClDrAMT and ClCrAMT the closing ones. The signed values
                                ' OpBalA, NetTransA and ClBalA stay Nothing.
                                Try
                                    DrAMT = Add.SelectSingleNode("DSPOPDRAMT/DSPOPDRAMTA").InnerText
                                Catch ex As Exception
                                End Try

                                Try
                                    CrAMT = Add.SelectSingleNode("DSPOPCRAMT/DSPOPCRAMTA").InnerText
                                Catch ex As Exception
                                End Try

                                Try
                                    ClDrAMT = Add.SelectSingleNode("DSPCLDRAMT/DSPCLDRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                                Try
                                    ClCrAMT = Add.SelectSingleNode("DSPCLCRAMT/DSPCLCRAMTA").InnerText
                                Catch ex As Exception

                                End Try
                            End If
                            ' The three mode blocks below write identical cells and differ only in
                            ' the GFName they set, so a column change has to be made in all three.
                            If Rb_LedgerWise.Checked = True Then

                                ' GFName outlives the loop and is what ListOfSheetNames is given
                                ' when the new sheet is named.
                                GFName = "BankSummary_Ledgerwise"
                                ' Columns are filled by the same check-box test as the read step
                                ' above, so each mode writes only the values it has just read.
                                If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                    ' The row is added before any value goes into it, so an
                                    ' account whose amounts all fail to read still gets a row
                                    ' holding only its name.
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' A signed amount is split across two columns by its sign.
                                        ' With OpBalA = "-1200.00", cell 1 gets "1200.00" and cell
                                        ' 2 stays empty; with "500.00", cell 2 gets it unchanged.
                                        ' If the node was missing, Contains on Nothing throws, the
                                        ' error is swallowed and both cells stay empty.
                                        If OpBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OpBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OpBalA
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        ' The net amount follows the same sign rule: a value
                                        ' containing a minus goes to cell 3 without it, anything
                                        ' else goes to cell 4.
                                        If NetTransA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = NetTransA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = NetTransA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If ClBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                ElseIf Chk_ShowTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OpBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OpBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OpBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        ' Debit and credit go to fixed columns 3 and 4 with any
                                        ' minus sign removed, whatever their sign was.
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        If ClBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Else
                                    ' Columns 3 and 4 stay empty in this mode. Opening debit and
                                    ' credit fill cells 1 and 2, and closing debit and credit fill
                                    ' cells 5 and 6.
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = CrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClDrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClCrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If
Skip:                           i += 1
                                ' The label above is reached both by the GoTo for a non-matching
                                ' position and by falling through after a row is written. Either
                                ' way i advances exactly once per DSPACCINFO node before Continue
                                ' For.
                                Continue For
                            ElseIf Rb_Grouped.Checked = True And Rb_Details.Checked = True Then
                                GFName = "BankSummary_GroupDetails"
                                If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OpBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OpBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OpBalA
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        If NetTransA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = NetTransA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = NetTransA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If ClBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                ElseIf Chk_ShowTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OpBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OpBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OpBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If ClBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Else

                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = CrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClDrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClCrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If
' As with the ledger-wise label, skipped and written positions both pass here, keeping i in step
' with the node being visited.
Skip2:                          i += 1
                                Continue For

                            ElseIf Rb_Grouped.Checked = True And Rb_Summary.Checked = True Then
                                GFName = "BankSummary_GroupSummary"
                                If Chk_ShowTrans.Checked = True And Chk_ShowNetTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OpBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OpBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OpBalA
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        If NetTransA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = NetTransA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = NetTransA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If ClBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClBalA
                                        End If
                                    Catch ex As Exception

                                    End Try

                                ElseIf Chk_ShowTrans.Checked = True Then
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try
                                    Try
                                        If OpBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = OpBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = OpBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = DrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = CrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        If ClBalA.Contains("-") Then
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClBalA.Replace("-", "")
                                        Else
                                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClBalA
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Else
                                    DGV_Display.Rows.Add()
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = BankName
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = DrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = CrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ClDrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ClCrAMT.Replace("-", "")
                                    Catch ex As Exception

                                    End Try
                                End If
' Same counting rule for the grouped summary mode: i advances once per DSPACCINFO node whether or
' not a row was written.
Skip1:                          i += 1
                                Continue For

                            End If


                        Next
                        ' j advances only after all DSPACCINFO nodes have been scanned for this
                        ' name, so the next name pairs with the next position.
                        j += 1
                    Next
                Next
            Catch ex As Exception
                ' Any error escaping the per-field Try blocks lands here, including a failed
                ' fallback load. The exception text is shown, settings are restored and no sheet
                ' is added.
                EndProgressBar()

                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            ' A row count of zero covers an empty envelope, a root not named ENVELOPE, an
            ' unselected mode, and names with no info at the same position.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            ' Worksheets.Add with only its second (After) argument set adds the sheet just after
            ' the active one. The new sheet becomes active, and every ActiveSheet call below
            ' refers to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim ColWidth As Integer
            Dim oSheet As Object
            Dim misValue As Object
            Try
                ' The name comes from ListOfSheetNames keyed by the GFName set in the loop. If the
                ' lookup or rename fails, the sheet keeps the name Excel gave it.
                Dim sheetname As String = ListOfSheetNames(GFName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetname
            Catch ex As Exception

            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try
            ' Grid column k goes to sheet column k + 1 of row 1, so seven grid columns put headers
            ' in A1 to G1.
            For ColWidth = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColWidth + 1) = DGV_Display.Columns(ColWidth).HeaderText.ToString
            Next
            oSheet = Globals.ThisAddIn.Application.ActiveSheet
            misValue = System.Reflection.Missing.Value
            With oSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True

                ' Copying without header text keeps the clipboard to data rows only, since row 1
                ' already holds the headers.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()

                ' The grid's content is taken as Unicode text and placed back on the clipboard as
                ' that text alone, so the Paste below receives tab-separated text. Whatever the
                ' user had on the clipboard is replaced.
                Dim dataobj As String = TryCast(DGV_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataobj, TextDataFormat.UnicodeText)


                ' The target starts at A2 and ends at row RowCount + 1, because grid row n lands
                ' on sheet row n + 1 below the header. For example, 10 grid rows fill rows 2 to
                ' 11.
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) + CStr(DGV_Display.RowCount + 1), misValue).Select()

                .Paste()


                ' The clipboard is emptied once the paste is done, so the copied grid text does
                ' not stay behind for the user.
                Clipboard.Clear()
            End With

            '*****Changes on 10.03.2023
            releaseObject1(oSheet)
            ' From here on the sheet is reached again through ActiveSheet rather than through
            ' oSheet.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' The used range is first aligned top and left. Later steps override row 1, column A
            ' and columns B to Z.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before freezing keeps row 1, the headers, in view while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            ' After autofit, any used column wider than 80 is capped at 80 and set to wrap, so
            ' long text grows in height instead of width.
            For std = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, std + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, std + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, std + 1).select
            Next std
            Try
                Call EmpCol()
            Catch ex As Exception

            End Try
            ' Columns B to G each get the Comma style in their own Try, so a failure on one column
            ' doesn't stop the rest.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try

                ' Column A is aligned left and columns B to Z right, overriding the left alignment
                ' set on the used range earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:Z2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try
            Try
                ' Row 1 is set to left alignment last, so the header row ends up left aligned even
                ' though it was centred above.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Columns are checked from 50 down to 1, so deleting one never shifts a column
                ' that has yet to be checked. Headers beyond column 50 are never looked at.
                For I As Integer = 50 To 1 Step -1
                    If Chk_ShowOpBal.Checked = False Then
                        ' A column is removed only when its row-1 text equals the header exactly
                        ' at this point, so renaming a grid header would stop this loop from
                        ' removing that column.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Op Dr" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Op Cr" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    If Chk_ShowClBal.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Cls Dr" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Cls Cr" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If

                    ' The transaction columns are removed only when both transaction boxes are
                    ' unticked; ticking either box keeps them.
                    If Chk_ShowTrans.Checked = False And Chk_ShowNetTrans.Checked = False Then
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Trans Dr" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, I).Value = "Trans Cr" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(I).Select()
                            Globals.ThisAddIn.Application.Selection.Delete()
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' The fallback file from the parse step is removed whether or not it was used, and
                ' a failed delete is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Try

                ' The AutoFilter is set from A1 after all deletions and renaming, so it covers the
                ' final header row.
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' The form closes before screen updating and alerts are restored on the next two
            ' lines.
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            ' Catches anything not handled by the inner blocks, restores both Excel settings and
            ' shows the exception text before leaving.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        End Try
    End Sub


End Class
