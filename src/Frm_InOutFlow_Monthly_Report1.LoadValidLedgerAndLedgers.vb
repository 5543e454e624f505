' Fills the form's ledger pickers (Chk_SelectLedger, Cbo_LedgerName, the list lst and the
' autocomplete source MySource) with ledger names from an accounting data source, using one of two
' routes. LoadValidLedger queries an ODBC source through ADO, lands the rows on a temporary Excel
' sheet through a QueryTable, and reads them back through the clipboard. LoadLedger posts an XML
' export request through Response_TallyRequest and parses the names from the reply. Both routes
' switch off Excel screen updating and alerts while they run, and turn them back on at every exit.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System
Imports System.IO
Imports System.Data
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets all four collections and adds a placeholder at index 0 before any query. When
    ''' Rb_All_Ledgers is not checked, nothing is loaded and only the Excel flags are restored.
    ''' </summary>
    Public Sub LoadValidLedger()
        STartProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        If (Rb_All_Ledgers.Checked = True) Then
            Dim QueryDb As Object = Nothing
            Try

                Dim Select_Query_Fields As String = Nothing
                Dim Where_Query_Fields As String = Nothing
                Dim ListFrom As String = Nothing

                Select_Query_Fields = "$Name as [Name]"
                ListFrom = "ListofAllLedgers"

                Dim ADORs As Object = Nothing
                Dim xls As QueryTable

                Try

                    ' ADODB Connection
                    If (IntPtr.Size = 4) Then
                        QueryDb = CreateObject("ADODB.Connection")
                        QueryDb.Open("DSN=TallyODBC_9000;")

                    ElseIf (IntPtr.Size = 8) Then
                        QueryDb = CreateObject("ADODB.Connection")
                        QueryDb.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Dim iTallyObjectsCount As Integer = 1

                Try
                    ADORs = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is a client-side cursor. The later Open passes cursor type
                    ' 1 (keyset) and lock type 3 (optimistic). The WHERE clause keeps only ledgers
                    ' whose parent contains "Bank" or "Cash".
                    ADORs.CursorLocation = 3

                    ADORs.Open("Select " + Select_Query_Fields + " From  " & ListFrom & " Where $Parent Contains 'Bank' Or $Parent Contains 'Cash'", QueryDb, iTallyObjectsCount, 3)

                    ' Failures from HttpReplace are swallowed here and at each later call, so they
                    ' never abort the load.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    QueryDb.Close()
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
                ' The new sheet becomes the active sheet, and the following lines address it as
                ' ActiveSheet, so nothing may activate another sheet before the QueryTable is
                ' added.
                Dim TempSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                'ADDING NEW WORKSHEET
                Try
                    ' Renaming fails if a sheet called "Ledgers" already exists; the error is
                    ' ignored and the sheet keeps its default name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception
                End Try

                'Add data to new Sheet
                xls = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ADORs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                GlobalVariable1.cDs = New DataSet 'Generate New Dataset for Free Query

                ' Refresh runs the recordset into the sheet starting at A1. The connection is
                ' closed only after this because the QueryTable reads through it.
                xls.Refresh()

                QueryDb.Close()
                QueryDb = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select() ' select used range (not really neccassry but good practice)
                    ' Strips "$" from the header row so the field header no longer carries the
                    ' query prefix. A1 is then overwritten with "Name" anyway.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Select_Query_Fields = "$Name as [Name]"


                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Selects from A2 down to the last contiguous filled cell, so a blank cell in
                    ' column A would cut the list short.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy() ' copied into the clipboard 

                    Dim str As String = Clipboard.GetText()

                    Try
                        ' Quotes are removed, and Trim drops the trailing newline Excel adds to
                        ' copied text. For example, "Cash\r\nMain Bank\r\n" becomes "Cash\r\nMain
                        ' Bank", which splits into two names with no empty entry at the end.
                        str = str.Replace("""", "").Trim()

                        HttpReplace()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Comparing a String to Nothing with = is also true for an empty string,
                        ' so an empty clipboard adds no items.
                        If (str = Nothing) Then

                        Else
                            Dim lines As String() = str.Split(New String() {System.Environment.NewLine}, StringSplitOptions.None)
                            For Each l As String In lines

                                'Cbo Indux has same value
                                If (Cbo_LedgerName.Items.Contains(l)) Then

                                Else
                                    If (l = Nothing) Then

                                    Else
                                        Chk_SelectLedger.Items.Add(l)
                                        Cbo_LedgerName.Items.Add(l)
                                        lst.Add(l)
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
                        End If

                        ' Index 0 is the placeholder added at the start, so the combo box opens
                        ' with no ledger chosen.
                        Cbo_LedgerName.SelectedIndex = 0

                    Catch Ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Selecting the temporary sheet makes it the only selected sheet, so the
                    ' Delete on SelectedSheets removes just that sheet. DisplayAlerts being False
                    ' suppresses Excel's confirmation prompt.
                    TempSheet.Select()

                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()


                    EndProgressBar()

                Catch Ex As Exception
                    EndProgressBar()

                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()

            Catch ex As Exception
                If QueryDb IsNot Nothing AndAlso QueryDb.State <> 0 Then QueryDb.Close()
                EndProgressBar()

            End Try

        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    ''' <summary>
    ''' Unlike LoadValidLedger, this neither clears the collections nor adds a placeholder, so names
    ''' are appended to whatever the lists already hold.
    ''' </summary>
    Public Sub LoadLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False


        Dim Response As String = Nothing

        RequestXML = Nothing
        Try
            ' Asks for the "List of Accounts" report in XML form; Response_TallyRequest presumably
            ' uses RequestXML, a shared field, as the request body.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>List of Accounts</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""List of Accounts"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            Response = Nothing
            Response = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch Ex As Exception
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " + Ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try

        ' An empty reply also counts as Nothing here, so an empty string ends the method quietly,
        ' with no message.
        If Response = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try
            ' The two-entity CR LF sequence is removed before the single entities, so each line
            ' break disappears completely. Otherwise ledger names parsed from the XML would carry
            ' line-break characters.
            Response = Response.Replace("&#13;&#10;", "")
        Catch ex As Exception
        End Try

        Try
            Response = Response.Replace("&#10;", "")
        Catch ex As Exception
        End Try


        Try
            Response = Response.Replace("&#13;", "")
        Catch ex As Exception
        End Try

        Try
            Dim doc As New System.Xml.XmlDocument()
            Try
                doc.Load(New StringReader(Response))
            Catch ex As Exception
                ' If the reply does not parse directly, GetNewXMLFile is given the reply, and the
                ' document is then loaded from the fixed file under pfFolderPath. This relies on
                ' that call having written the file there.
                GetNewXMLFile(Response)
                doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
            End Try
            ' Each LEDGER can hold several NAME.LIST nodes under LANGUAGENAME.LIST, and each one
            ' yields a single entry.
            Dim nodes As System.Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/LEDGER/LANGUAGENAME.LIST/NAME.LIST")
            For Each node As System.Xml.XmlNode In nodes

                ' Takes only the first NAME child, so further names in the same list are not
                ' listed. A NAME.LIST without a NAME child throws, and the outer Catch reports it.
                ' LedgerName is a shared field and keeps the last name read.
                LedgerName = node.SelectSingleNode("NAME").InnerText

                Chk_SelectLedger.Items.Add(LedgerName)
                lst.Add(LedgerName)
            Next
            Try
                ' The combo box is filled from the whole of lst after the loop, so any names
                ' already in lst from an earlier load are added again.
                For i As Integer = 0 To lst.Count - 1
                    Cbo_LedgerName.Items.Add(lst(i))
                Next

                MySource.AddRange(lst.ToArray())
                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch Ex As Exception

            End Try


            ' With no placeholder, this selects the first ledger name. If the combo box is empty,
            ' the exception goes to the outer Catch, which shows the error text.
            Cbo_LedgerName.SelectedIndex = 0
            EndProgressBar()
        Catch Ex As Exception
            EndProgressBar()
            MessageBox.Show(Ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
