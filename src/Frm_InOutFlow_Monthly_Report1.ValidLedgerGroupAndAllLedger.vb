' Loads two pick lists for the form from the accounting data source. LoadValidLedgerGroup builds
' an OR filter over DB_PriGrp_List and queries ListofAllLedgers through ADODB over ODBC. It stages
' the result on a temporary worksheet through a QueryTable and reads the names back via the
' clipboard into Chk_Grpledger, lst and MySource. Ext_AllLedger sends an XML export request
' through Response_TallyRequest, parses the reply and lists each AUDITSTATNAME value in
' Chk_Ext_VchType. Both turn off Excel screen updating and alerts and restore them in a Finally
' block.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Data
Imports System.Xml
Imports Microsoft.Office.Tools.Ribbon
Imports System.Text.RegularExpressions


Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property


    ''' <summary>
    ''' Clears Cbo_LedgerName, Chk_Grpledger, Cbo_LoadGroup, lst and MySource first, so each call
    ''' replaces earlier results rather than adding to them.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        ThisAddIn.Application.ScreenUpdating = False
        ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Dim StrGroupCrite1 As String = Nothing
        ' Adds one "$Parent = '…' Or " clause per group. With an empty DB_PriGrp_List the string
        ' stays Nothing, the TrimEnd calls throw, and the outer Catch ends the method with no
        ' message.
        For i As Integer = 0 To DB_PriGrp_List.Count - 1
            Dim STR1 As String = Nothing
            STR1 = DB_PriGrp_List.Item(i).ToString
            ' Doubling single quotes keeps a name like O'Neil inside the literal, as 'O''Neil'.
            StrGroupCrite1 = StrGroupCrite1 & "$Parent = '" & STR1.Replace("'", "''") & "' Or "
        Next
        Try
            Dim FieldsForLed As String = Nothing
            Dim TableforLed As String = Nothing
            FieldsForLed = "$Name as [Name]"
            TableforLed = "ListofAllLedgers"
            ' The four trims remove the final " Or ": "$Parent = 'A' Or " loses " ", then "r",
            ' then "O", then " ", leaving "$Parent = 'A'".
            StrGroupCrite1 = StrGroupCrite1.TrimEnd(" ")
            StrGroupCrite1 = StrGroupCrite1.TrimEnd("r")
            StrGroupCrite1 = StrGroupCrite1.TrimEnd("O")
            StrGroupCrite1 = StrGroupCrite1.TrimEnd(" ")

            Dim qt As QueryTable
            Dim Conn As Object = Nothing
            Dim RS As Object = Nothing
            '----- Connecting Tally Through ODBC
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the host process's bitness.
                If IntPtr.Size = 4 Then

                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then

                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim StartRow As Integer = 1

            Try
                RS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and Open's 1 and 3 are adOpenKeyset and adLockOptimistic. A
                ' failing query closes the connection before showing the message.
                RS.CursorLocation = 3
                RS.Open("Select " & FieldsForLed & " From  " & TableforLed & " Where " & StrGroupCrite1 & "" & "", Conn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Conn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ThisAddIn.Application.DisplayAlerts = False
            ThisAddIn.Application.ScreenUpdating = False
            ' Sheets.Add makes the new sheet active, so every ActiveSheet below refers to it;
            ' TmpSheet keeps it for deletion at the end.
            Dim TmpSheet As Object = ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' The rename fails if a sheet called "Groups" already exists; the error is ignored
                ' and the sheet keeps its default name.
                ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch ex As Exception
            End Try
            ' QueryTables.Add takes the open recordset as its connection, writing field names in
            ' row 1 and data from row 2.
            qt = ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RS, Destination:=ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh copies all rows into the sheet, so the connection can be closed right after,
            ' and also when Refresh fails.
            Try
                qt.Refresh()
            Finally
                Conn.Close()
            End Try
            Conn = Nothing
            Try
                ThisAddIn.Application.DisplayAlerts = False
                ThisAddIn.Application.Cells(1, 1).select()

                ' Strips "$" from the header row from A1 to its last filled cell, though A1 is
                ' then overwritten with "Name" anyway.
                ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                FieldsForLed = "$Name as [Name]"


                ThisAddIn.Application.Cells(1, 1).value = "Name"

                ThisAddIn.Application.ActiveSheet.Range("A2").Select()


                ' Selects from A2 down to the last contiguous filled cell, the name column, and
                ' copies it so the names can be read as text.
                ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()

                ThisAddIn.Application.Selection.Copy()
                Dim StrPastedValue As String
                StrPastedValue = Clipboard.GetText

                Try
                    ' Removing quotes and trimming drops the trailing line break, and names lose
                    ' any embedded quotes.
                    StrPastedValue = StrPastedValue.Replace("""", "").Trim()
                    HttpReplace()
                Catch ex As Exception
                    Exit Try
                End Try

                Try
                    ' In VB an empty string equals Nothing, so an empty copy skips filling the
                    ' lists.
                    If StrPastedValue = Nothing Then
                        Exit Try
                    End If
                    ' Copied cells come back one per line separated by CR LF, so splitting on
                    ' NewLine yields one name per entry.
                    Dim arr As String() = StrPastedValue.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                    Dim entry As String
                    For Each entry In arr
                        ' Only new, non-empty entries are added, so Chk_Grpledger and lst hold
                        ' distinct names in sheet order, and MySource receives the same set.
                        If Chk_Grpledger.Items.Contains(entry) Then
                        Else
                            If entry = Nothing Then
                            Else
                                Chk_Grpledger.Items.Add(entry)
                                lst.Add(entry)
                            End If
                        End If
                    Next
                    Try
                        MySource.AddRange(lst.ToArray)
                    Catch ex As Exception
                        Exit Try
                    End Try
                Catch ex As Exception
                    Exit Try
                End Try

                ThisAddIn.Application.DisplayAlerts = False
                ' Reselecting the temporary sheet makes it the one deleted; with DisplayAlerts
                ' False, Excel deletes it without a prompt.
                TmpSheet.Select()
                ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' ScreenUpdating and DisplayAlerts are set back to True here and on every exit.
                ThisAddIn.Application.ScreenUpdating = True
                ThisAddIn.Application.DisplayAlerts = True
            End Try

            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            ThisAddIn.Application.ScreenUpdating = True
            ThisAddIn.Application.DisplayAlerts = True
        End Try

        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Fills Chk_Ext_VchType with voucher-type names from an XML export, and only when
    ''' Rb_Ext_Select is checked.
    ''' </summary>
    Private Sub Ext_AllLedger()
        ThisAddIn.Application.ScreenUpdating = False
        ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim xmlstr As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            STartProgressBar()
            Try
                ' Asks for the "VchType Statistics" report exported as XML. The envelope is stored
                ' in GlobalVariable1.RequestXML before Response_TallyRequest is called, and that
                ' call's return value is taken as the response text.
                GlobalVariable1.RequestXML = ("<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>")
                xmlstr = Nothing
                xmlstr = Response_TallyRequest()
                Try
                    ' Removes every "?". If the response is Nothing, the Replace throws, the
                    ' exception is ignored, and the check below ends the method.
                    xmlstr = xmlstr.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try


            ' Both Nothing and an empty response match, so either ends quietly with the progress
            ' bar closed.
            If xmlstr = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Dim str As String
                str = xmlstr
                ' Encoded line breaks and &quot; are removed before parsing, so names lose
                ' embedded quotes and line breaks.
                Dim check As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim str1 As String = check.Replace(str, "")
                xmlstr = str1
            Catch ex As Exception
            End Try

            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' If the cleaned text does not parse, the text is handed to GetNewXMLFile and
                    ' a fixed file under GlobalVariable1.pfFolderPath is loaded instead; a second
                    ' failure reaches the Catch below, which shows its message.
                    xmlDoc.Load(New System.IO.StringReader(xmlstr))
                Catch Ex As Exception
                    GetNewXMLFile(xmlstr)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                Dim nl As XmlNodeList
                Dim ele, grpname As String
                ' A document has a single root, so this list holds at most the ENVELOPE element,
                ' and S_company's indices match nodes1.
                nl = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                ele = Nothing
                Dim S_company As New ArrayList
                grpname = Nothing
                Dim GroupName As New ArrayList
                For Each Nodes As XmlNode In nl
                    Dim j As Integer = 0
                    Dim nodes1 As XmlNodeList = Nodes.SelectNodes("AUDITSTATNAME")
                    For Each node As XmlNode In nodes1
                        Try
                            ele = node.InnerText

                            S_company.Add(ele)
                        Catch ex As Exception
                        End Try

                    Next
                    ' With Rb_Ext_All checked the names are read but not shown. Items are
                    ' appended, because this method does not clear the list.
                    If Rb_Ext_Select.Checked = True Then
                        For i As Integer = 0 To nodes1.Count - 1

                            Try
                                Chk_Ext_VchType.Items.Add(S_company.Item(i))

                            Catch ex As Exception

                            End Try
                        Next
                    End If
                Next

                If Rb_Ext_All.Checked Then
                ElseIf Rb_Ext_Select.Checked Then
                    ' Only select mode stops with a notice when no names were found.
                    If Chk_Ext_VchType.Items.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ThisAddIn.Application.ScreenUpdating = True
            ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            EndProgressBar()
            ThisAddIn.Application.ScreenUpdating = True
            ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
            Exit Sub
        Finally
            ' This also runs after the Exit Sub statements above, so screen updating and alerts
            ' are switched back on along every path.
            ThisAddIn.Application.ScreenUpdating = True
            ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
End Class
