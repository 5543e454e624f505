' Requests the company's registration and configuration details as XML through
' Response_TallyRequest, reads a fixed set of child elements of the ENVELOPE root into one
' Dgv_Display row, and lays that row out on a new Excel worksheet as a two-column list of field
' names and values. Data flows from the request string through text cleanup, an XmlDocument, the
' grid, the clipboard and a transposed paste. Shared fields carry state between steps: RequestXML
' and gReSecFld hold the request, GFName names the sheet, and the activity-log fields are filled
' before TCAAT_AddTo_Table runs. Screen updating and alerts are switched off at the start and
' restored in the outer Finally, which runs on every exit, including the early Exit Sub paths.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    Public Sub Regn_Config_Info_Gen()

        ' Both flags are set back to True only in the outer Finally, so every return from inside
        ' the outer Try, whether by Exit Sub or by exception, still restores them.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            StartProgressBar1()
            Dim ImportXML As String = Nothing
            ' RequestXML is a shared field, and it is assigned before Response_TallyRequest, which
            ' is passed no request of its own.
            RequestXML = Nothing
            Try
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Company GST Details</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Company GST Details"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' The request text is kept in gReSecFld so it can be copied into ALgReSecFld
                    ' for the activity log further down.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                ImportXML = Nothing
                ImportXML = Response_TallyRequest()
                Try
                    ' This removes every question mark anywhere in the response, including any
                    ' inside field values. If the response is Nothing, Replace throws, the
                    ' exception is swallowed, and the check below is what ends the run.
                    ImportXML = ImportXML.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    ' On a String, VB's = Nothing is also true for "", so both a missing and an
                    ' empty response show the message, close the form and exit. The Finally then
                    ' restores the application flags.
                    If ImportXML = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Reached only if one of the statements outside the inner guarded blocks throws.
                ' It returns without a message, leaving the form open.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The bar is stopped here and started again after the entity cleanup, so the user sees
            ' it restart between the fetch and the parse.
            EndProgressBar()
            ' This repeats the empty-response test and returns silently, without closing the form.
            If ImportXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim Str As String
                Str = ImportXML
                ' Encoded line breaks and quotes are dropped rather than decoded, so
                ' "A&#13;&#10;B" becomes "AB" and quote marks vanish from values.
                Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim value As String = reg.Replace(Str, "")
                ImportXML = value
            Catch ex As Exception
            End Try
            ' STartProgressBar is a different method from the StartProgressBar1 called at the
            ' start.
            STartProgressBar()
            Try
                Dim doc As New XmlDocument()
                Try
                    ' The response is parsed from memory first. Only a parse failure takes the
                    ' fallback, which reads the test_Db.XML file under pfFolderPath; that same
                    ' file is deleted after the sheet is built.
                    doc.Load(New IO.StringReader(ImportXML))
                Catch ex As Exception
                    GetNewXMLFile(ImportXML)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim nod As XmlNodeList
                ' The absolute path "/ENVELOPE" can match only the document element. The loop
                ' below therefore runs once when the root is ENVELOPE and not at all otherwise,
                ' and in the second case the grid gets no row.
                nod = doc.DocumentElement.SelectNodes("/ENVELOPE")

                ' These locals are declared outside the loop, so a value read for one node would
                ' carry into the next. Any element that is absent stays Nothing and gives an empty
                ' cell.
                Dim RegistrationName As String = Nothing
                Dim GSTRegistrationType As String = Nothing
                Dim ISOTHTERRITORYASSESSEE As String = Nothing
                Dim GSTREGNUMBER As String = Nothing
                Dim GSTAPPLICABLEDATE As String = Nothing
                Dim GSTR1PERIODICITY As String = Nothing
                Dim ISEWAYBILLAPPLICABLE As String = Nothing
                Dim EWAYBILLAPPLICABLEDATE As String = Nothing
                Dim EWAYBILLAPPLICABLEAMOUNT As String = Nothing
                Dim EWAYBILLAPPLICABLETYPE As String = Nothing
                Dim ISEWAYBILLAPPLICABLEFORINTRA As String = Nothing
                Dim ADDRESSNAME As String = Nothing
                Dim ISGSTADVRCPTON As String = Nothing
                Dim ISGSTRCON As String = Nothing
                Dim LOGICALFIELD As String = Nothing
                Dim GSTApplicableAdd As String = Nothing
                Dim Other_Records As String = Nothing
                Dim GSTShowAlterLUTDetails As String = Nothing

                ' Each lookup is relative to ENVELOPE and finds only direct children. A missing
                ' child makes SelectSingleNode return Nothing, so .InnerText throws, the catch
                ' swallows it, and the variable keeps its previous value.
                For Each node As Xmlnode In nod
                    Dim lCntr As Integer = 0

                    Try
                        ' RegistrationName is filled from the STATENAME element, and it lands in
                        ' grid column 0.
                        RegistrationName = node.selectsinglenode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        GSTRegistrationType = node.selectsinglenode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ISOTHTERRITORYASSESSEE = node.selectsinglenode("ISOTHTERRITORYASSESSEE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        GSTREGNUMBER = node.selectsinglenode("GSTREGNUMBER").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        GSTAPPLICABLEDATE = node.selectsinglenode("GSTAPPLICABLEDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        GSTR1PERIODICITY = node.selectsinglenode("GSTR1PERIODICITY").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ISEWAYBILLAPPLICABLE = node.selectsinglenode("ISEWAYBILLAPPLICABLE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        EWAYBILLAPPLICABLEDATE = node.selectsinglenode("EWAYBILLAPPLICABLEDATE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        EWAYBILLAPPLICABLEAMOUNT = node.selectsinglenode("EWAYBILLAPPLICABLEAMOUNT").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        EWAYBILLAPPLICABLETYPE = node.selectsinglenode("EWAYBILLAPPLICABLETYPE").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ISEWAYBILLAPPLICABLEFORINTRA = node.selectsinglenode("ISEWAYBILLAPPLICABLEFORINTRA").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ADDRESSNAME = node.selectsinglenode("ADDRESSNAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ISGSTADVRCPTON = node.selectsinglenode("ISGSTADVRCPTON").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        ISGSTRCON = node.selectsinglenode("ISGSTRCON").InnerText
                    Catch ex As Exception
                    End Try
                    Dim noRoot As XmlNodeList
                    ' The first LOGICALFIELD child fills GSTApplicableAdd and each later one
                    ' overwrites Other_Records, so with three such children the second is lost.
                    ' Because = Nothing is also true for "", an empty first field lets the next
                    ' one replace it.
                    noRoot = node.SelectNodes("LOGICALFIELD")
                    For Each noRoot1 As Xmlnode In noRoot
                        Try
                            If GSTApplicableAdd = Nothing Then
                                GSTApplicableAdd = noRoot1.InnerText
                            Else
                                Other_Records = noRoot1.InnerText
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    Try
                        GSTShowAlterLUTDetails = node.selectsinglenode("GSTSHOWALTERLUTDETAILS").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ' The 17 values fill cells 0 to 16 of the newly added row, so the grid
                        ' needs at least 17 columns. If it has fewer, the index error is swallowed
                        ' and the remaining cells are left unset.
                        Dgv_Display.Rows.Add()
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = RegistrationName
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = GSTRegistrationType
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = ISOTHTERRITORYASSESSEE
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = GSTREGNUMBER
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = GSTAPPLICABLEDATE
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = GSTR1PERIODICITY
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = ISEWAYBILLAPPLICABLE
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = EWAYBILLAPPLICABLEDATE
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = EWAYBILLAPPLICABLEAMOUNT
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = EWAYBILLAPPLICABLETYPE
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = ISEWAYBILLAPPLICABLEFORINTRA
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(11).Value = ADDRESSNAME
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(12).Value = ISGSTADVRCPTON
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(13).Value = ISGSTRCON
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(14).Value = GSTApplicableAdd
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(15).Value = Other_Records
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(16).Value = GSTShowAlterLUTDetails

                    Catch ex As Exception
                    End Try
                    lCntr = lCntr + 1
                Next
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try


            ' GFName is the base passed to ListOfSheetNames when the new sheet is named.
            GFName = "Regn_Config_Info"

            Try
                GetCompanyName()
            Catch ex As Exception
            End Try

            ALgReActualFuncName = "Regn_Config_Info"
            ' These copies are taken before TCAAT_AddTo_Table, so that call sees this run's
            ' function name and request.
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld

            Try
                ' Each workbook and sheet lookup is guarded on its own, so with no active workbook
                ' the log fields simply keep their earlier values.
                ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try

            Try
                ActivityLogWrkShtName = Globals.ThisAddIn.Application.Activesheet.Name
            Catch ex As Exception
            End Try

            Try
                ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Catch ex As Exception
            End Try

            ' This runs whether or not any grid row was produced.
            TCAAT_AddTo_Table(1)  'Adding data to table TCAAT

            ' With no grid rows no sheet is added, so the steps after this block that work on
            ' the active sheet are skipped: it is still the user's own sheet.
            If Dgv_Display.RowCount() = 0 Then
            Else
                Dim RepWrkSheet1 As Object
                ' Passing only the After argument adds the sheet right after the current active
                ' sheet, and Excel makes the new sheet active. Every later Activesheet call
                ' therefore targets this report sheet.
                RepWrkSheet1 = Globals.ThisAddIn.Application.Activeworkbook.Worksheets.Add(, Globals.ThisAddIn.Application.Activeworkbook.Sheets(Globals.ThisAddIn.Application.Activesheet.name))
                Dim SheetName As String
                SheetName = GFName
                Try
                    Dim sheet_name1 As String = Nothing
                    ' If naming fails, the error is swallowed and the sheet keeps Excel's default
                    ' name, with Act_SheetName_Dup left unchanged.
                    sheet_name1 = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.Activesheet.Name = sheet_name1
                    Act_SheetName_Dup = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                Dim i1 As Integer = 0
                Dim c1 As Integer = 0
                For c1 = 0 To Dgv_Display.Columns.Count - 1
                    ' Row 1 receives the grid's column header texts in column order, one per cell
                    ' starting at A.
                    Globals.ThisAddIn.Application.Activesheet.cells(1, c1 + 1) = Dgv_Display.Columns(c1).HeaderText.ToString
                Next
                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.Activesheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    'First row bold
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Header text is left out of the copy because row 1 already holds the headers.
                    ' The tab-separated text is pasted into a block that starts at A2 and is
                    ' ColumnCount wide and RowCount tall; with one grid row that is row 2 only.
                    ' The clipboard is cleared afterwards, so whatever the user had on it is gone.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim s As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(s, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & CStr(Dgv_Display.RowCount + 1), misValue).Select()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    .Paste()
                    Clipboard.Clear()
                End With
                ' Later steps reach the sheet again through Activesheet rather than through
                ' xlWorkSheet.
                releaseObject1(xlWorkSheet)

                With Globals.ThisAddIn.Application.Activesheet.Tab
                    .ColorIndex = 33
                End With
                Globals.ThisAddIn.Application.Activesheet.columns.autofit()

                With Globals.ThisAddIn.Application.Activesheet.UsedRange
                    .VerticalAlignment = XlVAlign.xlVAlignTop
                    .HorizontalAlignment = XlHAlign.xlHAlignLeft
                End With
                With Globals.ThisAddIn.Application.Activesheet.Columns("A")
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                End With
                Globals.ThisAddIn.Application.Activesheet.Rows(2).Select()

                With Globals.ThisAddIn.Application.Activesheet
                    .Application.ActiveWindow.FreezePanes = True
                End With
                Globals.ThisAddIn.Application.Activesheet.cells(1, 1).select()
                'Sending 1st row to center & 1st row bold
                With Globals.ThisAddIn.Application.Activesheet
                    .Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                End With

                Globals.ThisAddIn.Application.Activesheet.columns.autofit()
                Dim c As Object

                ' Columns are first autofitted, then each column wider than 80 is capped at 80 and
                ' set to wrap text, so long values grow taller instead of wider.
                For c = 0 To Globals.ThisAddIn.Application.Activesheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.Activesheet.cells(1, c + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.Activesheet.cells(1, c + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.Activesheet.cells(1, c + 1).select()
                Next
            End If
            ' When the grid is empty this selects A1 on the user's own active sheet, since no
            ' report sheet was added.
            Globals.ThisAddIn.Application.Activesheet.cells(1, 1).select()
            EndProgressBar()
            Try
                ' The fallback parse file is deleted on every run that gets this far, whichever
                ' parse path was taken.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                ' Here Exit Try skips the rest of this block only, and the steps below still run.
                If Dgv_Display.RowCount() = 0 Then Exit Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' A1:Q2 covers the header row and the first data row across 17 columns. Pasting
                ' with Transpose at A4 lays them out as A4:B20, with headers in A and values in B.
                ' Deleting rows 1 to 3 then moves that block up to A1:B17, so column B row n holds
                ' grid cell n-1.
                Globals.ThisAddIn.Application.Range("A1:Q2").Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Range("A4").select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, _
            Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, _
            SkipBlanks:=False, Transpose:=True)

                Globals.ThisAddIn.Application.Range("C13").Select()
                Globals.ThisAddIn.Application.CutCopyMode = False

                Globals.ThisAddIn.Application.Columns("A:A").Select

                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:3").Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                Globals.ThisAddIn.Application.Activesheet.Columns.autofit()

                Globals.ThisAddIn.Application.Activesheet.Range("A1").Select()

                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' below code hardcoded on 09DEC2022 as alignment not getting set
                Globals.ThisAddIn.Application.Activesheet.Range("B1:B4").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' below code hardcoded on 09DEC2022 as alignment not getting set
                Globals.ThisAddIn.Application.Activesheet.Range("B6:B7").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' below code hardcoded on 09DEC2022 as alignment not getting set
                Globals.ThisAddIn.Application.Activesheet.Range("B10:B17").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                ' below code hardcoded on 09DEC2022 as alignment not getting set
                Globals.ThisAddIn.Application.Activesheet.Range("B5").Select()
                ' B5 holds grid cell 4 (GSTAPPLICABLEDATE) and B8:B9 hold cells 7 and 8
                ' (EWAYBILLAPPLICABLEDATE and EWAYBILLAPPLICABLEAMOUNT). These are right-aligned,
                ' while the ranges above set the other value cells in B1:B17 to the left.
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                ' below code hardcoded on 09DEC2022 as alignment not getting set
                Globals.ThisAddIn.Application.Activesheet.Range("B8:B9").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight


            Catch ex As Exception
            End Try
            Try
                If Dgv_Display.RowCount() = 0 Then Exit Try
                ' Added 20AUG22
                HormoniseColName()
                ' Both calls run only when a report sheet was built, and they act after the
                ' transpose, so they see the two-column layout.
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            ' Date: 03-07-2023
            ' Code Change Desc.: If record count is '0' then it deletes all data and puts message "No Records Found"
            Try
                If Dgv_Display.RowCount() = 0 Then Exit Try
                ' After transposing, A2 holds the second header, so this test only passes when
                ' A2:E2 are all empty. It then clears every cell of the active sheet.
                If (Globals.ThisAddIn.Application.Activesheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.Activesheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.Activesheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.Activesheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.Activesheet.Cells(2, 5).Value = Nothing) Then
                    Globals.ThisAddIn.Application.Activesheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    ' After the clear, the sheet keeps only this message in A1. Autofit then sizes
                    ' column A to it.
                    Globals.ThisAddIn.Application.Activesheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.Activesheet.Columns.Autofit()
                End If

            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.Activesheet.cells(1, 1).select()
            ' The form closes here on success. The outer Finally still runs before the second
            ' Close below.
            Me.Close()
        Catch ex As Exception
            EndProgressBar()
            ' Any unexpected error lands here. The Finally restores screen updating and alerts,
            ' and the Close after End Try still closes the form.
            EndProgressBar()

        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' This Close is reached after a normal finish and also after the outer Catch, so the form
        ' always closes unless an early Exit Sub returned first.
        Me.Close()
    End Sub
End Class
