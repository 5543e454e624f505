' Asks Tally for its repeated-value vouchers report over a financial-year range and turns the
' reply into a formatted Excel worksheet. Before Response_TallyRequest is called, the request
' envelope is stored in RequestXML and copied to gReSecFld. The returned text is cleaned with
' string and regex replacements, parsed as XML, and each TNETSAACCNAME element becomes one
' four-column row of DGV_RepeatedTrans. Those rows reach a new sheet by a clipboard paste. The
' sheet's name is kept in Org_ShtName so that later steps can reselect it to add a VLOOKUP-filled
' Parent column and sort it.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing
Imports System.ComponentModel
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are turned off before the many Select calls below. Screen
    ''' updating is switched back on in the no-response, error and parse-failure exits.
    ''' </summary>
    Private Sub RepeatedTransactionsAsPerLedgers()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        StartProgressBar1()

        Dim resJ As String = Nothing

        ' Clearing the request and the grid first means a failed run cannot leave rows from an
        ' earlier run to be pasted onto the new sheet.
        RequestXML = Nothing
        DGV_RepeatedTrans.Rows.Clear()
        DGV_RepeatedTrans.DataSource = Nothing

        Try
            ' Both options build the same envelope, running from 1 April of gReMinVal to 31 March
            ' of gReMaxVal. For example, 2022 and 2023 give 01/04/2022 to 31/03/2023. If neither
            ' button is checked, RequestXML stays Nothing.
            If Rb_TallyGateway.Checked = True Then
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNetSA RepeatedValueVouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA RepeatedValueVouchers"" ISMODIFY=""Yes""><ADD> SET:TNETSAShowPrimary :""Yes""</ADD><ADD> SET: SVFROMDATE :01/04/" & gReMinVal & "</ADD><ADD> SET: SVTODATE :31/03/" & gReMaxVal & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            ElseIf Rb_Custom.Checked = True Then
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>TNetSA RepeatedValueVouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TNetSA RepeatedValueVouchers"" ISMODIFY=""Yes""><ADD> SET:TNETSAShowPrimary :""Yes""</ADD><ADD> SET: SVFROMDATE :01/04/" & gReMinVal & "</ADD><ADD> SET: SVTODATE :31/03/" & gReMaxVal & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            End If
            Try
                gReSecFld = RequestXML
            Catch ex As Exception

            End Try
            resJ = Nothing
            ' If the call returns Nothing, the Replace below throws inside its own Try and resJ
            ' stays Nothing, so the check that follows still sees it.
            resJ = Response_TallyRequest()
            Try
                resJ = resJ.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Try
                ' In VB an empty string also compares equal to Nothing, so a blank reply is
                ' treated as Tally not being open. The method then closes the form.
                If resJ = Nothing Then
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try
        EndProgressBar()
        ' These two regex passes reshape the nesting, and their order matters. This pass deletes
        ' every closing TNETSAACCNAME tag.
        Try
            Dim input As String = resJ
            Dim pattern As String = "</TNETSAACCNAME>"
            Dim replacement As String = ""
            Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)

            Dim result As String = rgx.Replace(input, replacement)
            resJ = result
        Catch ex As Exception

        End Try

        ' This pass re-adds a closing TNETSAACCNAME tag after each closing TNETSATBPREVYRBAL tag.
        ' For example, "<TNETSAACCNAME>x</TNETSAACCNAME><TNETSATBPREVYRBAL>y</TNETSATBPREVYRBAL>"
        ' becomes "<TNETSAACCNAME>x<TNETSATBPREVYRBAL>y</TNETSATBPREVYRBAL></TNETSAACCNAME>". That
        ' makes the balance block a child of its account, which is what the relative XPaths below
        ' need. Running the passes in the other order would strip the tags just added.
        Try
            Dim input As String = resJ
            Dim pattern As String = "</TNETSATBPREVYRBAL>"
            Dim replacement As String = "</TNETSATBPREVYRBAL></TNETSAACCNAME>"
            Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)

            Dim result As String = rgx.Replace(input, replacement)
            resJ = result
        Catch ex As Exception

        End Try

        ' On a Nothing reply, a regex step above throws and is caught, leaving resJ Nothing. The
        ' method then just stops the progress bar and adds no sheet.
        If resJ = Nothing Then
            EndProgressBar()
        Else
            Try
                Dim input As String = resJ
                ' Encoded line breaks and quote entities are removed so that text copied into grid
                ' cells carries no embedded newlines or quotes.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As Regex = New Regex(pattern, RegexOptions.Compiled)

                Dim result As String = rgx.Replace(input, replacement)
                resJ = result
            Catch ex As Exception

            End Try
            Try
                'remove special characters and replace with space
                resJ = resJ.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            StartProgressBar()
            Try
                Dim xDoc = New System.Xml.XmlDocument()
                ' If the cleaned text still fails to parse, it is handed to GetNewXMLFile and the
                ' document is loaded from test_Db.XML under pfFolderPath instead. That file is
                ' deleted near the end of the method.
                Try
                    xDoc.Load(New StringReader(resJ))
                Catch ex As Exception
                    GetNewXMLFile(resJ)
                    xDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Only direct TNETSAACCNAME children of the root ENVELOPE are read. Each one
                ' becomes exactly one grid row.
                Dim xNode = xDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim mName As String = ""
                Dim PrimName As String = ""
                Dim PrevoiusTB As String = ""
                Dim CurrentTB As String = ""

                For Each chartNode As XmlNode In xNode
                    Dim roe As Integer = 0
                    Dim xNode1 As XmlNodeList = chartNode.SelectNodes("TNETSAACCNAME")
                    For Each chartNode1 As XmlNode In xNode1
                        ' These variables are reset for each account, so a missing element
                        ' leaves that cell of the row empty.
                        mName = ""
                        PrimName = ""
                        PrevoiusTB = ""
                        CurrentTB = ""
                        ' SelectSingleNode returns Nothing when a path is absent, so InnerText
                        ' throws and the value stays "". For example, an account without a
                        ' TNETSATBPREVYRBAL block still gets a row, with both amount cells blank.
                        Try
                            mName = chartNode1.SelectSingleNode("TNETSADISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            PrimName = chartNode1.SelectSingleNode("TNETSAPRIMARYNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' The first amount is the TNETSARVTAMOUNT text under the debit part of
                            ' the block. The second amount is the whole inner text of the credit
                            ' part.
                            PrevoiusTB = chartNode1.SelectSingleNode("TNETSATBPREVYRBAL/TNETSATBPREVYRCLBAL/TNETSATBPREVYRCLDRBAL/TNETSARVTAMOUNT").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            CurrentTB = chartNode1.SelectSingleNode("TNETSATBPREVYRBAL/TNETSATBPREVYRCLBAL/TNETSATBPREVYRCLCRBAL").InnerText
                        Catch ex As Exception
                        End Try
                        Try
                            ' Values go into grid columns 0 to 3 in this order: display name,
                            ' primary name, then the two amounts. The paste below keeps that order
                            ' on the sheet.
                            DGV_RepeatedTrans.Rows.Add()
                            DGV_RepeatedTrans.Rows(DGV_RepeatedTrans.RowCount - 1).Cells(0).Value = mName
                            DGV_RepeatedTrans.Rows(DGV_RepeatedTrans.RowCount - 1).Cells(1).Value = PrimName
                            DGV_RepeatedTrans.Rows(DGV_RepeatedTrans.RowCount - 1).Cells(2).Value = PrevoiusTB
                            DGV_RepeatedTrans.Rows(DGV_RepeatedTrans.RowCount - 1).Cells(3).Value = CurrentTB
                        Catch ex As Exception
                        End Try
                        roe = roe + 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' GFName is passed to ListOfSheetNames, and its result becomes the suffix of the new
            ' sheet's name.
            GFName = "LL_RepeatTransAsPerLedgerAcs"

            ' With no rows, an empty sheet is still added and named. The "No Records Found" check
            ' further down then labels it.
            If DGV_RepeatedTrans.RowCount = 0 Then
                ' Passing the active sheet as the After argument inserts the new sheet to its
                ' right, and the new sheet becomes the active one.
                Dim ws5 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim lst As String = ListOfSheetNames(GFName)
                Try
                    ' If the rename fails, for example because the name is already in use, the
                    ' sheet keeps Excel's default name. Org_ShtName then records whatever name the
                    ' sheet actually has.
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & lst
                Catch ex As Exception

                End Try


                Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Else
                Dim ws5 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim lst As String = ListOfSheetNames(GFName)

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & lst
                Catch ex As Exception

                End Try

                Org_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Try
                    Delimiters()

                Catch ex As Exception

                End Try
                ' Column headers are written in row 1 from the grid's HeaderText, because the
                ' clipboard copy below leaves the headers out.
                For col As Integer = 0 To DGV_RepeatedTrans.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1) = DGV_RepeatedTrans.Columns(col).HeaderText.ToString
                Next col

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
                ' SelectAll plus GetClipboardContent give tab-separated Unicode text, which Excel
                ' splits into cells when pasted.
                DGV_RepeatedTrans.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_RepeatedTrans.SelectAll()
                Dim dat As DataObject = DGV_RepeatedTrans.GetClipboardContent()
                If dat IsNot Nothing Then
                    Dim stringContent As String = TryCast(dat.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(stringContent, TextDataFormat.UnicodeText)
                End If
                ' The target starts at A2 and ends at row RowCount + 1. For example, 10 grid rows
                ' fill rows 2 to 11, in as many columns as ConvertToLetter's result for
                ' ColumnCount covers.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2" & ":" & ConvertToLetter(DGV_RepeatedTrans.ColumnCount) & (DGV_RepeatedTrans.RowCount + 1)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Clipboard.Clear()
                releaseObject1(ws5)
                ws5 = Nothing

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' ledger names grow in height rather than width.
                For col As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, col + 1).select()
                Next
                Try
                    ' Columns A:B hold names and are left aligned. Columns C:D hold amounts and
                    ' are right aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.cells(1, 1).select
                Catch ex As Exception

                End Try

            End If
            Try
                ' Comma style is applied to column C in both branches, including an empty sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try

            FreezeHeaderRow()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()

            Try
                If (File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                ' Every "-" is removed from columns C:D as a partial match. For example, "-1500"
                ' becomes "1500".
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlPart,
                                                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False,
                                                        SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' The AutoFilter is needed by the sorts below, which go through the sheet's
                ' AutoFilter.Sort. Without it, that object is Nothing and the sorts throw inside
                ' their Try blocks.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try
                HormoniseColName()

                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                ' When all of the first five cells of row 2 are empty, the whole sheet is cleared
                ' and only the "No Records Found" text is left.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                End If
            Catch ex As Exception

            End Try


            Dim d As Integer
            Try
                ' d is the used row count, including the header. For example, a header and 10 data
                ' rows give d = 11, so the fills below run over B2:B11.
                Globals.ThisAddIn.Application.Sheets(Org_ShtName).Select()
                d = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                ' Inserting at B moves the grid's columns to A, C, D and E. So E now holds the
                ' fourth grid column, and column A stays the lookup key.
                Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.
                    xlFormatFromLeftOrAbove)

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' RC[-1] is column A on the same row. The formula looks it up by exact match (last
                ' argument 0) in rows 2 to LedgersCnt of the first two columns of the sheet named
                ' Deleted_ShtName1, and returns column 2. For example, LedgersCnt = 500 gives
                ' R2C1:R500C2. A name that is not found shows #N/A.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 =
                    "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C2,2,0)"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()

                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & d & ""))

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & d & "").Select()
                ' Copying B2:B(d) and pasting it back as values replaces the formulas with their
                ' results, so the column no longer depends on the lookup sheet.
                Globals.ThisAddIn.Application.Selection.Copy

                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()

                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues,
                                                            Operation:=
                                                           Constants.xlNone, SkipBlanks:=False,
                                                            Transpose:=
                                                           False)

                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' The first sort orders A1:E(d) by column E, largest first, treating row 1 as a
                ' header.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Clear()

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Add(
                    Key:=
                   Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & d & ""), SortOn:=XlSortOn.xlSortOnValues,
                    Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName) _
                    .AutoFilter.Sort.SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:E" & d & ""))
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.Header = XlYesNoGuess.xlYes
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.MatchCase = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.Orientation =
                    Constants.xlBoth
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName) _
                    .AutoFilter.Sort.SortMethod = XlSortMethod.xlPinYin
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.Apply

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Clear()
                ' The second sort reuses the sort range already set and orders it by column A
                ' ascending. The sheet is left in name order.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.SortFields.Add(
                    Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2"), SortOn:=XlSortOn.xlSortOnValues,
                    Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.Header = XlYesNoGuess.xlYes
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.MatchCase = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.Orientation =
                    Constants.xlBoth
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName) _
                    .AutoFilter.Sort.SortMethod = XlSortMethod.xlPinYin
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_ShtName).AutoFilter.Sort.Apply

            Catch ex As Exception

            End Try

            ' The progress bar is stopped again at the very end, after the Parent column and sorts
            ' are done. Screen updating is not switched back on here.
            EndProgressBar()
        End If

    End Sub

End Class
