' Requests a company's GST registration and e-way bill settings as an XML export, parses the
' ENVELOPE record into one row of the Dgv_Display grid, and writes that grid to a newly added
' Excel worksheet. Regn_Config_Info drives the whole flow. It builds the request, reads the reply,
' and falls back to GetNewXMLFile when the reply will not parse. It then logs the run through
' shared activity-log fields and transposes the sheet into a two-column label/value list. State is
' shared with the rest of the add-in through module-level fields such as RequestXML, gReSecFld,
' GFName and pfFolderPath, and through the Windows clipboard used for the paste.
Imports System.IO
Imports System.Xml
Imports Microsoft.Office.Interop.Excel
Public Class Frm_Regn_Config_Info


    ''' <summary>
    ''' Runs the full export-to-sheet flow; almost every step is wrapped in its own Try so a failing
    ''' step is skipped rather than aborting the run.
    ''' </summary>
    Public Sub Regn_Config_Info()
        ' Screen updating and alerts are turned off for the whole run; the normal end and the
        ' outer Catch turn them back on, but the early Exit Sub paths restore at most screen
        ' updating.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            Call StartProgressBar1()

            Dim ResponseData As String = Nothing

            ' RequestXML is a shared field, not a parameter: it must hold the request before
            ' Response_TallyRequest runs.
            RequestXML = Nothing
            Try
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE><ID>Company GST Details</ID></HEADER><BODY><DESC><STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE>" & _
                            "<REPORT NAME=""Company GST Details"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE>" & _
                            "</TDL></DESC></BODY></ENVELOPE>"
                Try
                    ' gReSecFld keeps a copy of the request so the activity log below
                    ' (ALgReSecFld) can record what was sent.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try
                ResponseData = Nothing
                ResponseData = Response_TallyRequest()
                Try
                    ' If the reply is Nothing, Replace throws and the reply stays Nothing, so the
                    ' check below still catches it.
                    ResponseData = ResponseData.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    ' In VB a String compared "= Nothing" is also True for an empty string, so an
                    ' empty reply is treated the same as no reply.
                    If ResponseData = Nothing Then
                        Call EndProgressBar()
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
            Catch ex As Exception
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
            Call EndProgressBar()
            If ResponseData = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If
            Try
                Dim resp As String = ResponseData
                ' Encoded line breaks and &quot; are stripped before parsing, so quotation marks
                ' inside values are lost.
                Dim regex2 As New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", _
                 System.Text.RegularExpressions.RegexOptions.Compiled)
                Dim val2 As String = regex2.Replace(resp, "")
                ResponseData = val2
            Catch ex As Exception
            End Try
            STartProgressBar()
            Try
                Dim doc As New XmlDocument
                Try
                    ' Parses the reply straight from memory; if it is not well-formed XML, the
                    ' Catch writes a filtered copy to disk and loads that instead.
                    doc.Load(New StringReader(ResponseData))
                Catch ex As Exception
                    Call GetNewXMLFile(ResponseData)
                    ' If GetNewXMLFile fails silently, this Load throws and the outer Catch ends
                    ' the run without adding a sheet.
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End Try
                ' An absolute path from the root can match only the document element itself, so
                ' this loop runs at most once and the grid gets at most one row.
                Dim nodes1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim stateName As String = Nothing
                Dim Gstregistration As String = Nothing
                Dim IsOthTerritoryassessee As String = Nothing
                Dim GSTIN As String = Nothing
                Dim applicablefrom As String = Nothing
                Dim Gstr1perodicity As String = Nothing
                Dim Iseway As String = Nothing
                Dim ewayapplicablefrom As String = Nothing
                Dim ewayamount As String = Nothing
                Dim eway_threshold_Type As String = Nothing
                Dim Isewayintra As String = Nothing
                Dim GoodsShipFrom As String = Nothing
                Dim AdvAmt As String = Nothing
                Dim IsRevChrg As String = Nothing
                Dim Isallowalter As String = Nothing
                Dim isGcode As String = Nothing
                Dim ISLUTBIB As String = Nothing

                Dim t As Integer
                For Each node1 As XmlNode In nodes1
                    t = 0
                    Try
                        ' Each field is read in its own Try: a missing element makes
                        ' SelectSingleNode return Nothing, InnerText throws, and the variable
                        ' keeps its previous value (Nothing on the first pass).
                        stateName = node1.SelectSingleNode("STATENAME").InnerText
                    Catch ex As Exception
                    End Try
                    Try
                        Gstregistration = node1.SelectSingleNode("GSTREGISTRATIONTYPE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        IsOthTerritoryassessee = node1.SelectSingleNode("ISOTHTERRITORYASSESSEE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        GSTIN = node1.SelectSingleNode("GSTREGNUMBER").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        applicablefrom = node1.SelectSingleNode("GSTAPPLICABLEDATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        Gstr1perodicity = node1.SelectSingleNode("GSTR1PERIODICITY").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        Iseway = node1.SelectSingleNode("ISEWAYBILLAPPLICABLE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ewayapplicablefrom = node1.SelectSingleNode("EWAYBILLAPPLICABLEDATE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        ewayamount = node1.SelectSingleNode("EWAYBILLAPPLICABLEAMOUNT").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        eway_threshold_Type = node1.SelectSingleNode("EWAYBILLAPPLICABLETYPE").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        Isewayintra = node1.SelectSingleNode("ISEWAYBILLAPPLICABLEFORINTRA").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        GoodsShipFrom = node1.SelectSingleNode("ADDRESSNAME").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        AdvAmt = node1.SelectSingleNode("ISGSTADVRCPTON").InnerText
                    Catch ex As Exception
                    End Try

                    Try
                        IsRevChrg = node1.SelectSingleNode("ISGSTRCON").InnerText
                    Catch ex As Exception
                    End Try

                    ' LOGICALFIELD elements are told apart only by order. The first goes to
                    ' isGcode, and every later one overwrites ISLUTBIB. For example, "Yes", "No",
                    ' "Yes" gives isGcode "Yes" and ISLUTBIB "Yes".
                    Dim node1_1 As XmlNodeList = node1.SelectNodes("LOGICALFIELD")
                    For Each nodes1_1 As XmlNode In node1_1
                        Try


                            ' Because "= Nothing" is True for "", an empty first LOGICALFIELD
                            ' leaves isGcode empty and the next value also lands in isGcode.
                            If isGcode = Nothing Then
                                isGcode = nodes1_1.InnerText
                            Else
                                ISLUTBIB = nodes1_1.InnerText
                            End If
                        Catch ex As Exception
                        End Try

                    Next


                    Try
                        Isallowalter = node1.SelectSingleNode("GSTSHOWALTERLUTDETAILS").InnerText
                    Catch ex As Exception
                    End Try

                    Try

                        ' Fills cells 0 to 16, so the grid must have at least 17 columns; if it
                        ' has fewer, the Catch drops the rest of the row silently.
                        Dgv_Display.Rows.Add()
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = stateName
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = Gstregistration
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = IsOthTerritoryassessee
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = GSTIN
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = applicablefrom
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = Gstr1perodicity
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = Iseway
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = ewayapplicablefrom
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = ewayamount
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = eway_threshold_Type
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = Isewayintra
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(11).Value = GoodsShipFrom
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(12).Value = AdvAmt
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(13).Value = IsRevChrg
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(14).Value = isGcode
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(15).Value = ISLUTBIB
                        Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(16).Value = Isallowalter
                    Catch ex As Exception
                    End Try

                    t = t + 1
                Next

            Catch ex As Exception
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' GFName is a shared field; it is set before GetCompanyName and is reused below as the
            ' base name for the new worksheet.
            GFName = "Regn_Config_Info"
            Try
                GetCompanyName()
            Catch ex As Exception
            End Try
            ' The activity-log fields are shared globals that must all be filled before
            ' TCAAT_AddTo_Table(1) runs. Each workbook read is guarded, so with no active workbook
            ' the previous values are left in place.
            ALgReActualFuncName = "Regn_Config_Info"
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
            Call TCAAT_AddTo_Table(1)
            ' With no rows, only an empty, renamed sheet is added; the row-2 check near the end
            ' then writes "No Records Found" on it.
            If Me.Dgv_Display.RowCount = 0 Then

                Dim xlSheet As Object
                ' Adds the sheet after the currently active one; Excel makes the new sheet active,
                ' which is why the ActiveSheet calls below act on it.
                xlSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, _
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Wname As String = GFName
                Try
                    Dim NewTabName As String
                    ' ListOfSheetNames builds the tab name from GFName; if renaming fails, the
                    ' sheet keeps Excel's default name.
                    NewTabName = ListOfSheetNames(Wname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = NewTabName
                Catch ex As Exception
                End Try
            Else


                Dim xlSheet As Object
                xlSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, _
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim Wname As String = GFName
                Try

                    Dim NewTabName As String
                    NewTabName = ListOfSheetNames(Wname)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = NewTabName

                Catch ex As Exception
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try

                Dim r As Integer = 0
                Dim c As Integer = 0
                ' Row 1 is filled with the grid's column headers, one per Excel column (grid
                ' column c goes to Excel column c + 1).
                For c = 0 To Dgv_Display.Columns.Count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = Dgv_Display.Columns(c).HeaderText.ToString

                Next


                xlSheet.Range("A1").EntireRow.Font.Bold = True

                ' Headers are left out of the copied text because row 1 already holds them; the
                ' grid's clipboard text is tab-separated, so Excel splits it into cells on paste.
                Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Dgv_Display.SelectAll()
                Dim dataObj As DataObject = Dgv_Display.GetClipboardContent()
                If Not dataObj Is Nothing Then
                    ' Only the Unicode text form is put back on the clipboard, so the paste brings
                    ' in plain values.
                    Dim sD2cl As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(sD2cl, TextDataFormat.UnicodeText)
                End If
                ' The paste target starts at A2 and ends at the last grid column and row count +
                ' 1; one data row ends on row 2.
                xlSheet.Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & CStr(Dgv_Display.RowCount + 1)).Select()
                ' Keeps Excel from prompting during the paste.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                xlSheet.Paste()
                Clipboard.Clear()
                Call releaseObject1(xlSheet)
                xlSheet = Nothing
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                ' Freezing with row 2 selected keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()


                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' values grow downward instead of sideways.
                For startcolwidth As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, startcolwidth + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, startcolwidth + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, startcolwidth + 1).select()


                Next

            End If

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Call EndProgressBar()

            Try
                ' The temporary file from the parse fallback is removed whether or not it was
                ' created in this run.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Copies the header row and the one data row (17 columns, A to Q) and pastes them
                ' transposed at A4. That fills A4:B20 with headers in column A and values in
                ' column B. Deleting rows 1 to 3 then moves the list up to A1:B17, so row k holds
                ' grid column k.
                Globals.ThisAddIn.Application.Range("A1:Q2").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.Range("A4").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:= _
         True)
                Globals.ThisAddIn.Application.Range("C13").Select()
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:3").Select()
                ' The Rows("1:3") selection replaces the column selection made just before, so
                ' only those rows are deleted.
                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                Globals.ThisAddIn.Application.ActiveSheet.Columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B4").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B6:B7").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("B10:B17").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Per the row mapping above, B5 is the GST applicable date and B8:B9 are the e-way
                ' bill date and amount, so these cells are right aligned while the other values
                ' are left aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B5").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("B8:B9").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try

            Try
                Call HormoniseColName()
                Call HormoniseWorksheetName()
            Catch ex As Exception
            End Try

            Try
                ' After the transpose, row 2 holds a label and its value. If A2 through E2 are all
                ' empty, nothing was written, and the sheet is reduced to a single "No Records
                ' Found" message.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                End If
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Me.Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            ' Failures anywhere in the outer block end here; the sheet may be left partly built,
            ' but screen updating and alerts are restored.
            Call EndProgressBar()
            Call EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        ' Runs after both the normal path and the outer Catch, so the form is closed and Excel
        ' settings are restored either way.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    'Purpose       :   This is used for change the column name into Monthname
    Private Function getMonthName(ByVal Num As String) As String

        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function

    ''' <summary>
    ''' Writes a line-filtered copy of the reply to test_Db.XML for the caller to load when the raw
    ''' reply would not parse. Any error is swallowed and no file is left behind.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            Dim str As String = XmlStr
            ' vbCrLf is listed first so a CR+LF pair splits as one break rather than leaving an
            ' empty line between the parts.
            Dim strArray As String() = str.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim StrList As New List(Of String)(strArray)
            ' Walks backwards so RemoveAt never shifts an item that has not yet been checked.
            For i As Integer = StrList.Count - 1 To 0 Step -1
                ' test to see if this particular item contains a UDF tag
                If StrList(i).Contains("<UDF:") Or StrList(i).Contains("</UDF:") Then
                    StrList.RemoveAt(i)  ' Delete this item from the list
                End If
            Next i
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML", StrList)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Releases the COM reference held by the caller's worksheet object. Setting obj to Nothing
    ''' clears only this ByVal copy, which is why the caller also sets its own variable to Nothing.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                obj = Nothing
            Catch ex As Exception
                obj = Nothing

            End Try
        Finally
            ' The collection runs in Finally, so it happens even if the release throws.
            GC.Collect()
        End Try
    End Sub
End Class
