' Requests a fixed-assets register for the financial year bounded by gReMinVal and gReMaxVal,
' reads the reply through GlobalVariable1 and parses its ENVELOPE XML into parallel lists. Those
' lists fill DGV_FixedAssetsAnalysis row by row. The grid is then copied through the clipboard
' onto a new worksheet inserted after the active one, which is named from ListOfSheetNames with a
' Vch_ prefix, formatted, filtered and stripped of two columns. Each step reads and writes shared
' GlobalVariable1 state and whatever sheet is active, so the order of steps matters and the newly
' added sheet must stay active. An empty or failed result ends in a No Records Found sheet or
' message.
Imports System.IO
Imports System.Management
Imports System.Windows.Forms.ListView
Imports System.Xml
Imports Newtonsoft.Json
Imports WINCER_GRD
Imports WINCER_PF
Imports WINCER_PF.clsFileSystem
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits Form

    Private Sub FixedAssets_SoldDuringYear()
        ' Screen updating is switched off for the whole run; it is set back to True on the
        ' connection-error, blank-A1 and outer-exception paths.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        DGV_FixedAssetsAnalysis.Rows.Clear()
        ' The grid is filled with Rows.Add further down, which needs an unbound grid, so the data
        ' source is dropped here.
        DGV_FixedAssetsAnalysis.DataSource = Nothing
        Try
            Dim TallyResponse As String = Nothing
            ' Resetting the request means that if neither radio button is checked, RequestXML
            ' stays Nothing and that is what gets passed on to gReSecFld.
            GlobalVariable1.RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The period runs from 1 April of gReMinVal to 31 March of gReMaxVal. When the
                    ' two values are consecutive years, this covers one April-to-March financial
                    ' year.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNETSA FixedAssetsRegister"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & GlobalVariable1.gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Builds exactly the same envelope as the gateway branch, so both radio
                    ' options send an identical request.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNETSA FixedAssetsRegister"" ISMODIFY=""Yes""><ADD> SET: SVFROMDATE :""01-Apr-" & GlobalVariable1.gReMinVal & """</ADD><ADD> SET: SVTODATE :""31-Mar-" & GlobalVariable1.gReMaxVal & """</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                ' The built envelope is copied into the shared field gReSecFld just before
                ' Response_TallyRequest is read. Any change to the request has to happen before
                ' this assignment.
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                TallyResponse = Nothing
                TallyResponse = GlobalVariable1.Response_TallyRequest
                Try
                    ' If the response is Nothing, Replace throws; the empty Catch swallows that,
                    ' and the Nothing value is then caught by the check below.
                    TallyResponse = TallyResponse.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception
                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception
            End Try
            ' In Visual Basic, comparing a String to Nothing with = treats Nothing as an empty
            ' string, so an empty response also exits here.
            If TallyResponse = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Assets Sold During Year: No Records Found", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None)
                Exit Sub
            End If

            Try
                Dim document As New XmlDocument
                Try
                    ' If the raw text cannot be parsed, the response goes to GetNewXMLFile and a
                    ' file at a fixed path under pfFolderPath is loaded instead. If that also
                    ' fails, the catch below only ends the progress bar.
                    document.Load(New StringReader(TallyResponse))
                Catch ex As Exception
                    GetNewXMLFile(TallyResponse)
                    document.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                ' "/ENVELOPE" is an absolute path, so it matches only the root element and only
                ' when that root is named ENVELOPE. The loop therefore runs once or not at all.
                Dim nodelist As XmlNodeList = document.DocumentElement.SelectNodes("/ENVELOPE")
                Dim JobNo As String = Nothing
                ' Each ArrayList is one column, filled in document order, and index i across all
                ' seven lists forms one grid row. Rows line up only when every record carries
                ' every element; one missing element shifts all later values onto the wrong rows.
                Dim alJobNo As New ArrayList
                Dim SAddress1 As String = Nothing
                Dim alSAddress1 As New ArrayList
                Dim SAddress2 As String = Nothing
                Dim alSAddress2 As New ArrayList
                Dim SAddress3 As String = Nothing
                Dim alSAddress3 As New ArrayList
                Dim SAddress4 As String = Nothing
                Dim alSAddress4 As New ArrayList
                Dim Industry As String = Nothing
                Dim alIndustry As New ArrayList
                Dim Industry1 As String = Nothing
                Dim alIndustry1 As New ArrayList
                For Each node As XmlNode In nodelist
                    ' Mapping to grid cells: TNETSAVCHDISPNAME goes to cell 0, TNETSAFARDAYS1 and
                    ' TNETSAFARDAYS2 to cells 1 and 2, and TNETSAFAROPBAL, TNETSAFARADDITIONS,
                    ' TNETSAFARDEPRN and TNETSAFARCLBAL to cells 3 to 6.
                    Dim Dep_GroupList As XmlNodeList = node.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME")
                    For Each node1 As XmlNode In Dep_GroupList
                        Try
                            JobNo = node1.InnerText
                            alJobNo.Add(JobNo)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Buyer_AddressList As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1")
                    For Each node2 As XmlNode In Buyer_AddressList
                        Try
                            SAddress1 = node2.InnerText
                            alSAddress1.Add(SAddress1)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Buyer_AddressList1 As XmlNodeList = node.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2")
                    For Each node3 As XmlNode In Buyer_AddressList1
                        Try
                            SAddress2 = node3.InnerText
                            alSAddress2.Add(SAddress2)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Consignee_AddressList As XmlNodeList = node.SelectNodes("TNETSAFAROPBAL")
                    For Each node4 As XmlNode In Consignee_AddressList
                        Try
                            SAddress3 = node4.InnerText
                            alSAddress3.Add(SAddress3)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim Consignee_AddressList1 As XmlNodeList = node.SelectNodes("TNETSAFARADDITIONS")
                    For Each node5 As XmlNode In Consignee_AddressList1
                        Try
                            SAddress4 = node5.InnerText
                            alSAddress4.Add(SAddress4)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim IndustryList As XmlNodeList = node.SelectNodes("TNETSAFARDEPRN")
                    For Each node6 As XmlNode In IndustryList
                        Try
                            Industry = node6.InnerText
                            alIndustry.Add(Industry)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim IndustryList1 As XmlNodeList = node.SelectNodes("TNETSAFARCLBAL")
                    For Each node7 As XmlNode In IndustryList1
                        Try
                            Industry1 = node7.InnerText
                            alIndustry1.Add(Industry1)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The row count comes from the TNETSAVCHDISPNAME nodes. alIndustry(i) is read
                    ' outside any Try, so with fewer TNETSAFARDEPRN values the
                    ' ArgumentOutOfRangeException jumps to the catch near the end of parsing. Rows
                    ' added before that point are kept.
                    For i = 0 To Dep_GroupList.Count - 1
                        Dim Jitems As String = alIndustry(i).ToString
                        ' A record whose TNETSAFARDEPRN text is empty gets no grid row.
                        If Jitems = "" Then
                            Continue For
                        End If

                        ' The new row is always the last one, so RowCount - 1 addresses it. Each
                        ' cell has its own Try, so a shorter list leaves only that cell blank.
                        DGV_FixedAssetsAnalysis.Rows.Add()
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(0).Value = alJobNo.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(1).Value = alSAddress1.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(2).Value = alSAddress2.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(3).Value = alSAddress3.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(4).Value = alSAddress4.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(5).Value = alIndustry.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(6).Value = alIndustry1.Item(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next

            Catch ex As Exception
                ' After a parse failure, execution still goes on to build the sheet from whatever
                ' rows were already added.
                GlobalVariable1.EndProgressBar()
            End Try

            ' GFName is the key that ListOfSheetNames uses to produce the suffix for the Vch_
            ' sheet name in both branches below.
            GlobalVariable1.GFName = "LL_FixedAssetsSoldDuringYr"
            If DGV_FixedAssetsAnalysis.RowCount = 0 Then
                ' Worksheets.Add with After inserts the sheet right after the active one and
                ' activates it, so every later ActiveSheet reference means this new sheet.
                Dim mysheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim string1 As String = GlobalVariable1.GFName
                Try
                    Dim string2 As String = GlobalVariable1.ListOfSheetNames(string1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & string2
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True

                    ' Exit Sub is reached only when the naming and writing above all succeed. If
                    ' ListOfSheetNames throws, the blank sheet falls through into the formatting
                    ' block below.
                    Exit Sub
                Catch
                End Try

            Else

                Dim ListSheet_A = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim string1 As String = GlobalVariable1.GFName
                Try
                    Dim string2 As String = GlobalVariable1.ListOfSheetNames(string1)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & string2
                Catch
                End Try

                Try
                    GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try
                Dim ListSheet_ACol = 0
                ' Grid column k's header text goes into sheet row 1, column k + 1.
                For ListSheet_ACol = 0 To DGV_FixedAssetsAnalysis.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, ListSheet_ACol + 1) = DGV_FixedAssetsAnalysis.Columns(ListSheet_ACol).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    ' Header text is left out of the copy because row 1 already holds the headers.
                    DGV_FixedAssetsAnalysis.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_FixedAssetsAnalysis.SelectAll()

                    ' The selected cells come back as tab-separated Unicode text, one line per
                    ' row. The system clipboard is the transfer channel, so whatever it held
                    ' before is replaced and then cleared.
                    Dim result As String = TryCast(DGV_FixedAssetsAnalysis.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(result, TextDataFormat.UnicodeText)
                    ' The paste target starts at A2 and ends at the column letter for ColumnCount
                    ' on row RowCount + 1. For example, 10 grid rows end on row 11, because row 1
                    ' holds the headers.
                    .Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_FixedAssetsAnalysis.ColumnCount) & CStr(DGV_FixedAssetsAnalysis.RowCount + 1), misValue).Select()
                    .Paste()

                    Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes the header row above it.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Dim i As Object
                ' Any column wider than 80 is capped at 80 and set to wrap. For example, a width
                ' of 120 becomes 80 with wrapping, while a width of 40 is left alone.
                For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next

            End If
            Try
                ' These whole-column alignments and styles are applied before columns B:C are
                ' deleted further down, so they shift left with the data.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Try
                    ' After B:C is deleted, the Comma style that was on D:G sits on B:E. Those
                    ' four columns hold the TNETSAFAROPBAL, TNETSAFARADDITIONS, TNETSAFARDEPRN and
                    ' TNETSAFARCLBAL values.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' Removes the two TNETSAFARDAYS columns, so the sheet keeps five of the grid's
                    ' seven columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Delete()
                Catch ex As Exception
                End Try

                Try
                    ' After the deletion only columns A to E hold data, so a blank row 2 across
                    ' those five cells means no data rows. The whole sheet grid is then cleared
                    ' and only the placeholder text is written.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            ' Turning alerts off stops the confirmation dialog that sheet deletion would otherwise
            ' show.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' A1 is still blank only if neither the headers nor the No Records Found text
                ' reached the new sheet.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = vbEmpty Then
                    ' This deletes the Vch_ sheet created above, the active one.
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Fixed Assets Sold During Year: No Records Found", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
            Try
                ' The whole-column alignments set earlier also changed the header row, so row 1 is
                ' centred again here.
                Globals.ThisAddIn.Application.ActiveSheet.range("A1").Select()
                Globals.ThisAddIn.Application.Selection.entirerow.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Any error not handled by the inner handlers is reported with the same no-records
            ' message, and screen updating is turned back on.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Fixed Assets Sold During Year: No Records Found", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.None)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
