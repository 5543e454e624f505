' Fills the expense-ledger form's selection controls with names read from the accounting data
' behind an ODBC data source or an XML request. LoadParent reads parent group names through ADO
' into a temporary worksheet, copies them back out through the clipboard, and fills the parent
' check list and combo. The combo's selection handler then ticks the matching check-list entry.
' LoadLedger sends a trial-balance export request, parses the XML reply and fills the ledger check
' list and combo. Both loaders clear and refill the shared lst and MySource fields that feed the
' combos' autocomplete.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Environment
Imports Microsoft.VisualBasic.Devices
Imports System.Drawing.Color
Imports System.Xml

Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Screen updating and alerts are switched off for the sheet work, and each exit path of this
    ''' method turns them back on.
    ''' </summary>
    Private Sub LoadParent()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        GlobalVariable1.STartProgressBar()
        ' Clearing lst and MySource resets state that LoadLedger also fills. The placeholder added
        ' next becomes item 0, which the SelectedIndex = 0 at the end depends on.
        Me.Cbo_LedgerName.Items.Clear()
        Me.Chk_Grpledger.Items.Clear()
        Me.Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()

        Me.Cbo_LoadGroup.Items.Add("--Please Select Parent Name--")

        Try
            Dim Select_Fields As String = Nothing
            Dim ReportQuery As String = Nothing
            Dim What_you_want As String = Nothing
            Select_Fields = "$Parent as [Parent]"
            What_you_want = "LedgerUnderExpensesGroup"

            Dim ccon As Object = Nothing
            Dim crs As Object = Nothing

            Try
                ' The data source name follows process bitness: IntPtr.Size is 4 in a 32-bit
                ' process and 8 in a 64-bit one, and each needs a DSN built on the matching
                ' driver.
                If IntPtr.Size = 4 Then
                    ccon = CreateObject("ADODB.Connection")
                    ccon.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    ccon = CreateObject("ADODB.Connection")
                    ccon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim Ticks As Integer = 1

            Try
                crs = CreateObject("ADODB.Recordset")
                ' These are ADO constants: CursorLocation 3 is a client-side cursor, and Open's 1
                ' and 3 are a keyset cursor and optimistic locking.
                crs.CursorLocation = 3
                ' The query reads the Parent field of every row of LedgerUnderExpensesGroup. Any $
                ' that shows up in the header row is stripped after the refresh.
                crs.Open("Select " & Select_Fields & " From  " & What_you_want & "", ccon, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex1 As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Dim Sheet1 As Microsoft.Office.Interop.Excel.QueryTable
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False


            ' The added sheet becomes the active sheet, so the QueryTable below lands on it.
            ' Renaming it to Groups fails silently if that name is already taken, and the data is
            ' still written.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch
            End Try


            ' Refresh writes the header into A1 and the records beneath it. The connection is
            ' closed only after the refresh has pulled the rows.
            Sheet1 = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=crs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            Sheet1.Refresh()
            ccon.Close()
            ccon = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Only the header row, from A1 to its last filled cell on the right, is searched,
                ' so a $ inside a data value is left alone.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Select_Fields = "$Parent as [Parent]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                ' Values are read back by copying A2 down to the last filled cell and taking the
                ' clipboard text, which has one line per cell. Quotes are removed and Trim drops
                ' the trailing line break. For cells Rent and Power, the text Rent CRLF Power CRLF
                ' splits into exactly two entries, Rent and Power.
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim Dt As String = Clipboard.GetText
                Try
                    Dt = Dt.Replace(Chr(34), "").Trim()
                    GlobalVariable1.HttpReplace()

                Catch ex1 As Exception

                End Try
                Try
                    ' In VB, comparing a String with Nothing also matches the empty string, so
                    ' empty clipboard text skips the loop entirely.
                    If Dt <> Nothing Then
                        Dim pasteData As String() = Dt.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                        ' Each name is added to the check list, the combo and lst only when not
                        ' already present, so a parent repeated by the query appears once. The
                        ' combo's placeholder stays at index 0.
                        For Each str As String In pasteData
                            If Not Me.Chk_Grpledger.Items.Contains(If(str, "")) Then
                                Me.Chk_Grpledger.Items.Add(str)
                            End If

                            If Not Me.Cbo_LoadGroup.Items.Contains(If(str, "")) Then
                                Me.Cbo_LoadGroup.Items.Add(str)
                            End If
                            If Not (lst.Contains(str)) Then
                                lst.Add(str)
                            End If
                        Next

                        Try
                            MySource.AddRange(lst.ToArray)
                            Cbo_LoadGroup.AutoCompleteCustomSource = MySource
                            Cbo_LoadGroup.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_LoadGroup.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch ex As Exception

                        End Try
                    End If
                    ' Selecting index 0 picks the placeholder and raises SelectedIndexChanged,
                    ' whose handler finds no check-list entry with that text.
                    Me.Cbo_LoadGroup.SelectedIndex = 0
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The temporary sheet is removed by selecting it and deleting the window's
                ' selected sheets. Alerts are off, so Excel asks for no confirmation.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()


                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Ticks and selects every check-list entry whose text equals the combo's selected item.
    ''' Earlier ticks are never cleared, so choosing several parents in turn accumulates them. When
    ''' nothing is selected, SelectedItem is Nothing and the resulting exception is swallowed.
    ''' </summary>
    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged

        Try
            Dim A As String = Me.Cbo_LoadGroup.SelectedItem.ToString
            For i As Integer = 0 To Me.Chk_Grpledger.Items.Count - 1
                If A = Me.Chk_Grpledger.Items(i).ToString Then
                    Me.Chk_Grpledger.SetItemCheckState(i, CheckState.Checked)
                    Me.Chk_Grpledger.SetSelected(i, True)
                End If
            Next

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Work happens only on the checking transition; unchecking the button leaves the panels as
    ''' they are. It shows the equal-match panel, hides the grouped and containing panels, and hands
    ''' the emptied ledger lists, with the placeholder at index 0, to LoadExp_Ledger.
    ''' </summary>
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then

            Me.Grp_Equal.Visible = True


            Me.Cbo_LedgerName.Items.Clear()
            Me.Chk_SelectLedger.Items.Clear()
            Me.Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadExp_Ledger()

            Me.Grp_Grouped.Visible = False
            Me.Grp_Containing.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Fills the ledger check list and combo from a trial-balance export returned as XML.
    ''' </summary>
    Private Sub LoadLedger()

        GlobalVariable1.STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()

        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Dim XMLstr As String = Nothing
        GlobalVariable1.RequestXML = Nothing


        Try
            ' The request asks for the Trial Balance report in XML, exploded ledger-wise, with
            ' transaction totals only. The injected formula ABC filters the collection to ledgers
            ' whose debit or credit total is above zero, so ledgers with no movement are left out.
            GlobalVariable1.RequestXML = "<ENVELOPE>" & _
            "<HEADER>" & _
                "<VERSION>1</VERSION>" & _
                "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Data</TYPE>" & _
                "<ID>Trial Balance</ID>" & _
            "</HEADER>" & _
            "<BODY>" & _
                "<DESC>" & _
                    "<STATICVARIABLES>" & _
                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                        "<DSPShowOpening>No</DSPShowOpening>" & _
                        "<DSPShowClosing>No</DSPShowClosing>" & _
                        "<DSPShowTrans>Yes</DSPShowTrans>" & _
                        "<DSPShowNett>No</DSPShowNett>" & _
                        "<DSPShowPerc>No</DSPShowPerc>" & _
                        "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                    "</STATICVARIABLES>" & _
                    "<TDL>" & _
                        "<TDLMESSAGE>" & _
                            "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & _
                                "<ADD>SET: ExplodeFlag :""Yes""</ADD>" & _
                                "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & _
                                "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" & _
                                "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" & _
                            "</REPORT>" & _
                            "<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" & _
                        "</TDLMESSAGE>" & _
                    "</TDL>" & _
                "</DESC>" & _
            "</BODY>" & _
        "</ENVELOPE>"

            XMLstr = Nothing
            ' The reply is read from Response_TallyRequest right after RequestXML is assigned. Any
            ' exception while building or reading it shows its message and leaves the method.
            XMLstr = GlobalVariable1.Response_TallyRequest

            Try
                GlobalVariable1.HttpReplace()
            Catch ex1 As Exception

            End Try
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            GlobalVariable1.HttpReplace()
        Catch ex As Exception

        End Try

        ' A reply that is Nothing or empty ends the method with no ledgers loaded.
        If XMLstr = Nothing Then
            GlobalVariable1.EndProgressBar()
            Exit Sub
        Else
            Try
                ' Encoded line breaks are removed so ledger names come out on one line. The
                ' combined CR LF pair is replaced first, then any lone LF or CR.
                XMLstr = XMLstr.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try

            Try
                XMLstr = XMLstr.Replace("&#10;", "")
            Catch ex As Exception

            End Try

            Try
                XMLstr = XMLstr.Replace("&#13;", "")
            Catch ex As Exception

            End Try


            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before parsing.
                XMLstr = XMLstr.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try


            Try
                Dim XMLdoc As New XmlDocument


                Try
                    XMLdoc.Load(New StringReader(XMLstr))
                Catch ex As Exception
                    ' If the string does not parse, GetNewXMLFile is given the raw reply and the
                    ' document is loaded from test_Db.XML under pfFolderPath instead. A failure
                    ' there reaches the outer handler and its message box.
                    GetNewXMLFile(XMLstr)
                    XMLdoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\" & "T_CAAT" & "\test_Db.XML")
                End Try

                ' Each DSPACCNAME element directly under the ENVELOPE root yields one name from
                ' its DSPDISPNAME child. Unlike LoadParent, duplicates are kept, and an element
                ' without DSPDISPNAME throws and ends the load with a message.
                Dim nodes As XmlNodeList = XMLdoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In nodes
                    Dim Allow As XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each Allow_node As XmlNode In Allow
                        LedgerName = Allow_node.SelectSingleNode("DSPDISPNAME").InnerText
                        Me.Chk_SelectLedger.Items.Add(LedgerName)
                        lst.Add(LedgerName)
                    Next
                Next
                Try
                    Dim i As Integer
                    ' The combo is filled from lst after the check list, so both show the names in
                    ' reply order, and the combo keeps its placeholder first.
                    For i = 0 To lst.Count - 1
                        Cbo_LedgerName.Items.Add(lst(i))
                    Next

                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                ' Index 0 is the placeholder added at the start, so the combo opens with no ledger
                ' chosen.
                Cbo_LedgerName.SelectedIndex = 0
                GlobalVariable1.EndProgressBar()

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
