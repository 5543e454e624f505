' Fills the ledger pickers and the voucher-type list of the form from accounting data fetched in
' two different ways. LoadValidLedgerGroup queries the "ListofAllLedgers" table over ODBC for
' ledgers whose parent is one of the groups in DB_PriGrp_List, lands the rows on a scratch Excel
' sheet through a QueryTable, reads them back through the clipboard into Chk_Grpledger, lst and
' MySource, then deletes the sheet. Ext_AllLedger sends an XML export request, strips entities
' from the reply, parses it and adds each AUDITSTATNAME to Chk_Ext_VchType when Rb_Ext_Select is
' checked. Both methods turn off Excel screen updating and alerts while they run and restore them
' in a Finally block.
Imports WinCAATClass
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_Ext_Select As RadioButton

    ''' <summary>
    ''' Rebuilds the ledger lists from scratch: every list it fills is cleared first, so after it
    ''' runs MySource holds only the names from this query.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        GlobalVariable1.STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()

        Cbo_LoadGroup.Items.Clear()

        lst.Clear()
        MySource.Clear()

        Dim strSQLFilter As String = Nothing
        Dim strTallyObject As String = Nothing
        Dim strTallyFieldList As String = Nothing
        ' Builds an OR chain with one clause per group, doubling single quotes so a name can sit
        ' inside the quoted literal; groups "A" and "B's" give "$Parent = 'A' Or $Parent = 'B''s'
        ' Or ".
        For i = 0 To DB_PriGrp_List.Count - 1
            Dim PriGrpList As String = Nothing
            PriGrpList = DB_PriGrp_List.Item(i).ToString
            strSQLFilter = strSQLFilter & "$Parent = '" & PriGrpList.Replace("'", "''") & "' Or "
        Next

        Try
            strTallyFieldList = "$Name as [Name]"
            strTallyObject = "ListofAllLedgers"

            ' These four trims remove the trailing " Or " one character class at a time: space,
            ' then "r", then "O", then space, leaving "...'B''s'". Removal stops at the closing
            ' quote, so no part of a group name is cut.
            strSQLFilter = strSQLFilter.TrimEnd(New [Char]() {" "c})
            strSQLFilter = strSQLFilter.TrimEnd(New [Char]() {"r"c})
            strSQLFilter = strSQLFilter.TrimEnd(New [Char]() {"O"c})
            strSQLFilter = strSQLFilter.TrimEnd(New [Char]() {" "c})

            Dim ODBConnection As Object = Nothing
            Dim ODBRecordset As Object = Nothing
            ' IntPtr.Size gives the bitness of the host process (4 bytes for 32-bit, 8 for
            ' 64-bit), and each bitness uses its own DSN name.
            If IntPtr.Size = 4 Then
                Try
                    ODBConnection = CreateObject("ADODB.Connection")
                    ODBConnection.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    ODBConnection = CreateObject("ADODB.Connection")
                    ODBConnection.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            End If

            ' The full query is "Select $Name as [Name] From ListofAllLedgers Where <filter>".
            Dim VarStrSQLTable As String = "Select " & strTallyFieldList & " From  " & strTallyObject & " Where " & strSQLFilter & ""
            Dim TallyODBCSql As String = VarStrSQLTable
            Try
                ODBRecordset = CreateObject("ADODB.Recordset")
                ODBRecordset.CursorLocation = 3
                ' A failure here, such as a bad filter or a lost connection, closes the connection
                ' and shows the same "not opened" message as a failed connect.
                ODBRecordset.Open(Trim(TallyODBCSql), ODBConnection, 1, 3)
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ODBConnection.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            ' The scratch sheet becomes the active sheet, and the later Range, Selection and Cells
            ' calls all act on it. The rename to "Groups" is allowed to fail quietly, for example
            ' when a sheet with that name already exists.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch
            End Try

            ' The QueryTable takes the open recordset as its source and writes the header and rows
            ' starting at A1 of the active sheet.
            Dim Qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ODBRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New Data.DataSet()
            ' The rows are already on the sheet after Refresh, so the connection is closed before
            ' the sheet is read, and also when Refresh fails.
            Try
                Qt.Refresh()
            Finally
                ODBConnection.Close()
            End Try
            ODBConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects the header row from A1 to its last filled cell and removes every "$"
                ' from it, then sets A1 to "Name" outright.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim r As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                r.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                strTallyFieldList = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.range("A2").select
                ' Selects from A2 down to the last contiguous filled cell, so the copied range
                ' covers the ledger names under the header.
                Dim rangee As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                rangee.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                ' The names are read back as clipboard text, one name per line. The quotes are
                ' removed and Trim drops the trailing line break, so the split does not end in an
                ' extra empty entry.
                Dim strpastecode As String = Windows.Forms.Clipboard.GetText
                Try
                    strpastecode = strpastecode.Replace("""", "").Trim()
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    If strpastecode = Nothing Then
                        Exit Try
                    Else
                        ' Splitting on Environment.NewLine gives one name per element. A name
                        ' already in Chk_Grpledger is skipped, so repeats appear once, and empty
                        ' lines are skipped too.
                        Dim strArr() As String = strpastecode.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        For Each str As String In strArr
                            If Chk_Grpledger.Items.Contains(str) Then
                                Continue For
                            Else
                                If str = Nothing Then
                                    Continue For
                                Else
                                    Chk_Grpledger.Items.Add(str)
                                    lst.Add(str)
                                End If
                            End If
                        Next
                        Try
                            ' MySource receives the same names as lst, in the same order, in a
                            ' single AddRange after the loop.
                            MySource.AddRange(lst.ToArray)
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With DisplayAlerts off, deleting the selected scratch sheet does not ask the
                ' user to confirm.
                TmpSheet.select
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' This Finally also runs when an inner Catch leaves through Exit Sub, so Excel screen
            ' updating and alerts are switched back on for every way out of the method.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

        EndProgressBar()

    End Sub

    ''' <summary>
    ''' Asks the accounting server for the "VchType Statistics" report as XML and collects every
    ''' AUDITSTATNAME value found directly under the envelope root.
    ''' </summary>
    Private Sub Ext_AllLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim XmlToString As String = Nothing
            RequestXML = Nothing
            STartProgressBar()
            Try
                ' Response_TallyRequest takes no argument, so the request is placed in the
                ' form-level RequestXML before the call. SVEXPORTFORMAT asks for the reply as XML.
                RequestXML = "<ENVELOPE>" &
                                                                "<HEADER>" &
                                                                    "<VERSION>1</VERSION>" &
                                                                    "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                                                    "<TYPE>Data</TYPE>" &
                                                                    "<ID>VchType Statistics</ID>" &
                                                                "</HEADER>" &
                                                                "<BODY>" &
                                                                "<DESC>" &
                                                                    "<STATICVARIABLES>" &
                                                                        "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                                                    "</STATICVARIABLES>" &
                                 "<TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL>" &
                                                                "</DESC>" &
                                                                "</BODY>" &
                                                                "</ENVELOPE>"
                XmlToString = Nothing
                XmlToString = Response_TallyRequest()

                Try
                    ' Removes every "?" from the reply, including any inside names. When the reply
                    ' is Nothing, the exception is swallowed and the Nothing check below ends the
                    ' method.
                    XmlToString = XmlToString.Replace("?", "")
                Catch ex As Exception
                End Try
                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                Call GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            If XmlToString = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim ModifyTallyString As String = ""
                ' This removes escaped CR/LF sequences and &quot; entities, so names come back
                ' without line breaks or double quotes.
                Dim separator As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                ' The alternatives are tried left to right, so "&#13;&#10;" is removed as one pair
                ' before the single "&#10;" and "&#13;" forms are tried.
                Dim RegExObj As New Regex(separator, RegexOptions.Compiled)
                ModifyTallyString = RegExObj.Replace(XmlToString, "") 'remove &#13;&#10; newline character 
                XmlToString = ModifyTallyString
            Catch ex As Exception
            End Try
            Try
                Dim doc As New System.Xml.XmlDocument
                Try
                    ' If the text does not parse directly, GetNewXMLFile is given the text and the
                    ' document is then loaded from test_Db.XML under pfFolderPath. A failure there
                    ' too is caught by the enclosing empty Catch.
                    doc.Load(New StringReader(XmlToString))
                Catch ex As Exception
                    Call GetNewXMLFile(XmlToString)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                ' "/ENVELOPE" is an absolute path from the document root, so this list has at most
                ' one node and the outer loop runs at most once.
                Dim nodeList As System.Xml.XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim tmpString As String = Nothing
                Dim AUDITSTATNAMEList As New ArrayList
                Dim AUDITSTATDEFINITIONList As String = Nothing
                Dim TotalAUDITSTATNAMEList As New ArrayList
                For Each node As System.Xml.XmlNode In nodeList
                    Dim AUDITSTATNAMECOUNT As Integer = 0
                    Dim AUDITSTATNAMENodes As System.Xml.XmlNodeList = node.SelectNodes("AUDITSTATNAME")
                    For Each n As System.Xml.XmlNode In AUDITSTATNAMENodes
                        Try
                            tmpString = n.InnerText
                            AUDITSTATNAMEList.Add(tmpString)
                        Catch ex As Exception
                        End Try
                    Next

                    ' Names are added by position from AUDITSTATNAMEList, one for each
                    ' AUDITSTATNAME node of this envelope. With three nodes, items 0 to 2 are
                    ' added. A failed add is skipped without stopping the rest.
                    If Rb_Ext_Select.Checked = True Then
                        For i As Integer = 0 To AUDITSTATNAMENodes.Count - 1
                            Try
                                Chk_Ext_VchType.Items.Add(AUDITSTATNAMEList.Item(i))
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                Next
                ' In "all" mode nothing more is done with the names. Only in "select" mode does an
                ' empty checklist count as having no voucher types, which shows a message and
                ' exits.
                If Rb_Ext_All.Checked = True Then

                ElseIf Rb_Ext_Select.Checked = True Then
                    If Chk_Ext_VchType.Items.Count = 0 Then

                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                EndProgressBar()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        Finally
            ' Runs on every exit, including the early Exit Sub calls, so the Excel settings
            ' changed at the start of the method are always restored.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub


End Class
