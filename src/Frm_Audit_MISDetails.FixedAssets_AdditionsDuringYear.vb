' Builds a fixed-asset register request for the financial year range, sends it to Tally, and turns
' the XML reply into rows of a grid and then into a new Excel worksheet. The request text is
' stored in GlobalVariable1.RequestXML and gReSecFld before Response_TallyRequest is called, and
' the reply is read into six parallel lists, one per grid column. Rows are built by pairing
' entries at the same index across those lists. The grid is copied through the clipboard into a
' sheet named "Vch_" plus the suffix from ListOfSheetNames, then formatted and trimmed. A "No
' Records Found" message or sheet replaces the data when nothing usable comes back.
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports System.IO
Imports WINCER_GRD
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssets_AdditionsDuringYear()
        ' Screen updating stays off while the many sheet edits below run, so Excel does not redraw
        ' after each one.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' The grid must be unbound for the Rows.Add calls further down, and clearing drops rows
        ' left over from an earlier run.
        DGV_FixedAssetsAnalysis.Rows.Clear()
        DGV_FixedAssetsAnalysis.DataSource = Nothing
        Dim R_sData As String = Nothing
        Try

            ' Reset first so that if neither radio button is checked, the request stays Nothing
            ' rather than keeping an older request.
            GlobalVariable1.RequestXML = Nothing
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' Chr(34) puts double quotes around the report name and the dates. With
                    ' gReMinVal 2022 and gReMaxVal 2023 the range sent is "01-Apr-2022" to
                    ' "31-Mar-2023".
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "TNETSA FixedAssetsRegister" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & GlobalVariable1.gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & GlobalVariable1.gReMaxVal & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' The custom option sends exactly the same request text as the gateway option.
                    GlobalVariable1.RequestXML = "<ENVELOPE><HEADER> <VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>TNETSA FixedAssetsRegister</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "TNETSA FixedAssetsRegister" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "><ADD> SET: SVFROMDATE :" & Chr(34) & "01-Apr-" & GlobalVariable1.gReMinVal & Chr(34) & "</ADD><ADD> SET: SVTODATE :" & Chr(34) & "31-Mar-" & GlobalVariable1.gReMaxVal & Chr(34) & "</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                R_sData = Nothing

                ' Any exception thrown while building or sending the request lands in the outer
                ' Catch of this block, which ends the run with a connection message.
                R_sData = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Question marks are stripped from the reply before parsing. If the reply is
                    ' Nothing, Replace throws, the error is ignored, and the Nothing check below
                    ' ends the run.
                    R_sData = R_sData.Replace("?", "")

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
                Return

            End Try


            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' In VB, comparing a string to Nothing is also true for an empty string. Either case
            ' ends the run with no sheet, and the user is told no records were found.
            If R_sData = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Fixed Assets Additions During Year: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)

                Exit Sub
            End If

            Try
                Dim XmlDoc As New XmlDocument
                Try
                    ' The reply is parsed directly first. If it is not well-formed XML, it is
                    ' handed to GetNewXMLFile and the document is loaded from test_Db.XML under
                    ' pfFolderPath\WINCER\T_CAAT instead.
                    XmlDoc.Load(New StringReader(R_sData))
                Catch ex As Exception
                    GetNewXMLFile(R_sData)
                    XmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Dim root As XmlNodeList
                ' The absolute path "/ENVELOPE" matches only when ENVELOPE is the root element.
                ' Any other root gives an empty list, no rows, and the no-records sheet.
                root = XmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim u As String = Nothing
                ' The lists feed the grid columns as follows: arrBlank to 0, arrBlank1 to 1,
                ' arrBlank6 to 2, arrBlank7 to 3, arrBlank5 to 4, arrBlank2 to 5, and arrBlank3 to
                ' 6. Each list is filled in document order.
                Dim arrBlank As New ArrayList
                Dim z As String = Nothing
                Dim arrBlank1 As New ArrayList

                Dim zz As String = Nothing
                Dim arrBlank6 As New ArrayList

                Dim zz1 As String = Nothing
                Dim arrBlank7 As New ArrayList

                Dim zz2 As String = Nothing
                Dim arrBlank5 As New ArrayList

                Dim zz3 As String = Nothing
                Dim arrBlank2 As New ArrayList

                Dim zz4 As String = Nothing
                Dim arrBlank3 As New ArrayList
                For Each objElement As XmlNode In root
                    Dim Billvch_Nm As XmlNodeList
                    Dim FardaysCostChange1 As XmlNodeList
                    Dim FardaysCostChange2 As XmlNodeList
                    Dim farOpBalCost As XmlNodeList
                    Dim farAdditions As XmlNodeList
                    Dim farDepn As XmlNodeList
                    Dim farClBalCost As XmlNodeList


                    ' The number of display names found here sets how many rows the loop below can
                    ' produce.
                    Billvch_Nm = objElement.SelectNodes("TNETSAVCHNAME/TNETSAVCHDISPNAME")
                    For Each Vch1_No As XmlNode In Billvch_Nm
                        Try
                            u = Vch1_No.InnerText
                            arrBlank.Add(u)

                        Catch ex As Exception

                        End Try

                    Next
                    ' The two TNETSAFARDAYS values fill grid columns 1 and 2, which are deleted
                    ' from the sheet later.
                    FardaysCostChange1 = objElement.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS1")
                    For Each Vch1_No As XmlNode In FardaysCostChange1
                        Try
                            z = Vch1_No.InnerText
                            arrBlank1.Add(z)

                        Catch ex As Exception

                        End Try

                    Next

                    FardaysCostChange2 = objElement.SelectNodes("TNETSAFARDAYS/TNETSAFARDAYS2")
                    For Each Vch1_No As XmlNode In FardaysCostChange2
                        Try
                            zz = Vch1_No.InnerText
                            arrBlank6.Add(zz)

                        Catch ex As Exception

                        End Try

                    Next

                    ' These three nodes and the one for depreciation are direct children of
                    ' ENVELOPE, unlike the nested name and days nodes.
                    farOpBalCost = objElement.SelectNodes("TNETSAFAROPBAL")
                    For Each Vch1_No As XmlNode In farOpBalCost
                        Try
                            zz1 = Vch1_No.InnerText
                            arrBlank7.Add(zz1)

                        Catch ex As Exception

                        End Try

                    Next

                    farAdditions = objElement.SelectNodes("TNETSAFARADDITIONS")
                    For Each Vch1_No As XmlNode In farAdditions
                        Try
                            zz2 = Vch1_No.InnerText
                            arrBlank5.Add(zz2)

                        Catch ex As Exception

                        End Try

                    Next
                    farDepn = objElement.SelectNodes("TNETSAFARDEPRN")
                    For Each Vch1_No As XmlNode In farDepn
                        Try
                            zz3 = Vch1_No.InnerText
                            arrBlank2.Add(zz3)

                        Catch ex As Exception

                        End Try

                    Next

                    farClBalCost = objElement.SelectNodes("TNETSAFARCLBAL")
                    For Each Vch1_No As XmlNode In farClBalCost
                        Try
                            zz4 = Vch1_No.InnerText
                            arrBlank3.Add(zz4)

                        Catch ex As Exception

                        End Try

                    Next

                    ' One candidate row per name, matched by index. For example, if the additions
                    ' are "" and "1500", row 0 is skipped and row 1 is kept. If the additions list
                    ' is shorter than i, pqrs is Nothing and the row is still added, with cell 4
                    ' left blank.
                    For i As Integer = 0 To Billvch_Nm.Count - 1

                        Dim pqrs As String = If(i < arrBlank5.Count, arrBlank5(i).ToString, Nothing)
                        ' A row is skipped only when an additions entry exists at this index and
                        ' is empty.
                        If i < arrBlank5.Count AndAlso pqrs = "" Then
                            Continue For
                        End If

                        DGV_FixedAssetsAnalysis.Rows.Add()
                        ' Each cell is written in its own Try, so a list too short for index i
                        ' leaves only that cell empty instead of dropping the row.
                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(0).Value = arrBlank.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(1).Value = arrBlank1.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(2).Value = arrBlank6.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(3).Value = arrBlank7.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(4).Value = arrBlank5.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(5).Value = arrBlank2.Item(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_FixedAssetsAnalysis.Rows(DGV_FixedAssetsAnalysis.RowCount - 1).Cells(6).Value = arrBlank3.Item(i)
                        Catch ex As Exception

                        End Try


                    Next

                Next
            Catch ex As Exception
                ' A parse failure only stops the progress bar. Execution carries on to build a
                ' sheet from whatever rows were added before the failure.
                EndProgressBar()
            End Try

            ' GFName is the key passed to ListOfSheetNames, and its result becomes the part of the
            ' new sheet's name after "Vch_".
            GFName = "LL_FixedAssetsAddtDuringYr"

            If DGV_FixedAssetsAnalysis.RowCount = 0 Then
                ' The new sheet is added after the active sheet and becomes the active sheet,
                ' which every later ActiveSheet call relies on.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim v_vch As String = GFName
                Try
                    Dim MISno As String

                    MISno = GlobalVariable1.ListOfSheetNames(v_vch)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & MISno
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    ' This path returns right after writing the message. If any step in it throws,
                    ' control falls through to the shared formatting and the empty-sheet check
                    ' below.
                    Exit Sub
                Catch ex As Exception

                End Try
            Else

                Dim k As Integer = 0
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim v1_vch As String = GFName
                Try
                    Dim MISno1 As String

                    MISno1 = GlobalVariable1.ListOfSheetNames(v1_vch)
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & MISno1

                Catch ex As Exception

                End Try

                Try
                    ' Failures in Delimiters are ignored, and the paste goes ahead regardless.
                    GlobalVariable1.Delimiters()
                Catch ex As Exception

                End Try

                ' Header k of the grid goes to cell (1, k+1), so the grid's column order becomes
                ' the sheet's column order.
                For k = 0 To DGV_FixedAssetsAnalysis.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, CInt(k + 1)) = DGV_FixedAssetsAnalysis.Columns(k).HeaderText.ToString

                Next


                Dim objSheet As Object
                objSheet = Globals.ThisAddIn.Application.ActiveSheet

                objSheet.Range("A1").EntireRow.Font.Bold = True

                ' Headers are left out of the copied text because row 1 already holds them.
                ' SelectAll is needed because GetClipboardContent copies only the selected cells.
                DGV_FixedAssetsAnalysis.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_FixedAssetsAnalysis.SelectAll()
                Dim ss As String = TryCast(DGV_FixedAssetsAnalysis.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                ' The grid text replaces whatever the user had on the clipboard, and the clipboard
                ' is cleared once the paste is done.
                Clipboard.SetText(ss, TextDataFormat.UnicodeText)

                ' The paste target starts at A2 and is sized to the grid. With 7 columns and 10
                ' rows it spans row 2 to row 11 of columns A to ConvertToLetter(7).
                objSheet.Range("A2:" & ConvertToLetter(DGV_FixedAssetsAnalysis.ColumnCount) & DGV_FixedAssetsAnalysis.RowCount + 1).Select()
                objSheet.Paste()
                Clipboard.Clear()
                releaseObject1(objSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes freezes the header row above it.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Dim b As Object
                ' Column widths above 80 are capped at 80, and those columns switch to wrapped
                ' text so their long values stay readable.
                For b = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, b + 1).select()
                Next
            End If

            Try
                ' Selecting entire columns A:B sets left alignment on row 1 as well, which is why
                ' the header row is centered again near the end.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:E2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Try
                    ' These styles are applied before columns B:C are deleted, so they shift two
                    ' places left. For example, the Comma style set on D:G ends up on B:E.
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
                    HormoniseWorksheetName()


                Catch ex As Exception

                End Try


                Try
                    ' Deleting B:C removes the two TNETSAFARDAYS columns. That leaves the name,
                    ' opening balance, additions, depreciation and closing balance in A to E,
                    ' which is why the next check looks at five cells.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Delete()
                Catch ex As Exception

                End Try


                Try
                    ' If every one of A2 to E2 is empty, the whole sheet is cleared and only the
                    ' message is written in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            ' With alerts off, deleting the sheet below happens without a confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False


            Try
                ' An empty A1 leads to deleting the new "Vch_" sheet, the active one, and reporting
                ' that no records were found.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.ActiveSheet.Delete()
                    EndProgressBar()
                    MessageBox.Show("Fixed Assets Additions During Year: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

            Catch ex As Exception

            End Try

            Try
                ' The header row is centered again because the column-wide left alignment set
                ' earlier also covered row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Catch ex As Exception

            End Try

            ' On the normal path the run ends here, with the new sheet active and cell A1
            ' selected.
            EndProgressBar()

        Catch ex As Exception
            ' Any error not caught by an inner handler is reported to the user as no records
            ' found, and screen updating is turned back on.
            EndProgressBar()
            MessageBox.Show("Fixed Assets Additions During Year: No Records Found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Exit Sub

        End Try
    End Sub

End Class
