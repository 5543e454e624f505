' Pulls a ledger-wise trial balance from Tally as XML, keeps the accounts that show no debit or
' credit amount, and writes them with their closing balances to a new Excel worksheet. The request
' goes out through GlobalVariable1, and the reply is parsed into Dgv_Display with one row per
' account. The grid is then pasted onto the sheet through the clipboard and cut down by deleting
' columns and blank rows. GlobalVariable1 holds the shared state: the request text, the report
' name used for the sheet name and activity log, and the progress bar closed through
' EndProgressBar. Screen updating is switched off at the start and turned back on along the error
' paths.
Imports System.Data.SqlClient
Imports System.Reflection
Imports Microsoft.Office.Interop

Partial Public Class Frm_OnlyBalNoTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Dgv_Display before building the sheet, so the grid's layout decides which sheet
    ''' columns the later deletes hit: 0 name, 1 opening, 3 debit, 4 credit, 5 and 6 closing split
    ''' by sign, and 2 never filled.
    ''' </summary>
    Public Sub OnlyBalNotTrans()
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Clearing first keeps a repeated run from appending to rows left by an earlier one.
        Dgv_Display.Rows.Clear()
        Dim Pricetext As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try
            ' Asks for Tally's Trial Balance report in XML with opening and transaction amounts
            ' shown, and modifies the report through TDL so that it is listed ledger-wise.
            GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowNett>No</DSPShowNett><DSPShowOpening>Yes</DSPShowOpening><DSPShowTrans>Yes</DSPShowTrans></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""TrialBalance"" ISMODIFY=""Yes""><ADD>  SET: IsLedgerWise :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            ' Copied to gReSecFld so the activity log entry written further down (through
            ' ALgReSecFld) records the request that was sent.
            GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
            Pricetext = Nothing
            Pricetext = GlobalVariable1.Response_TallyRequest()
            Try
                ' Strips every question mark before XML parsing; if the reply is Nothing, Replace
                ' throws, and the empty Catch leaves it Nothing so the check below ends the run.
                Pricetext = Pricetext.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' A failure while getting the reply lands here, and the method leaves before the later
            ' cleanup, so the progress bar is closed and screen updating restored first.
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            GlobalVariable1.HttpReplace()
        Catch ex As Exception
        End Try

        ' For strings, = Nothing is also true for "", so an empty reply also ends here.
        If Pricetext = Nothing Or Pricetext = Nothing Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("A/cs with no transactions: No data was returned from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            Dim objDoc As New Xml.XmlDocument()

            objDoc.Load(New System.IO.StringReader(Pricetext))
            Dim objNodeList As Xml.XmlNodeList
            ' The absolute XPath matches only a root element named ENVELOPE, so this loop runs
            ' once, or not at all when the root has another name; an empty grid then takes the "No
            ' Records Found" path.
            objNodeList = objDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim getName As String = ""
            Dim getParty As String = ""
            Dim getGroup As String = ""
            For Each objNode As Xml.XmlNode In objNodeList
                ' Pairs the nth DSPACCNAME child with the nth DSPACCINFO child purely by position,
                ' with ltli counting names.
                Dim ltli As Integer = 0
                For Each objnode9 As Xml.XmlNode In objNode.SelectNodes("DSPACCNAME")
                    getName = ""

                    Try
                        ' A name node without DSPDISPNAME leaves getName as "", and its row is
                        ' still added.
                        getName = objnode9.SelectSingleNode("DSPDISPNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Dim lrt As Integer = 0
                    Try
                        ' Each pass rescans the DSPACCINFO nodes from the start and skips until
                        ' lrt reaches ltli, so only the matching block is used: the second name
                        ' (ltli 1) skips block 0 and takes block 1. Work grows with the square of
                        ' the account count.
                        For Each objnode99 As Xml.XmlNode In objNode.SelectNodes("DSPACCINFO")
                            If ltli <> lrt Then
                                lrt = lrt + 1
                                Continue For
                            End If
                            Dim OpText As String = Nothing
                            Dim DrText As String = Nothing
                            Dim CrText As String = Nothing
                            Dim ClText As String = Nothing
                            ' Each amount is read in its own Try, so a missing element leaves only
                            ' that value Nothing while the others are still read.
                            Try
                                OpText = objnode99.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                DrText = objnode99.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                CrText = objnode99.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText
                            Catch ex As Exception
                            End Try
                            Try
                                ClText = objnode99.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText
                            Catch ex As Exception
                            End Try
                            ' Every cell below is addressed through RowCount - 1, the row just
                            ' added.
                            Dgv_Display.Rows.Add()
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = getName
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = OpText
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DrText
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = CrText
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClText
                            ' Cell values are Objects, so a Nothing amount compares equal to ""
                            ' here. A ledger with debit and credit both empty or missing keeps its
                            ' values; one with DrText "1500.00" has every cell blanked, including
                            ' its opening amount, and the sheet's blank-row delete on column B
                            ' removes it later.
                            If Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = "" And Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = "" Then
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""

                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""

                            End If


                            ' Runs for blanked rows too, so the closing amount is written back
                            ' after the clear. "-2500.00" goes into cell 5 as "2500.00"; "2500.00"
                            ' goes into cell 6 and cell 5 is emptied. If ClText is Nothing,
                            ' Contains throws, the enclosing Try ends this name's pass, and the
                            ' row keeps what was already set.
                            If ClText.Contains("-") Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ClText.Replace("-", "")
                            Else
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ClText.Replace("-", "")
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                            End If

                            ' The Profit & Loss A/c row is cleared completely, closing included,
                            ' so its blank column B gets it deleted from the sheet.
                            If getName = "Profit & Loss A/c" Then
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = ""
                                Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ""
                            End If

                            lrt = lrt + 1
                        Next
                    Catch ex As Exception
                    End Try
                    ' Incremented after the inner loop even when that loop ended through the
                    ' caught exception, so the next name still pairs with the next block.
                    ltli = ltli + 1
                Next

            Next
            ' Starts at 1, leaving the name column at its default alignment; this affects only the
            ' grid, and the sheet is aligned separately.
            For i = 1 To Dgv_Display.Columns.Count - 1

                Dgv_Display.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next


            ' GFName is both the function name for the activity log and the input to
            ' ListOfSheetNames for naming the new sheet.
            GlobalVariable1.GFName = "Acc_NoTrans"
            Try
                ' On a rerun the activity log is skipped. Otherwise the log fields are filled from
                ' the current request and the active workbook and sheet, and then
                ' TCAAT_AddTo_Table(1) is called. Each workbook lookup has its own Try, so one
                ' failing lookup still lets the entry be written.
                If GlobalVariable1.TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        GlobalVariable1.GetCompanyName()
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.ALgReActualFuncName = GlobalVariable1.GFName
                    GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld
                    GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                    Try
                        GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                    End Try
                    GlobalVariable1.TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception
            End Try

            ' An empty grid still gets its own sheet, with "No Records Found" in bold in A1.
            If Dgv_Display.RowCount = 0 Then

                ' The second argument of Worksheets.Add is After, so the new sheet goes after the
                ' active one and becomes the sheet that every following ActiveSheet call
                ' addresses.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                Dim Name As String = GlobalVariable1.GFName
                Try

                    Dim ListOfSheetNames As String = GlobalVariable1.ListOfSheetNames(Name)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    Exit Sub

                Catch ex As Exception
                End Try
            Else
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), Missing.Value, Missing.Value)
                    Dim Name As String = GlobalVariable1.GFName
                    Try
                        Dim ListOfSheetNames As String = GlobalVariable1.ListOfSheetNames(Name)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames
                    Catch ex As Exception
                    End Try
                    Try
                        GlobalVariable1.Delimiters()
                    Catch ex As Exception
                    End Try
                    Dim i As Int32
                    For i = 0 To Dgv_Display.Columns.Count - 1
                        ' Writes row 1 from the grid's column headers, one cell per grid column,
                        ' before the data is pasted from row 2 down.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_Display.Columns(i).HeaderText.ToString
                    Next
                    Dim myXLS As Object
                    myXLS = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = Missing.Value
                    Dim xlinc As Object
                    xlinc = myXLS
                    xlinc.Range("A1", misValue).EntireRow.Font.Bold = True
                    Dim selection As String

                    ' Leaving out header text stops the headers from appearing twice, since row 1
                    ' already holds them.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

                    Dgv_Display.SelectAll()

                    ' SelectAll plus GetClipboardContent gives the grid as tab-separated lines,
                    ' one per row, which Excel splits into cells when pasted; this overwrites the
                    ' system clipboard, which is cleared after the paste.
                    selection = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

                    Clipboard.SetText(selection, TextDataFormat.UnicodeText)
                    ' The target spans every grid column and row from A2: with 7 columns and 40
                    ' rows it runs from A2 to the ConvertToLetter(7) column at row 41.
                    xlinc.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    xlinc.Paste()

                    Clipboard.Clear()
                    xlinc = Nothing
                    releaseObject1(myXLS)
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
                    ' scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ' Autofit can make a column very wide for long ledger names, so each used
                    ' column is capped at width 80.
                    For a = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, a + 1).select
                    Next

                    Try
                    Catch ex As Exception
                    End Try
                    Try
                        ' Deleting right to left, E then D then C, keeps each delete from shifting
                        ' the letters of the columns still to go. Credit, debit and the unused
                        ' grid column 2 go, leaving name, opening and the two closing columns in A
                        ' to D.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete

                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Delete

                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Delete

                    Catch ex As Exception
                    End Try

                    Try
                        ' Deletes every row whose opening cell in B is blank, which removes the
                        ' rows cleared for having a debit or credit and the Profit & Loss row.
                        ' SpecialCells raises an error when there are no blank cells, and the Try
                        ' absorbs it.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                    Catch ex As Exception
                    End Try

                    Try
                        ' With the opening column gone, A holds the name and B and C hold the two
                        ' sign-split closing columns.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.Delete

                    Catch ex As Exception
                    End Try


                    Try
                        ' Removes the first row under the headers only when it holds no account
                        ' name.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").EntireRow.Delete
                        End If

                    Catch ex As Exception
                    End Try
                    Try
                    Catch ex As Exception
                    End Try
                    Try
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").EntireColumn.select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter from A1 covers the header row and the contiguous data below
                        ' it.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try


                    Try
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try
                    Try
                        ' If row 2 is empty in its first five cells after all the deletions, no
                        ' account qualified, so the whole sheet is cleared and marked "No Records
                        ' Found".
                        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try
                        ' Right-aligns whole columns B to G; after the deletions only B and C
                        ' still hold amounts.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:G2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                Catch ex As Exception
                    ' Errors while building the sheet end here, closing the progress bar and
                    ' restoring screen updating before the message, as on the connection-error
                    ' path.
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("A/cs with no transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            End If
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Errors from parsing or logging land here; EndProgressBar then runs once more after
            ' the Try.
            MessageBox.Show("A/cs with no transactions: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        GlobalVariable1.EndProgressBar()
    End Sub
End Class
