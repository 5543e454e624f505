' Pulls inter-bank voucher data from Tally as XML and writes it to a new, formatted worksheet in
' the workbook Excel has open. InterbankTrans and InterbankTrans1 do the same work, the second
' with a fixed April–March date range taken from PerYearStartYear. Each one sends a request
' through the shared RequestXML, gets the text back from Response_TallyRequest, and wraps each
' voucher's fields in TITLE elements so it can be parsed. It then loads one Dgv_Display row per
' voucher, pastes the grid into the sheet through the clipboard and formats it. Last,
' FillFromAbove copies values down into blank cells of the key columns.
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Public Class Frm_InterBankTrans
    ''' <summary>
    ''' First year of the April–March range that InterbankTrans1 requests. It must parse as a
    ''' number, because that method adds 1 to it with CDbl; text that doesn't parse ends in that
    ''' method's outer error message.
    ''' </summary>
    Public PerYearStartYear As String = Nothing

    ''' <summary>
    ''' Presets both pickers to the April–March period that holds today. An exception while setting
    ''' them is swallowed, which leaves the pickers at their designer values.
    ''' </summary>
    Private Sub Frm_InterBankTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Dim currentPeriodYear As Integer
            Dim startPeriod As Date
            Dim endPeriod As Date

            ' Checking whether the current month is less than July
            If Date.Today.Month < 7 Then
                currentPeriodYear = Date.Today.Year
            Else
                currentPeriodYear = Date.Today.Year + 1
            End If

            ' For a month before July in year Y, currentPeriodYear is Y, so the range is 1 April
            ' Y-1 to 31 March Y. For July to December it is Y+1, so the range is 1 April Y to 31
            ' March Y+1. In April to June this selects the period that ended the previous March.
            startPeriod = New Date(currentPeriodYear - 1, 4, 1)
            endPeriod = New Date(currentPeriodYear, 3, 31)

            Me.Dtp_StartDate.Value = startPeriod
            Me.Dtp_EndDate.Value = endPeriod

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Matches only exact two-digit strings "01" to "12". For example "1", "13" or Nothing match no
    ''' branch and come back from the final Return unchanged.
    ''' </summary>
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

        ' Reached for any input without a match, because every matching branch has already
        ' returned.
        Return Num

    End Function

    ''' <summary>
    ''' Fallback path used when the response won't parse in memory. It writes a copy of the XML with
    ''' all UDF lines removed to test_Db.XML, and the callers then load from that file. Every
    ''' failure is swallowed, so the callers' file load is what shows whether a file was written.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' The old file is removed first so that a failed write can't leave an earlier
                ' run's data for the caller to load; a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' CRLF comes first in the separator array, so a Windows line break counts as one break
            ' and doesn't leave an empty entry between CR and LF.
            Dim strArr As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim newList As List(Of String) = New List(Of String)(strArr)

            ' The loop runs from the end, so RemoveAt doesn't shift entries that are still to be
            ' checked. A line is dropped whole if it holds a UDF opening or closing tag anywhere,
            ' along with any other markup on that line.
            For i = newList.Count - 1 To 0 Step -1
                If newList(i).Contains("<UDF:") Or newList(i).Contains("</UDF:") Then
                    newList.RemoveAt(i)
                End If
            Next


            ' WriteAllLines puts the kept lines back with the platform line break, so the loaded
            ' file may differ from the response in line endings only.
            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", newList)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Releases a COM reference that the caller passes in. Both outcomes go through Finally, so a
    ''' collection runs whether the release worked or threw.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Forces a collection so that released runtime-callable wrappers are finalized at once
            ' rather than at some later collection.
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Full export with no date range in the request. It fetches, reshapes and parses the Tally
    ''' XML, fills Dgv_Display, pastes the grid into a new sheet, formats and trims it, then fills
    ''' blanks down. Errors in most steps are swallowed so the run goes on; a connection failure, a
    ''' parse failure or an uncaught error shows a message and ends the run.
    ''' </summary>
    Public Sub InterbankTrans()

        ' Screen updates and alerts are switched off for the whole run. Only the error paths below
        ' turn screen updating back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Dim inputXML As String = Nothing

            ' The request goes out through the shared RequestXML rather than an argument, so it is
            ' cleared and rebuilt here before Response_TallyRequest, which takes no argument, is
            ' called.
            RequestXML = Nothing


            Try
                ' The request asks for data export of the named report and uses TDL to change that
                ' report so ExplodeNarrFlag is Yes. No from/to dates are set, unlike in
                ' InterbankTrans1.
                RequestXML = "<ENVELOPE><HEADER> " &
                             "<VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>CyriVel InterBankVouchers</ID>" &
                             "</HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                             "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""CyriVel InterBankVouchers"" ISMODIFY=""Yes"">" &
                             "<ADD> SET: ExplodeNarrFlag :""Yes""</ADD>" &
                             "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                inputXML = Nothing

                ' An exception thrown by the request call lands in the Catch below, which reports
                ' a Tally connection error and ends the run.
                inputXML = Response_TallyRequest()
                Try
                    ' Every "?" in the response is removed, in data values as well as in markup.
                    ' If the response is Nothing, Replace throws, the error is swallowed, and
                    ' inputXML stays Nothing until the check further down.
                    inputXML = inputXML.Replace("?", "")
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                Dim strData As String = inputXML
                ' Inserts a TITLE opening tag before each voucher's first field. Together with the
                ' next step, each voucher's run of fields from DSPVCHDATE to TNETSAVCHAUDITNOTE
                ' becomes one TITLE child of ENVELOPE, and the parser selects those children
                ' below. A voucher that lacks either tag leaves the TITLE tags unbalanced, and the
                ' text no longer parses.
                Dim reg As Regex = New Regex("<DSPVCHDATE>", RegexOptions.Compiled)
                Dim strSearch As String = "<DSPVCHDATE>"
                Dim strReplace As String = "<TITLE><DSPVCHDATE>"
                strData = reg.Replace(strData, strReplace)
                inputXML = strData
            Catch ex As Exception

            End Try

            Try
                Dim strData As String = inputXML
                ' Closes the TITLE element after each voucher's last field, pairing with the
                ' openings added in the step before.
                Dim reg As Regex = New Regex("</TNETSAVCHAUDITNOTE>", RegexOptions.Compiled)
                Dim strSearch As String = "</TNETSAVCHAUDITNOTE>"
                Dim strReplace As String = "</TNETSAVCHAUDITNOTE></TITLE>"
                strData = reg.Replace(strData, strReplace)
                inputXML = strData
            Catch ex As Exception

            End Try

            ' String comparison with Nothing in VB is also true for an empty string, so both a
            ' missing and an empty response end the run here.
            If inputXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            ' Escaped line breaks and &quot; are removed while the text is still raw, because
            ' parsing would turn them into real characters. Values reach the sheet as tab- and
            ' line-separated clipboard text, where a line break inside a value would split it
            ' across rows. Quote marks are dropped, not unescaped.
            Try
                Dim strData As String = inputXML
                Dim reg As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim strSearch As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim strReplace As String = ""
                strData = reg.Replace(strData, strReplace)
                inputXML = strData
            Catch ex As Exception

            End Try

            Try

                Dim mydoc As New XmlDocument()

                ' The first attempt parses the text in memory. If that throws, the text is
                ' rewritten without UDF lines and loaded from disk; a second failure goes to the
                ' outer Catch, which shows the parser's message.
                Try
                    mydoc.Load(New System.IO.StringReader(inputXML))
                Catch ex As Exception
                    GetNewXMLFile(inputXML)
                    mydoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' The absolute path matches only the document root when it is ENVELOPE, so the
                ' outer loop runs at most once.
                Dim BSMainNSL As XmlNodeList = mydoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = ""
                Dim TNETSABANKPARTICULARS As String = ""
                Dim DSPVCHTYPE As String = ""
                Dim DSPVCHNUMBER As String = ""
                Dim TNETSAVCHDRAMT As String = ""
                Dim TNETSAVCHCRAMT As String = ""
                Dim TNETSAINSTRUMENTDATE As String = ""
                Dim TNETSABANKDATE As String = ""
                Dim TNETSANOOFDELAYEDDAYS As String = ""
                Dim TNETSAVCHAUDITSTATUS As String = ""
                Dim TNETSAVCHAUDITNOTE As String = ""
                For Each node As XmlNode In BSMainNSL
                    Dim i = 0

                    ' Selects the TITLE wrappers made by the regex steps, one for each voucher, in
                    ' document order.
                    Dim VOUCHER As XmlNodeList = node.SelectNodes("TITLE")
                    For Each childnode As XmlNode In VOUCHER

                        ' The field variables are declared outside the loop, and a missing element
                        ' makes InnerText throw into a Catch. A voucher that lacks a field other
                        ' than the bank date therefore carries the previous voucher's value in that
                        ' column; a missing bank date is left blank.
                        Try
                            DSPVCHDATE = childnode.SelectSingleNode("DSPVCHDATE").InnerText
                            ' The date is kept as the text CDate('v') for a raw value v. After the
                            ' paste, the Replace calls on columns A and G:H remove the wrapper
                            ' again, so these columns and those calls must stay in step.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSABANKPARTICULARS = childnode.SelectSingleNode("TNETSABANKPARTICULARS").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVCHTYPE = childnode.SelectSingleNode("DSPVCHTYPE").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVCHNUMBER = childnode.SelectSingleNode("DSPVCHNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHDRAMT = childnode.SelectSingleNode("TNETSAVCHDRAMT").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHCRAMT = childnode.SelectSingleNode("TNETSAVCHCRAMT").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSAINSTRUMENTDATE = childnode.SelectSingleNode("TNETSAINSTRUMENTDATE").InnerText
                            TNETSAINSTRUMENTDATE = "CDate('" & TNETSAINSTRUMENTDATE & "')"
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSABANKDATE = childnode.SelectSingleNode("TNETSABANKDATE").InnerText
                            TNETSABANKDATE = "CDate('" & TNETSABANKDATE & "')"
                        Catch ex As Exception
                            TNETSABANKDATE = ""

                        End Try
                        Try
                            TNETSANOOFDELAYEDDAYS = childnode.SelectSingleNode("TNETSANOOFDELAYEDDAYS").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHAUDITSTATUS = childnode.SelectSingleNode("TNETSAVCHAUDITSTATUS").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHAUDITNOTE = childnode.SelectSingleNode("TNETSAVCHAUDITNOTE").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            ' Adds a grid row and fills its 11 cells in a fixed order: cells 0 to
                            ' 10 become sheet columns A to K after the paste, which the alignment,
                            ' Replace and delete steps below depend on.
                            Dgv_Display.Rows.Add()
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = DSPVCHDATE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = TNETSABANKPARTICULARS
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPVCHTYPE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPVCHNUMBER
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TNETSAVCHDRAMT
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = TNETSAVCHCRAMT
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = TNETSAINSTRUMENTDATE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = TNETSABANKDATE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = TNETSANOOFDELAYEDDAYS
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = TNETSAVCHAUDITSTATUS
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = TNETSAVCHAUDITNOTE
                        Catch ex As Exception

                        End Try

                        i += 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' The shared base name for the new sheet; ListOfSheetNames turns it into the name that
            ' is actually used.
            GFName = "InterBank_Trans"

            ' With no vouchers, the new sheet gets only a bold "No Records Found" in A1. If any
            ' step in this Try throws, the Catch swallows it, Exit Sub is skipped, and the
            ' formatting steps below still run on the active sheet.
            If Dgv_Display.RowCount = 0 Then
                Dim ws As Object
                ' Worksheets.Add inserts the sheet after the active one and makes it the active
                ' sheet, which is why the lines that follow work through ActiveSheet.
                ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sName As String
                sName = GFName
                Try
                    Dim valSheetname As String
                    valSheetname = ListOfSheetNames(sName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = valSheetname
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    EndProgressBar()
                    Try
                        If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                            System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                    Exit Sub
                Catch
                End Try

            Else

                Dim ws1 As Object
                ' The new sheet becomes active here, and every later ActiveSheet call in this
                ' method writes to it.
                ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sName1 As String
                sName1 = GFName
                Try
                    Dim valSheetname1 As String
                    valSheetname1 = ListOfSheetNames(sName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = valSheetname1
                Catch
                End Try

                Dim i1 As Integer
                For i1 = 0 To Dgv_Display.Columns.Count - 1
                    ' Row 1 receives the grid's header texts, column i1 going to sheet column i1 +
                    ' 1.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i1 + 1)) = Dgv_Display.Columns.Item(i1).HeaderText.ToString
                Next i1

                Dim rng1 = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With rng1
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Copies the grid without headers as tab- and line-separated Unicode text,
                    ' because row 1 already holds the headers. The system clipboard is overwritten
                    ' and then cleared, so anything the user had copied before is gone.
                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim dataInClipboard = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                    ' In VB, + binds tighter than &, so RowCount + 1 is computed before it is
                    ' joined. With 5 grid rows the paste range ends on row 6, because row 1 holds
                    ' the headers.
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                ' The reference passed here is the sheet held in rng1, not a cell range.
                releaseObject1(rng1)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                'Range header to be frozen."
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Dim I2 As Object

                ' After AutoFit, any column wider than 80 is capped at 80 with wrapping turned on,
                ' so long text grows taller instead of wider.
                For I2 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I2 + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, I2 + 1).entirecolumn.WrapText = True


                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I2 + 1).select

                Next I2

            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:I2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Try
                    ' Columns E and F hold the values from grid cells 4 and 5.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
                    ' A part match removes every hyphen anywhere in E:F, so "-150" becomes "150"
                    ' and a hyphen in the middle of a value also goes.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                    ' Strips the wrapper in three passes: "CDate('v')" becomes "v')" after the
                    ' first and "v" after the second. The third pass removes any ")" that is left,
                    ' including one that was part of the original value.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' Columns G and H hold the instrument and bank dates that were wrapped in the
                    ' voucher loop, so they get the same three passes.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turns on AutoFilter for the block of cells around A1, which covers the
                    ' header row and the pasted data.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:K").Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

            Try
                ' Checks whether row 2, columns A to E, is all empty. And evaluates all five
                ' cells, and a blank cell's Value compares equal to Nothing. This catches both the
                ' "No Records Found" sheet and a sheet whose paste put nothing in place.
                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

                    ' Clears the contents of every cell on the sheet, leaving its formatting,
                    ' before the message is written again in A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit
                Else
                    ' Only a sheet with data reaches the fill-down step, which starts its own
                    ' progress bar.
                    FillFromAbove()
                End If

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit

        Catch ex As Exception
            ' This catch-all handles anything not caught in an inner block. It turns screen
            ' updating and alerts back on before showing the message.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try

    End Sub

    Public Sub InterbankTrans1()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Dim inputXML As String = Nothing

            RequestXML = Nothing


            Dim newPerYear As String = Nothing
            ' For a PerYearStartYear of N, newPerYear is N+1, giving a range from 01-Apr-N to
            ' 31-Mar-(N+1). Text that isn't numeric makes CDbl throw into the outer Catch, which
            ' shows the message before any request is sent.
            newPerYear = CStr(CDbl(PerYearStartYear) + 1)


            Try
                RequestXML = "<ENVELOPE><HEADER> " &
                             "<VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>DATA</TYPE><ID>CyriVel InterBankVouchers</ID>" &
                             "</HEADER><BODY><DESC><STATICVARIABLES><EXPLODEFLAG>Yes</EXPLODEFLAG><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                             "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""CyriVel InterBankVouchers"" ISMODIFY=""Yes"">" &
                             "<ADD> SET: ExplodeNarrFlag :""Yes""</ADD>" &
                             "<ADD> SET: SVFROMDATE :""01-Apr-" & PerYearStartYear & """</ADD>" &
                             "<ADD> SET: SVTODATE :""31-Mar-" & newPerYear & """</ADD>" &
                             "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                inputXML = Nothing

                inputXML = Response_TallyRequest()
                Try
                    inputXML = inputXML.Replace("?", "")
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                Dim strData As String = inputXML
                Dim reg As Regex = New Regex("<DSPVCHDATE>", RegexOptions.Compiled)
                Dim strSearch As String = "<DSPVCHDATE>"
                Dim strReplace As String = "<TITLE><DSPVCHDATE>"
                strData = reg.Replace(strData, strReplace)
                inputXML = strData
            Catch ex As Exception

            End Try

            Try
                Dim strData As String = inputXML
                Dim reg As Regex = New Regex("</TNETSAVCHAUDITNOTE>", RegexOptions.Compiled)
                Dim strSearch As String = "</TNETSAVCHAUDITNOTE>"
                Dim strReplace As String = "</TNETSAVCHAUDITNOTE></TITLE>"
                strData = reg.Replace(strData, strReplace)
                inputXML = strData
            Catch ex As Exception

            End Try

            If inputXML = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim strData As String = inputXML
                Dim reg As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim strSearch As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim strReplace As String = ""
                strData = reg.Replace(strData, strReplace)
                inputXML = strData
            Catch ex As Exception

            End Try

            Try

                Dim mydoc As New XmlDocument()

                Try

                    mydoc.Load(New System.IO.StringReader(inputXML))
                Catch ex As Exception
                    GetNewXMLFile(inputXML)
                    mydoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                Dim BSMainNSL As XmlNodeList = mydoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPVCHDATE As String = ""
                Dim TNETSABANKPARTICULARS As String = ""
                Dim DSPVCHTYPE As String = ""
                Dim DSPVCHNUMBER As String = ""
                Dim TNETSAVCHDRAMT As String = ""
                Dim TNETSAVCHCRAMT As String = ""
                Dim TNETSAINSTRUMENTDATE As String = ""
                Dim TNETSABANKDATE As String = ""
                Dim TNETSANOOFDELAYEDDAYS As String = ""
                Dim TNETSAVCHAUDITSTATUS As String = ""
                Dim TNETSAVCHAUDITNOTE1 As String = ""
                For Each node As XmlNode In BSMainNSL
                    Dim i = 0

                    Dim VOUCHER As XmlNodeList = node.SelectNodes("TITLE")
                    For Each childnode As XmlNode In VOUCHER

                        Try
                            ' Dates are kept as the raw text from Tally here, with no CDate
                            ' wrapper, which is why this method has no Replace pass on columns A
                            ' or G:H.
                            DSPVCHDATE = childnode.SelectSingleNode("DSPVCHDATE").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSABANKPARTICULARS = childnode.SelectSingleNode("TNETSABANKPARTICULARS").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVCHTYPE = childnode.SelectSingleNode("DSPVCHTYPE").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            DSPVCHNUMBER = childnode.SelectSingleNode("DSPVCHNUMBER").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHDRAMT = childnode.SelectSingleNode("TNETSAVCHDRAMT").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHCRAMT = childnode.SelectSingleNode("TNETSAVCHCRAMT").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSAINSTRUMENTDATE = childnode.SelectSingleNode("TNETSAINSTRUMENTDATE").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSABANKDATE = childnode.SelectSingleNode("TNETSABANKDATE").InnerText
                        Catch ex As Exception
                            TNETSABANKDATE = ""

                        End Try
                        Try
                            TNETSANOOFDELAYEDDAYS = childnode.SelectSingleNode("TNETSANOOFDELAYEDDAYS").InnerText
                        Catch ex As Exception

                        End Try
                        Try
                            TNETSAVCHAUDITSTATUS = childnode.SelectSingleNode("TNETSAVCHAUDITSTATUS").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            TNETSAVCHAUDITNOTE1 = childnode.SelectSingleNode("TNETSAVCHAUDITNOTE").InnerText
                        Catch ex As Exception

                        End Try

                        Try
                            Dgv_Display.Rows.Add()
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(0).Value = DSPVCHDATE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(1).Value = TNETSABANKPARTICULARS
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(2).Value = DSPVCHTYPE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(3).Value = DSPVCHNUMBER
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(4).Value = TNETSAVCHDRAMT
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(5).Value = TNETSAVCHCRAMT
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(6).Value = TNETSAINSTRUMENTDATE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(7).Value = TNETSABANKDATE
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(8).Value = TNETSANOOFDELAYEDDAYS
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(9).Value = TNETSAVCHAUDITSTATUS
                            Dgv_Display.Rows(Dgv_Display.RowCount - 1).Cells(10).Value = TNETSAVCHAUDITNOTE1
                        Catch ex As Exception

                        End Try

                        i += 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' A different base name keeps this output apart from the sheets made by
            ' InterbankTrans.
            GFName = "InterBank_Trans_Custom"

            If Dgv_Display.RowCount = 0 Then
                Dim ws As Object
                ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sName As String
                sName = GFName
                Try
                    Dim valSheetname As String
                    valSheetname = ListOfSheetNames(sName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = valSheetname
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                    Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.Font.Bold = True
                    EndProgressBar()
                    Try
                        If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                            System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                        End If
                    Catch ex As Exception

                    End Try
                    Exit Sub
                Catch
                End Try

            Else

                Dim ws1 As Object
                ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim sName1 As String
                sName1 = GFName
                Try
                    Dim valSheetname1 As String
                    valSheetname1 = ListOfSheetNames(sName1)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = valSheetname1
                Catch
                End Try

                Dim i1 As Integer
                For i1 = 0 To Dgv_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, (i1 + 1)) = Dgv_Display.Columns.Item(i1).HeaderText.ToString
                Next i1

                Dim rng1 = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With rng1
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    Dgv_Display.SelectAll()
                    Dim dataInClipboard = TryCast(Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                    .Range("A2:" & ConvertToLetter(Dgv_Display.ColumnCount) & Dgv_Display.RowCount + 1, misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With
                releaseObject1(rng1)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                'Range header to be frozen."
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Dim I2 As Object

                For I2 = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I2 + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then

                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, I2 + 1).entirecolumn.WrapText = True


                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I2 + 1).select

                Next I2

            End If

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:I2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
                    ' Removes hyphens from E:F the same way as in InterbankTrans.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="",
                                                        LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows,
                                                        MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            EndProgressBar()

            Try
                If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:K").Delete
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception

            End Try
            Try


                If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And
                   (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit
                Else
                    FillFromAbove()
                End If


            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit

        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try


    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
    End Sub

    ''' <summary>
    ''' Fills blank cells in four key columns of the active sheet with the value above, so each data
    ''' row carries its date, account and voucher details. The header text is matched to a column
    ''' for each name, blank cells are normalised, and the run from the first blank to the last used
    ''' row gets R1C1 formulas that are then replaced by their values.
    ''' </summary>
    Private Sub FillFromAbove()
        STartProgressBar()
        Dim LedgerNameList As New List(Of String)

        Dim ActiveSheetName As String
        ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

        LedgerNameList.Clear()
        ' Names are compared with header cells after both have been stripped to letters, digits
        ' and underscores.
        LedgerNameList.Add("Date")
        LedgerNameList.Add("AccName")
        LedgerNameList.Add("Voucher Type")
        LedgerNameList.Add("Voucher No")

        Dim valName As String = Nothing
        Dim valCnvName As String = Nothing
        ' valCol isn't reset for each name, so when a header isn't found the column matched for
        ' the previous name is filled again. If the first name isn't found, valCol stays 0,
        ' Cells(3, 0) throws, and the error goes to the caller.
        Dim valCol As Integer = 0

        ' Counts are taken once, before any filling. With the header in row 1, the used row count
        ' equals the last used row number.
        Dim valrowcnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim valcolcnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

        'code to transform the excel file

        For LedgerNameCount As Integer = 0 To LedgerNameList.Count - 1

            valName = LedgerNameList.Item(LedgerNameCount).ToString


            ' For example, "Voucher No" becomes "VoucherNo", which matches a header such as
            ' "Voucher No." but not "Voucher_No", since underscores are kept.
            valCnvName = System.Text.RegularExpressions.Regex.Replace(valName, "[^A-Za-z0-9_]", "")

            Try

                Dim incremento_column As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                Dim xValue As String = Nothing
                For Column_counter As Integer = 1 To incremento_column
                    xValue = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, Column_counter).Value

                    ' An empty header cell gives Nothing, Regex.Replace throws, and the Catch ends
                    ' the search, so only headers before the first empty one are checked.
                    xValue = System.Text.RegularExpressions.Regex.Replace(xValue, "[^A-Za-z0-9_]", "")
                    If xValue = valCnvName Then
                        valCol = Column_counter
                        Exit For
                    End If
                Next Column_counter

            Catch

            End Try

            ' Selects the output sheet again by the name captured at the start, because the
            ' Application-level Range and Cells calls below act on the active sheet.
            Dim ChangeSheetTest = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select()
            ' With fewer than 3 used rows there is no row below the first data row to fill, so all
            ' remaining names are skipped.
            If valrowcnt < 3 Then Exit For
            ' The check range starts at row 3, because row 2 is the first data row and has only
            ' the header above it.
            Dim rng10 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, valCol), Globals.ThisAddIn.Application.Cells(valrowcnt, valCol))

            ChangeSheetTest = Nothing
            rng10.Select()

            Dim CheckValue As String = Nothing
            ' Saves the number format of the first cell in the range, which is the active cell
            ' after the Select, so that it can be put back after the fill.
            CheckValue = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

            Dim CellValueCheck As String = Nothing

            Try
                ' A cell whose Value compares equal to "" (VB also counts Nothing as equal) is
                ' cleared fully, contents and format, so that SpecialCells treats it as blank
                ' below.
                For Each Cell As Excel.Range In rng10
                    CellValueCheck = Cell.Value
                    If CellValueCheck = "" Then
                        Cell.Clear()
                    End If
                Next

            Catch ex As Exception

            End Try

            Dim Rw1 As Integer = 1
            rng10.Select()

            Try
                For Each Cell As Excel.Range In rng10
                    CellValueCheck = Cell.Value
                    If CellValueCheck = "" Then
                        ' Takes the row from an absolute address: "$C$7" splits on "$" into "",
                        ' "C", "7", giving 7. If no blank is found, Rw1 stays 1, the range starts
                        ' at the header, SpecialCells finds no blanks and throws, and the fill is
                        ' skipped.
                        Rw1 = Split(Cell.Address, "$")(2)
                        Exit For
                    End If
                Next

            Catch ex As Exception

            End Try

            Dim ChangeSheetTest1 = Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select()
            ' The fill range runs from the first blank row down to the last used row of the same
            ' column.
            Dim rng11 As Excel.Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(Rw1, valCol), Globals.ThisAddIn.Application.Cells(valrowcnt, valCol))

            ChangeSheetTest1 = Nothing
            rng11.Select()

            Try
                ' The guard matters because SpecialCells on a single cell searches the whole used
                ' range. When the range is one cell, that cell stays selected and gets the formula
                ' on its own.
                If rng11.Cells.Count > 1 Then Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).select
                Globals.ThisAddIn.Application.Selection.ClearContents()

                ' Each blank gets a reference to the cell above it, so a run of blanks picks up
                ' the last value before it. If C3 is "Receipt" and C4:C5 are blank, both end up as
                ' "Receipt".
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                With rng11
                    ' Writing the range's values back over itself replaces the formulas with their
                    ' results, so a later edit or sort can't change them.
                    rng11.Value = rng11.Value
                End With

                ' Puts back the format saved from row 3 on the filled cells, since entering the
                ' formulas can change it.
                Globals.ThisAddIn.Application.Selection.NumberFormat = CheckValue

                Globals.ThisAddIn.Application.Columns("A:A").Select

                ' Column A is set to a date format on every pass of the loop, whichever column was
                ' just filled.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"

                Globals.ThisAddIn.Application.Cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception

            End Try

        Next

        EndProgressBar()

    End Sub

End Class
