' Fills two sets of pick lists on the form with data read from Tally. LoadValidLedgerGroup builds
' an OR filter from DB_PriGrp_List and runs it over the ODBC DSN that matches the process bitness.
' It stages the rows on a temporary Excel sheet through a QueryTable, copies the names out through
' the clipboard, then deletes the sheet. The names go into Chk_Grpledger, lst and MySource.
' Ext_AllLedger fills the shared RequestXML field, calls Response_TallyRequest, cleans and parses
' the XML reply, and adds each AUDITSTATNAME to Chk_Ext_VchType. Both methods switch off Excel
' ScreenUpdating and DisplayAlerts while they work and switch them back on in Finally.
Imports System.Net.Http
Imports System.Xml
Imports System.IO
Imports Newtonsoft.Json
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

#Region "Load Group ledgers"
    ''' <summary>
    ''' Refills the group-ledger lists. They are first cleared, so a repeated load replaces the
    ''' names instead of appending to them.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        Try
            STartProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Cbo_LedgerName.Items.Clear()
            Chk_Grpledger.Items.Clear()
            Cbo_LoadGroup.Items.Clear()
            lst.Clear()
            MySource.Clear()
            ' Concatenating onto Nothing yields a string. If DB_PriGrp_List is empty, this stays
            ' Nothing, the TrimEnd below throws, and the outer Catch only ends the progress bar.
            Dim GrpCondvalue As String = Nothing
            For Loop1 As Integer = 0 To DB_PriGrp_List.Count - 1
                Dim DB_PriGrp_Lists As String
                DB_PriGrp_Lists = DB_PriGrp_List(Loop1).ToString
                ' Doubling single quotes keeps each name a valid SQL literal. For {"Cash",
                ' "Bank's"} this builds "$Parent = 'Cash' Or $Parent = 'Bank''s' Or ".
                GrpCondvalue = GrpCondvalue & "$Parent = '" & DB_PriGrp_Lists.Replace("'", "''") & "' Or "
            Next
            Dim trimedGrpCondValue As String
            ' Strips the trailing " Or " one character class at a time: the space, then "r", then
            ' "O", then the space before it. "...'Cash' Or " becomes "...'Cash'", and the closing
            ' quote stops further trimming.
            trimedGrpCondValue = GrpCondvalue.TrimEnd(" ")
            trimedGrpCondValue = trimedGrpCondValue.TrimEnd("r")
            trimedGrpCondValue = trimedGrpCondValue.TrimEnd("O")
            trimedGrpCondValue = trimedGrpCondValue.TrimEnd(" ")
            Dim fields, tableName As String
            fields = "$Name as [Name]"
            tableName = "ListofAllLedgers"
            Dim objConn As Object = Nothing
            Dim objRs As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN must match
                ' the process bitness because the ODBC driver is loaded into it.
                If IntPtr.Size = 4 Then
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()

                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub

            End Try
            Try
                objRs = CreateObject("ADODB.Recordset")
                ' Uses a client-side cursor. Open is then called with adOpenKeyset (1) and
                ' adLockOptimistic (3).
                objRs.CursorLocation = 3 'adUseClient
                objRs.Open("Select " & fields & " From  " & tableName & " Where " & trimedGrpCondValue & "", objConn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' The connection is already open when the query fails, so it is closed before
                ' leaving.
                objConn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Adding a sheet makes it the active sheet. TmpSheet keeps a reference so the same
            ' sheet can be deleted after the names are read.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, , , )
            Try
                ' Renaming fails if a sheet called Groups already exists. The error is ignored and
                ' the sheet keeps its default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch ex As Exception

            End Try
            Dim qt1 As Microsoft.Office.Interop.Excel.QueryTable
            ' Binds the open recordset to A1 of the new sheet. The field names land in row 1 and
            ' one ledger name per row below it.
            qt1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New Data.DataSet
            ' Refresh pulls the rows while the connection is open, so the connection is closed
            ' only afterwards, also when Refresh fails.
            Try
                qt1.Refresh()
            Finally
                objConn.Close()
            End Try
            objConn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Strips "$" from the header cells in row 1. A1 is then overwritten with "Name"
                ' anyway.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                fields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                ' Selects from A2 down to the last contiguous filled cell and copies it. The
                ' clipboard then holds one name per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim name2 = Clipboard.GetText
                Try
                    ' Removes the double quotes Excel puts around copied cells. Trim drops the
                    ' trailing line break of the last row.
                    name2 = name2.Replace("""", "").Trim
                    HttpReplace()
                Catch ex As Exception

                End Try
                Try
                    ' In VB, comparing with Nothing is also true for an empty string, so an empty
                    ' copy adds nothing.
                    If name2 = Nothing Then

                    Else
                        Dim stringSeparators() As String

                        stringSeparators = New String() {Environment.NewLine}
                        ' Splits on Environment.NewLine. Each non-empty name is added once,
                        ' because names already in Chk_Grpledger are skipped. lst and MySource get
                        ' the same unique names in the same order.
                        For Each sItem As String In name2.Split(stringSeparators, StringSplitOptions.None)
                            If (Chk_Grpledger.Items.Contains(sItem)) Then
                                GoTo Jump
                            Else
                                If sItem = Nothing Then
                                    GoTo Jump
                                Else
                                    Chk_Grpledger.Items.Add(sItem)

                                    lst.Add(sItem)
                                End If
                            End If
Jump:
                        Next

                        Try
                            MySource.AddRange(lst.ToArray)
                        Catch ex As Exception

                        End Try
                    End If


                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selecting and deleting the temporary sheet needs DisplayAlerts off, or Excel
                ' asks for confirmation.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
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
            ' Runs on every exit path, including the early Exit Sub branches, so Excel is never
            ' left with screen updating or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
        EndProgressBar()
    End Sub
#End Region
    ''' <summary>
    ''' Lists the voucher types Tally reports. When Rb_Ext_Select is checked, they are loaded into
    ''' Chk_Ext_VchType for the user to pick from.
    ''' </summary>
    Private Sub Ext_AllLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim response As String
            response = Nothing
            RequestXML = Nothing
            STartProgressBar()
            Try
                ' An Export Data request for the "VchType Statistics" report in XML format. It is
                ' stored in RequestXML before Response_TallyRequest is called.
                RequestXML =
                                "<ENVELOPE>" &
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
                                "<TDL>" &
                                "<TDLMESSAGE>" &
                                "<REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT>" &
                                "</TDLMESSAGE>" & "</TDL>" &
                                "</DESC>" &
                                "</BODY>" &
                                "</ENVELOPE>"
                response = Nothing
                response = Response_TallyRequest()
                Try
                    ' Removes every "?" character from the reply text. A Nothing reply makes
                    ' Replace throw, which is ignored here and caught by the Nothing check below.
                    response = response.Replace("?", "")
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
            ' An empty or missing reply ends the method quietly, with only the progress bar
            ' stopped.
            If response = Nothing Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                Dim input, pattern, replacement As String
                input = response

                ' Encoded CR/LF and &quot; entities are removed before parsing, so quotes inside
                ' names are lost.
                pattern = "&#13;&#10;|&#10;|&#13;|&quot;"

                Dim RgxUrl As [Regex]
                RgxUrl = New Regex(pattern, RegexOptions.Compiled)

                replacement = ""
                Dim result As String = RgxUrl.Replace(input, replacement)
                response = result
            Catch ex As Exception

            End Try
            Try
                Dim loadXML As New XmlDocument()
                Try
                    ' Parses the reply in memory first. If the XML is rejected, GetNewXMLFile is
                    ' given the reply and the file under pfFolderPath is loaded instead.
                    loadXML.Load(New StringReader(response))
                Catch ex As Exception
                    GetNewXMLFile(response)
                    loadXML.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try


                Dim noadlist As XmlNodeList
                ' Selects the ENVELOPE root element. The AUDITSTATNAME elements are read as its
                ' direct children.
                noadlist = loadXML.DocumentElement.SelectNodes("/ENVELOPE")

                Dim Ledger As String = Nothing
                Dim LedgerName As New ArrayList
                Dim ledgerparent As String = Nothing
                Dim LedgerParentGrp As New ArrayList
                For Each node As XmlNode In noadlist

                    Dim LoopINT As Integer = 0
                    Dim noadlistLedgerName As XmlNodeList
                    noadlistLedgerName = node.SelectNodes("AUDITSTATNAME")

                    ' Collects the text of each AUDITSTATNAME in document order. Indexes 0 to
                    ' Count-1 below then map one-to-one onto these names.
                    For Each node1 As XmlNode In noadlistLedgerName
                        Try
                            Ledger = node1.InnerText
                            LedgerName.Add(Ledger)
                        Catch ex As Exception
                            Continue For
                        End Try
                    Next

                    ' Names are added only in select mode. Chk_Ext_VchType is not cleared here, so
                    ' items from an earlier call stay in the list.
                    If Rb_Ext_Select.Checked = True Then
                        For lord As Integer = 0 To noadlistLedgerName.Count - 1
                            Try
                                Chk_Ext_VchType.Items.Add(LedgerName(lord))
                            Catch ex As Exception

                            End Try
                        Next
                    Else

                    End If
                Next

                ' In all-types mode no list is needed, so nothing is checked.
                If Rb_Ext_All.Checked = True Then

                ElseIf Rb_Ext_Select.Checked = True Then
                    ' In select mode an empty list means the report returned no voucher types. The
                    ' user is told, and the Finally block still restores the Excel settings.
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

            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
