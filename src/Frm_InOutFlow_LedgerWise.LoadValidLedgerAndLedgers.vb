' Fills the form's ledger pickers (the checked list, and the combo box with autocomplete) with
' ledger names read from Tally, while Excel screen updating and alerts are off and a progress bar
' runs. LoadValidLedger queries Tally over ODBC through ADODB for ledgers whose parent contains
' Bank or Cash. It lands the recordset on a temporary worksheet through a QueryTable and reads the
' names back through the clipboard. LoadLedger instead sends an XML export request through
' Response_TallyRequest and parses the names from the reply. Both share lst, MySource and the two
' controls, and restore Excel's flags on each exit path.
Imports System.IO
Imports Microsoft.Office.Interop
Imports T_CAAT.GlobalVariable1
Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

#Region "LoadValidLedger"

    ''' <summary>
    ''' Runs ODBC query, QueryTable refresh, clipboard copy, split and de-duplication, then deletes
    ''' the temporary sheet; the controls end with the placeholder selected.
    ''' </summary>
    Public Sub LoadValidLedger()

        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing all four collections first means a reload replaces the names instead of
        ' appending a second copy.
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()

        ' The placeholder sits at index 0, so ledger names start at index 1 and the final
        ' SelectedIndex = 0 shows the prompt.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        ' With this radio button unchecked, nothing is queried and the combo holds only the
        ' placeholder.
        If Rb_All_Ledgers.Checked = True Then
            Dim conn As Object = Nothing
            Try
                Dim LisFields As String = Nothing
                Dim LisFroms As String = Nothing
                Dim LisWheres As String = Nothing
                LisFields = "$Name as [Name]"
                LisFroms = "ListofAllLedgers"

                Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet
                Dim qt As Microsoft.Office.Interop.Excel.QueryTable
                Dim rs As Object = Nothing
                Dim fldCount As Integer
                Dim i As Integer

                Try
                    ' Pointer size tells the process bitness (4 bytes for 32-bit, 8 for 64-bit),
                    ' which picks the matching Tally ODBC DSN.
                    If IntPtr.Size = 4 Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        conn = CreateObject("ADODB.Connection")
                        conn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                fldCount = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO client-side cursor; the Open arguments 1 and 3 are a keyset
                    ' cursor and optimistic locking.
                    rs.CursorLocation = 3
                    rs.Open("Select " & LisFields & " From  " & LisFroms & " Where $Parent Contains 'Bank' Or $Parent Contains 'Cash'", conn, 1, 3)
                    i = 1
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    conn.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Sheets.Add makes the new sheet active, so the later ActiveSheet references point
                ' at it; TempSheet keeps it for deletion at the end.
                Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming can fail, for example when a sheet named Ledgers already exists;
                    ' the error is ignored because the code locates the sheet by index, not by
                    ' name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception

                End Try
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet

                ' Refresh writes the recordset to the sheet from A1, header row first, so the
                ' connection can be closed right after.
                qt.Refresh()
                conn.Close()
                conn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    ' Strips "$" from the header cells in row 1, from A1 to the last filled cell
                    ' on the right.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    LisFields = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Selects from A2 down to the last contiguous filled cell, so only data rows
                    ' go to the clipboard, one cell per text line.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim s As String
                    s = Clipboard.GetText()

                    Try
                        ' Quotes are removed and the ends trimmed, which also drops the trailing
                        ' line break of the copied block.
                        s = s.Replace("""", "").Trim()
                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try
                    Try


                        ' In VB an empty string also equals Nothing, so an empty clipboard skips
                        ' the fill and only selects the placeholder.
                        If s = Nothing Then
                            GoTo Invalid_Ledger
                        End If


                        Dim strArr() As String
                        Dim count As Integer
                        ' Splits on CRLF, e.g. "Cash" CRLF "HDFC Bank" gives two items.
                        strArr = s.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                        For Each item As String In strArr
                            ' Names already in the combo, the placeholder included, are skipped,
                            ' so duplicate rows appear once in each control.
                            If Cbo_LedgerName.Items.Contains(item) Then

                            Else
                                ' Blank lines between rows are dropped rather than added as empty
                                ' entries.
                                If item = Nothing Then
                                Else
                                    Chk_SelectLedger.Items.Add(item)
                                    Cbo_LedgerName.Items.Add(item)
                                    lst.Add(item)
                                End If

                            End If
                        Next
                        Try
                            MySource.AddRange(lst.ToArray())

                            Cbo_LedgerName.AutoCompleteCustomSource = MySource
                            Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                        Catch ex As Exception

                        End Try
' Reached both after filling and on empty text, so the placeholder is selected in either case.
Invalid_Ledger:
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Deleting with alerts off avoids Excel's confirmation prompt for the
                    ' temporary sheet.
                    TempSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' State 0 is ADO's closed state, so only a still-open connection is closed.
                If conn IsNot Nothing AndAlso conn.State <> 0 Then conn.Close()
                EndProgressBar()

            End Try

        End If
        ' Reached on every path that does not exit early, including after the catches above.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

#End Region
#Region "Load Ledgers"
    ''' <summary>
    ''' Unlike LoadValidLedger, this clears none of lst, MySource or the controls and adds no
    ''' placeholder, so new names are appended to whatever they already hold.
    ''' </summary>
    Public Sub LoadLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Dim xmlDoc As Xml.XmlDocument
        Dim response As String = Nothing
        ' The request is kept in the RequestXML field and not passed as an argument to
        ' Response_TallyRequest.
        RequestXML = Nothing

        Try

            ' The envelope asks Tally to export the "List of Accounts" report as data in XML
            ' format.
            RequestXML = "<ENVELOPE>" & _
                "<HEADER>" & _
                "<VERSION>1</VERSION>" & _
                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Data</TYPE>" & _
                "<ID>List of Accounts</ID>" & _
                "</HEADER>" & _
                "<BODY>" & _
                "<DESC>" & _
                "<STATICVARIABLES>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                "</STATICVARIABLES>" & _
                "<TDL>" & _
                "<TDLMESSAGE>" & _
                "<REPORT NAME=" & Chr(34) & "List of Accounts" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" & _
                "</REPORT>" & _
                "</TDLMESSAGE>" & _
                "</TDL>" & _
                "</DESC>" & _
                "</BODY>" & _
                "</ENVELOPE>"
            response = Nothing
            response = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try
        Try
            HttpReplace()
        Catch ex As Exception

        End Try

        ' A Nothing or empty reply ends the load quietly, with Excel's flags restored and no
        ' message.
        If response = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Exit Sub
        End If
        Try
            ' The paired reference is removed before the single ones, e.g. "A&#13;&#10;B" becomes
            ' "AB" and a lone "&#10;" is removed next.
            response = response.Replace("&#13;&#10;", "")
        Catch ex As Exception

        End Try
        Try
            response = response.Replace("&#10;", "")
        Catch ex As Exception

        End Try
        Try
            response = response.Replace("&#13;", "")
        Catch ex As Exception

        End Try


        Try
            Dim xmllist As Xml.XmlNodeList
            Dim xmlnode As Xml.XmlNode
            xmlDoc = New Xml.XmlDocument
            ' If the text does not parse, the reply is passed to GetNewXMLFile and test_Db.XML
            ' under pfFolderPath is loaded instead; a failure there reaches the outer catch and
            ' shows a warning.
            Try
                xmlDoc.Load(New IO.StringReader(response))
            Catch ex As Exception
                Call GetNewXMLFile(response)
                xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            ' Selects one NAME.LIST per ledger's language-name block; only its first NAME child is
            ' read below.
            xmllist = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")
            For Each xmlnode In xmllist
                ' A NAME.LIST without a NAME child makes SelectSingleNode return Nothing, so
                ' reading InnerText throws and the outer catch shows the message.
                LedgerName = xmlnode.SelectSingleNode("NAME").InnerText

                Chk_SelectLedger.Items.Add(LedgerName)
                lst.Add(LedgerName)

            Next
            Try
                ' The combo is filled from all of lst in order, so it matches the checked list
                ' item for item.
                For i As Integer = 0 To lst.Count - 1
                    Cbo_LedgerName.Items.Add(lst(i))
                Next
                MySource.AddRange(lst.ToArray())

                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

            Catch ex As Exception

            End Try

            ' If the combo is empty, this setter throws and the catch below shows the error as a
            ' warning.
            Cbo_LedgerName.SelectedIndex = 0
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

            Exit Sub
        End Try


        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
#End Region
End Class
