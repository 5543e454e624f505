' Pulls figures from a Tally accounting instance for the audit form and reshapes an Excel sheet.
' NegativeBalCashAcsWithDate sends a Ledger Daily XML request for Selected_Item, spanning 01/04 of
' gReMinVal to 31/03 of gReMaxVal. It then cleans the reply and appends period labels to
' Ary_NegativeBal4Cash. GettingOpbalance reads one stock item's opening figures over ODBC into
' OB_Qty, OB_Rate and OB_Value. Fix_Dates turns the text in column A of the active sheet into
' Excel dates. None of the three calls another, and most failures are swallowed rather than
' reported.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.IO
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Math
Imports System.Globalization
Imports System.Data.Odbc


Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub NegativeBalCashAcsWithDate()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Call STartProgressBar()
            Dim df1 As String = Nothing

            RequestXML = Nothing

            Try


                ' If neither gateway option is checked, RequestXML stays Nothing when
                ' Response_TallyRequest runs.
                If Rb_TallyGateway.Checked = True Then

                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" + gReMinVal + Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" + gReMaxVal + Chr(34) & "</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                ElseIf Rb_Custom.Checked = True Then

                    RequestXML = "<ENVELOPE><HEADER><TALLYREQUEST>Export Data</TALLYREQUEST></HEADER><BODY><EXPORTDATA><REQUESTDESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPSHOWOPENING>No</DSPSHOWOPENING><DSPSHOWNETT>Yes</DSPSHOWNETT><DSPSHOWTRANS>Yes</DSPSHOWTRANS><DSPSHOWPERC>No</DSPSHOWPERC><SVPERIODICITY>Daily</SVPERIODICITY><DSPSHOWDAILY>Yes</DSPSHOWDAILY><DSPSHOWALLACCOUNTS>Yes</DSPSHOWALLACCOUNTS><SVFROMDATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "01/04/" + gReMinVal + Chr(34) & "</SVFROMDATE><SVTODATE TYPE=" & Chr(34) & "Date" & Chr(34) & ">" & Chr(34) & "31/03/" + gReMaxVal + Chr(34) & "</SVTODATE><LEDGERNAME>" & System.Security.SecurityElement.Escape(Selected_Item) & "</LEDGERNAME></STATICVARIABLES><REPORTNAME>Ledger Daily</REPORTNAME></REQUESTDESC></EXPORTDATA></BODY></ENVELOPE>"

                End If


                df1 = Nothing
                df1 = Response_TallyRequest()
                Try
                    ' A Nothing reply makes Replace throw; the empty catch lets the check further
                    ' down end the method instead.
                    df1 = df1.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                ' Only a failure while building or sending the request reaches this path, which
                ' reports it and switches screen updating back on before leaving.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' VB treats an empty string as equal to Nothing here, so an empty reply also ends the
            ' method.
            If df1 = Nothing Then
                Call EndProgressBar()
                Exit Sub
            End If

            Try
                Dim input As String = df1
                ' Encoded CR/LF entities and &quot; are stripped so that multi-line or quoted text
                ' does not survive into the node values read below.
                Dim pattern As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = pattern.Replace(input, "")
                df1 = result
            Catch ex As Exception

            End Try

            ' Chr(5) is a control character that XML 1.0 does not allow, so leaving it in would
            ' make doc.Load fail.
            Try
                'removing from xml file
                df1 = df1.Replace(Chr(5), " ")

            Catch ex As Exception
            End Try


            Try

                'Filling Data
                Dim doc As New XmlDocument

                Try
                    'Catched If file's content not in right format.
                    doc.Load(New System.IO.StringReader(df1))
                Catch ex As Exception
                    ' When the cleaned text still will not parse, GetNewXMLFile is given the text,
                    ' and the document is loaded from a fixed file under pfFolderPath instead.
                    GetNewXMLFile(df1)
                    doc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try


                Dim name As String

                Dim Amt As String

                ' The absolute path matches only the root, so this yields at most one node and
                ' only when the root element is ENVELOPE.
                Dim dc1 As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                name = ""
                Amt = ""

                For Each node1 As XmlNode In dc1

                    Dim dc As XmlNodeList = node1.SelectNodes("DSPPERIOD")

                    For Each node As XmlNode In dc

                        Try

                            ' name keeps the last DSPPERIOD text of this envelope; each
                            ' amount below is recorded under the period that precedes it.
                            name = node.InnerText

                        Catch ex As Exception

                        End Try

                    Next

                    Dim dc2 As XmlNodeList = node1.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")

                    For Each node As XmlNode In dc2
                        Try

                            ' From DSPCLAMTA the path climbs to DSPACCINFO and takes its nearest
                            ' earlier DSPPERIOD sibling. For example, with periods P1 and P2, each
                            ' followed by its DSPACCINFO, an amount under the second block gets
                            ' P2. When no period precedes it, name keeps the value from the loop
                            ' above.
                            Dim periodNode As XmlNode = node.SelectSingleNode("../../preceding-sibling::DSPPERIOD[1]")
                            If periodNode IsNot Nothing Then name = periodNode.InnerText
                            Amt = node.InnerText
                            ' Empty amounts and amounts containing a minus sign add nothing. Any
                            ' other amount, such as 1200, adds its period once per amount, so
                            ' duplicates are possible.
                            If Amt = "" Then
                            ElseIf Amt.Contains("-") Then

                            Else
                                Ary_NegativeBal4Cash.Add(name)
                            End If


                        Catch ex As Exception

                        End Try
                    Next

                Next

            Catch ex As Exception
                ' A parsing error ends the progress bar here, and it is ended again by the final
                ' call below.
                Call EndProgressBar()
            End Try

        Catch ex As Exception
            Call EndProgressBar()
        End Try
        ' Reached after every path that did not exit early, including after either catch block.
        Call EndProgressBar()

    End Sub

    Private Sub GettingOpbalance()


        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Dim odbc_conn As New OdbcConnection
            Dim dt_tableData As New DataTable

            ' IntPtr.Size reports the process bitness, 4 for 32-bit and 8 for 64-bit, and selects
            ' the matching Tally ODBC DSN on port 9000. Any other size keeps the empty connection,
            ' whose Open then throws into the outer catch.
            Try
                'Assign Variables/handle Bitness
                If IntPtr.Size = 4 Then
                    '32Bit machine

                    odbc_conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")                     'Create New ODBC Connection
                ElseIf IntPtr.Size = 8 Then
                    '64 bit machine

                    odbc_conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim Odbc_Query_StockItem As String = ""

            ' Doubling single quotes keeps a stock item name such as O'Brien inside the SQL string
            ' literal.
            Odbc_Query_StockItem = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = '" + Replace(Selected_StockItem, "'", "''") + "'"

            'Open Database Connection
            odbc_conn.Open()
            ' The Finally closes the connection even when Fill throws; that error then reaches the
            ' silent outer catch.
            Try

                Dim da_excelsheet As OdbcDataAdapter

                da_excelsheet = New OdbcDataAdapter(Odbc_Query_StockItem, odbc_conn)

                da_excelsheet.Fill(dt_tableData)

            Finally
                'Close Database Connection
                odbc_conn.Close()
            End Try
            ' Column 0 is $Name, so columns 1 to 3 map to opening balance, rate and value. With
            ' several rows the last one wins, and with none the three fields keep their earlier
            ' values.
            For Each row As DataRow In dt_tableData.Rows
                OB_Qty = row(1)
                OB_Rate = row(2)
                OB_Value = row(3)

            Next

        Catch ex As Exception
        End Try

    End Sub

    Private Sub Fix_Dates()

        Dim strDFormat As String = ""
        strDFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        ' UsedRange row count equals the last row number only when the used range starts in row 1.
        Dim iLastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count 'get last row
        Dim StrColName As String = "Date"
        Dim iColIndex As Integer = 1
        Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns(iColIndex).Select

                ' Dots become slashes across the whole column, so text in a dd.mm.yyyy form turns
                ' into dd/mm/yyyy, which DATEVALUE can parse.
                Globals.ThisAddIn.Application.Selection.Replace(What:=".", Replacement:="/",
                                          LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=
                    Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
                    ReplaceFormat:=False)
                ' Selecting A1 resets the selection after the column-wide replace.
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                'find loop runnning so reset it to first cell
            Catch ex As Exception


            End Try


            Globals.ThisAddIn.Application.Columns(iColIndex).entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
            ' Row 1 is skipped as the header.
            For i = 2 To iLastRow
                Try

                    ' An empty cell has a Nothing value, so ToString throws and the catch below
                    ' handles it.
                    If IsNothing(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value.ToString) = True Or Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value.ToString Is DBNull.Value Then
                    Else
                        Dim vOrig As Object = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value
                        ' DATEVALUE parses the cell text using the system date settings, and the
                        ' cell then holds the resulting serial number.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).FormulaR1C1 = "=DATEVALUE(" & Chr(34) & Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value & Chr(34) & ")"
                        ' Excel hands out an error value such as #VALUE! as its Integer code.
                        If TypeOf Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value Is Integer Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value = vOrig
                            Continue For
                        End If
                        ' Copying and pasting values replaces the DATEVALUE formula with its
                        ' result, so the cell keeps a plain date value.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=False)
                        ' Clearing CutCopyMode ends copy mode before the next row is processed.
                        Globals.ThisAddIn.Application.CutCopyMode = (False)

                    End If
                Catch ex As Exception
                    Try

                        ' Writing the value back onto itself lets Excel reinterpret it under the
                        ' column's new number format.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).value = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, iColIndex).Value
                    Catch exp As Exception
                    End Try
                End Try
            Next
            Try

                ' The column is reformatted at the end because the paste-values step in the loop
                ' may have changed individual cell formats.
                Globals.ThisAddIn.Application.Columns(iColIndex, System.Reflection.Missing.Value).EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"


            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Only a failure outside the per-row handling gets here; the switch back to screen
            ' updating and alerts happens on this path alone.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
