' Asks the connected accounting application for the company's GST registration settings, puts them
' in a grid and writes them to a new Excel worksheet as a two-column label/value list. RequestXML
' and gReSecFld are set before Response_TallyRequest is called. The response string is then
' cleaned, parsed into an XmlDocument and read into one Dgv_Display row. The grid is copied to a
' new sheet through the clipboard and transposed. The shared globals used here are GFName, the
' activity-log fields and pfFolderPath.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions

Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

    Public Sub Regn_Config_Info_Gen()
        ''Screen Update Setting
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim requestStreamContent As String

        Try

            StartProgressBar1()

            requestStreamContent = Nothing
            RequestXML = Nothing
            Try
                ' The request asks for an XML export of the report named "Company GST Details",
                ' with ISMODIFY set to Yes; Chr(34) supplies the double quotes around each
                ' attribute value.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Company GST Details</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Company GST Details" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & "></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                Try
                    ' The request text is kept in gReSecFld, which is copied into ALgReSecFld for
                    ' the activity log further down.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try

                ' Execute the request
                requestStreamContent = Nothing
                ' The returned string is the raw response; a Nothing result is later read as the
                ' application not being open or no company being selected.
                requestStreamContent = Response_TallyRequest()

                Try
                    ' Replace the "?" indicating 'empty" with blank.
                    requestStreamContent = requestStreamContent.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()

                Catch ex As Exception

                End Try

                Try
                    ' For strings, VB's = Nothing is also true for "", so a response of "?"
                    ' becomes "" above and also shows this message. Exit Sub here leaves the
                    ' method before any parsing.
                    If requestStreamContent = Nothing Then
                        EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True

                        Me.Close()

                        Exit Sub
                    End If
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' Any other failure while building or sending the request ends the method
                ' silently, restoring only the progress bar and screen updating.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()

            Catch ex As Exception

            End Try

            EndProgressBar()

            ' Second guard so an empty response never reaches the regex or the XML parser; unlike
            ' the first one, it exits without a message.
            If requestStreamContent = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            '' To Replace Some string values
            Try
                Dim input As String = requestStreamContent
                ' Removes escaped CR/LF entities and &quot; so multi-line values such as an
                ' address collapse to one line; "Line1&#13;&#10;Line2" becomes "Line1Line2".
                Dim reg As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim newString As String = reg.Replace(input, "")
                requestStreamContent = newString
            Catch ex As Exception

            End Try

            STartProgressBar()

            Try
                ' A raw U+0005 character is not legal in XML 1.0, so it is turned into a space
                ' before loading; otherwise XmlDocument.Load would reject the text.
                requestStreamContent = requestStreamContent.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try

                Dim FullDoc = New XmlDocument()
                Try
                    ' If the string will not parse, GetNewXMLFile is given the content, and the
                    ' document is reloaded from test_Db.XML under pfFolderPath. If that load also
                    ' fails, the exception reaches the Catch further down and the method ends. The
                    ' file is deleted near the end of the method.
                    FullDoc.Load(New StringReader(requestStreamContent))
                Catch ex As Exception
                    GetNewXMLFile(requestStreamContent)

                    FullDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' "/ENVELOPE" is an absolute path, so it can only match the document's root
                ' element. The loop therefore runs once when the root is ENVELOPE and not at all
                ' otherwise, giving at most one grid row.
                Dim ENVLPE As XmlNodeList = FullDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ' Each value stays Nothing when its element is missing. SelectSingleNode then
                ' returns Nothing, reading .InnerText throws, and the per-field Catch skips that
                ' field only.
                Dim StateName As String = Nothing
                Dim GSTRegnType As String = Nothing
                Dim IsOTHTerritoryAssessee As String = Nothing 'YES
                Dim GSTRegnNo As String = Nothing
                Dim GSTAppDate As String = Nothing '01/07/2017
                Dim GSTR1Periodicity As String = Nothing 'Monthly
                Dim IsEWaybillApplicable As String = Nothing 'No
                Dim EWaybillAppDate As String = Nothing '01 - Apr - 2021
                Dim EWaybillApplicableAmt As String = Nothing '5000l
                Dim EWayBillApplicableType As String = Nothing
                Dim IsEWaybillApplicableForIntra As String = Nothing  'No
                Dim Addressname As String = Nothing
                Dim IsGSTAdvRcptOn As String = Nothing ' Yes
                Dim IsGSTRcon As String = Nothing ' No
                Dim GSTREGNMENTPERIOD As String = Nothing
                Dim GSTSECONDLOGICALFIELD As String = Nothing
                Dim GSTSHOWALTERLUTDETAILS As String = Nothing

                For Each employeeNodes As XmlNode In ENVLPE

                    Dim Counterrr As Integer = 0

                    Try
                        StateName = employeeNodes.SelectSingleNode("STATENAME").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        GSTRegnType = employeeNodes.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        IsOTHTerritoryAssessee = employeeNodes.SelectSingleNode("ISOTHTERRITORYASSESSEE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        GSTRegnNo = employeeNodes.SelectSingleNode("GSTREGNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        GSTAppDate = employeeNodes.SelectSingleNode("GSTAPPLICABLEDATE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        GSTR1Periodicity = employeeNodes.SelectSingleNode("GSTR1PERIODICITY").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        IsEWaybillApplicable = employeeNodes.SelectSingleNode("ISEWAYBILLAPPLICABLE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        EWaybillAppDate = employeeNodes.SelectSingleNode("EWAYBILLAPPLICABLEDATE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        EWaybillApplicableAmt = employeeNodes.SelectSingleNode("EWAYBILLAPPLICABLEAMOUNT").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        EWayBillApplicableType = employeeNodes.SelectSingleNode("EWAYBILLAPPLICABLETYPE").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        IsEWaybillApplicableForIntra = employeeNodes.SelectSingleNode("ISEWAYBILLAPPLICABLEFORINTRA").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        Addressname = employeeNodes.SelectSingleNode("ADDRESSNAME").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        IsGSTAdvRcptOn = employeeNodes.SelectSingleNode("ISGSTADVRCPTON").InnerText

                    Catch ex As Exception

                    End Try

                    Try
                        IsGSTRcon = employeeNodes.SelectSingleNode("ISGSTRCON").InnerText

                    Catch ex As Exception

                    End Try

                    ' The first LOGICALFIELD fills GSTREGNMENTPERIOD. Every later one overwrites
                    ' GSTSECONDLOGICALFIELD, so fields A, B, C give A and C. Because = Nothing is
                    ' also true for "", an empty first field lets the second one fill
                    ' GSTREGNMENTPERIOD.
                    Dim LFD_1 As XmlNodeList = employeeNodes.SelectNodes("LOGICALFIELD")

                    For Each LName As XmlNode In LFD_1
                        Try
                            If GSTREGNMENTPERIOD = Nothing Then
                                GSTREGNMENTPERIOD = LName.InnerText
                            Else
                                GSTSECONDLOGICALFIELD = LName.InnerText
                            End If
                        Catch ex As Exception

                        End Try
                    Next

                    Try
                        GSTSHOWALTERLUTDETAILS = employeeNodes.SelectSingleNode("GSTSHOWALTERLUTDETAILS").InnerText

                    Catch ex As Exception

                    End Try
                    ''Adding Values to Grid View
                    Try
                        ' Cells 0 to 16 must match the order and count of Dgv_Display's columns.
                        ' The 17 columns also fix the A:Q width used by the transpose step near
                        ' the end.
                        Dgv_Display.Rows.Add()
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(0).Value = StateName
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(1).Value = GSTRegnType
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(2).Value = IsOTHTerritoryAssessee
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(3).Value = GSTRegnNo
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(4).Value = GSTAppDate
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(5).Value = GSTR1Periodicity
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(6).Value = IsEWaybillApplicable
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(7).Value = EWaybillAppDate
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(8).Value = EWaybillApplicableAmt
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(9).Value = EWayBillApplicableType
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(10).Value = IsEWaybillApplicableForIntra
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(11).Value = Addressname
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(12).Value = IsGSTAdvRcptOn
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(13).Value = IsGSTRcon
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(14).Value = GSTREGNMENTPERIOD
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(15).Value = GSTSECONDLOGICALFIELD
                        Dgv_Display.Rows.Item(Dgv_Display.RowCount - 1).Cells(16).Value = GSTSHOWALTERLUTDETAILS


                    Catch ex As Exception

                    End Try

                    Counterrr = Counterrr + 1

                Next
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' GFName is set before GetCompanyName runs, and it is later the base for the new
            ' sheet's name.
            GFName = "Regn_Config_Info"

            Try
                GetCompanyName()
            Catch ex As Exception

            End Try

            ''Activity Log
            ALgReActualFuncName = "Regn_Config_Info"
            ' Each Excel lookup below has its own Try, so when no workbook or sheet is active the
            ' matching activity-log global keeps whatever value it already had.
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld

            Try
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

            ALgReintFld = "General Info"

            'Activity Log
            TCAAT_AddTo_Table(1)


            ''Display Datagrid in Excel Starts

            If Dgv_Display.RowCount = 0 Then
            Else

                ' A sheet is added only when the grid has rows. Worksheets.Add activates the new
                ' sheet after the current one, and every later ActiveSheet call depends on that.
                Dim xlsheet As Object
                xlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ActiveSheetName As String = GFName

                Try
                    ' If the rename fails, the sheet keeps Excel's default name and
                    ' Act_SheetName_Dup is not updated.
                    Dim xlsSheetName As String = ListOfSheetNames(ActiveSheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = xlsSheetName
                    Act_SheetName_Dup = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                Dim Counterrr As Integer = 0
                Dim startcount As Integer = 0
                ' Headers are written cell by cell into row 1, because the clipboard copy below
                ' leaves out header text and is pasted from row 2.
                For s As Integer = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, s + 1) = Dgv_Display.Columns.Item(s).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    ' SelectAll with header-free copy mode gives the rows as tab-separated Unicode
                    ' text. This replaces the user's clipboard until it is cleared below. The
                    ' target starts at A2 and spans ColumnCount columns, so a grid with RowCount 1
                    ' ends at row 2.
                    Dim dataInClipboard As String = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & (Dgv_Display.RowCount + 1), misValue).Select()

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before freezing keeps the header row visible when the sheet
                ' scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = _
                            Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Caps any autofitted column wider than 80 at 80 and turns on wrap text, so a long
                ' address column wraps instead of stretching the sheet.
                For i As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select

                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select


                Next


            End If


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            EndProgressBar()

            Try
                ' The fallback file is removed whether or not the fallback parse was used.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' A1:Q2, the header row and the one data row, is pasted transposed at A4. Labels
                ' land in A4:A20 and values in B4:B20. Deleting rows 1 to 3 removes the wide
                ' layout and moves the list up to A1:B17.
                Globals.ThisAddIn.Application.Range("A1:Q2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Range("A4").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=True)
                Globals.ThisAddIn.Application.Range("C13").Select()
                Globals.ThisAddIn.Application.CutCopyMode = 0
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:3").Select()
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Rows 1 to 17 follow the grid column order. B5, B8 and B9 hold the GST applicable
                ' date, e-way bill date and amount, so they are right-aligned and the other values
                ' are left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B4").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B6:B7").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B10:B17").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B8:B9").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Catch ex As Exception

            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try

                ' An empty cell's Value is Nothing. When the first five cells of row 2 are all
                ' empty, the whole sheet is cleared and only the "No Records Found" text is left.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                   Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit

                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Me.Close()

        Catch ex As Exception
            ' Any unhandled failure ends here without a message, restoring the progress bar,
            ' screen updating and alerts before the form closes.
            EndProgressBar()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try


        Me.Close()

    End Sub
End Class
