' Two form routines fill this form's pick lists from an accounting data source, with Excel as a
' staging area and a progress bar shown meanwhile. LoadValidLedgerGroup queries ListofAllLedgers
' over ADO for ledgers whose parent is in GlobalVariable1.DB_PriGrp_List. It lands the rows on a
' temporary worksheet through a QueryTable, reads the names back via the clipboard, and fills
' Chk_Grpledger, lst and MySource. Ext_AllLedger sends an XML export request through
' GlobalVariable1.Response_TallyRequest and reads the AUDITSTATNAME entries of the reply into
' Chk_Ext_VchType. Both turn off Excel screen updating and alerts on entry and turn them back on
' before returning.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Math
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports System.Net.Mail
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports Microsoft.Win32
Imports PRISAREX_GRD
Imports System.Xml
Imports System.Data
Imports System.IO.StringReader
Imports System.IO.StringWriter
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Strings
Imports System.Collections

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the three controls and both collections first, so each call rebuilds the lists from
    ''' scratch rather than appending to an earlier load.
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
        Dim strwhereClause As String = Nothing

        ' Builds one OR term per parent group, doubling single quotes so a group such as Sundry
        ' Debtor's becomes '$Parent = 'Sundry Debtor''s' Or '. If the list is empty the clause
        ' stays Nothing, the TrimEnd below throws, and the outer handler ends the routine without
        ' a message.
        For Loop1 As Integer = 0 To GlobalVariable1.DB_PriGrp_List.Count - 1
            Dim Pri As String = Nothing
            Pri = GlobalVariable1.DB_PriGrp_List(Loop1).ToString
            strwhereClause = strwhereClause + "$Parent = '" & Pri.Replace("'", "''") & "' Or "
        Next

        Try
            Dim strFields As String = Nothing
            Dim strTableName As String = Nothing
            strFields = "$Name as [Name]"
            strTableName = "ListofAllLedgers"
            ' These four trims strip the trailing " Or " left by the loop, one character class at
            ' a time. Trimming stops at the closing quote of the last term, so "$Parent = 'A' Or "
            ' becomes "$Parent = 'A'".
            strwhereClause = strwhereClause.TrimEnd(" ")
            strwhereClause = strwhereClause.TrimEnd("r")
            strwhereClause = strwhereClause.TrimEnd("O")
            strwhereClause = strwhereClause.TrimEnd(" ")

            Dim tsql As Excel.QueryTable
            Dim tcn = Nothing
            Dim trs = Nothing


            Dim counttrs As Integer = 1

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen.
                If IntPtr.Size = 4 Then

                    tcn = CreateObject("ADODB.Connection")
                    tcn.Open("DSN=TallyODBC_9000;")
                Else

                    If IntPtr.Size = 8 Then

                        tcn = CreateObject("ADODB.Connection")
                        tcn.Open("DSN=TallyODBC64_9000;")
                    End If
                End If
                '----------------------------------------------------
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                trs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is a client-side cursor, and the Open arguments 1 and 3 request a
                ' keyset cursor with optimistic locking.
                trs.CursorLocation = 3
                trs.Open("Select " & strFields & " From  " & strTableName & " Where " & strwhereClause, tcn, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                tcn.Close()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Sheets.Add makes the new sheet active, so the ActiveSheet references that follow all
            ' point at this staging sheet. If a sheet named Groups already exists, the rename
            ' fails silently and the default name is kept.
            Dim TmpSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch ex As Exception
            End Try

            ' Excel accepts an open ADO recordset as a QueryTable connection. Refresh writes a
            ' header row of field names at A1 with the data rows beneath it.
            tsql = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=trs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet()
            ' The rows are already on the sheet after Refresh, so the connection can be closed
            ' here; a failed Refresh closes it too and removes the staging sheet.
            Try
                ' A failed Refresh deletes the staging sheet and rethrows. The Finally still
                ' closes the connection, and the rethrown error reaches the outermost handler,
                ' which only ends the progress bar.
                tsql.Refresh()
            Catch
                TmpSheet.Delete()
                Throw
            Finally
                tcn.Close()
            End Try


            tcn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects the header row from A1 to its last filled cell and removes the "$"
                ' prefix from the field names. A1 is then overwritten with Name regardless.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:= _
            Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, _
            SearchFormat:=False, ReplaceFormat:=False)

                strFields = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                ' Selects from A2 down to the last filled cell of column A, which is the data
                ' without the header. Copying puts the cells on the clipboard as text, one value
                ' per line.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()

                Globals.ThisAddIn.Application.Selection.Copy
                Dim str As String = Clipboard.GetText

                Try
                    ' Removes the double quotes Excel places around cell text that contains quotes
                    ' or line breaks, then trims the outer whitespace.
                    str = str.Replace(ControlChars.Quote, "").Trim
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

                Try
                    ' For strings, "= Nothing" is also true for "", so an empty clipboard text
                    ' skips the list-filling step.
                    If str = Nothing Then
                        Exit Try
                    Else

                        Dim lines() As String = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        For Each line As String In lines
                            ' Skips names already in the checked list and blank lines. Only new,
                            ' non-empty names reach both Chk_Grpledger and lst, so lst keeps the
                            ' same order as the control.
                            If Chk_Grpledger.Items.Contains(line) Then
                            Else
                                If line = Nothing Then
                                Else
                                    Chk_Grpledger.Items.Add(line)
                                    lst.Add(line)
                                End If
                            End If
                        Next

                        Try
                            MySource.AddRange(lst.ToArray())

                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' On success the staging sheet is reselected and deleted through the window's
                ' selected sheets. Alerts are off, so Excel asks for no confirmation.
                TmpSheet.Select()
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                ' If reading the sheet fails, the staging sheet is still removed, and the error
                ' text is shown after screen updating and alerts are turned back on.
                GlobalVariable1.EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    TmpSheet.Delete()
                Catch ex2 As Exception
                End Try
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try

        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Ext_AllLedger()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Dim strCmpInfo As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            GlobalVariable1.STartProgressBar()
            Try

                ' The request asks for the "VchType Statistics" report exported in XML form. The
                ' reply text is then returned by Response_TallyRequest.
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" &
                          "<TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                          "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

                strCmpInfo = Nothing
                strCmpInfo = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every "?" from the reply. A Nothing reply makes Replace throw; the
                    ' empty catch absorbs that, and the Nothing check below then ends the routine
                    ' quietly.
                    strCmpInfo = strCmpInfo.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' Catches both a Nothing and an empty reply, leaving without a message after the Excel
            ' settings are restored.
            If strCmpInfo = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim s As String = strCmpInfo
                ' Encoded CR/LF sequences and &quot; entities are stripped before the XML is
                ' loaded.
                Dim charactersToRemovePattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                ' Encoded CR/LF sequences and &quot; entities are removed before parsing. For
                ' example, "A&#13;&#10;B" becomes "AB".
                Dim rgx As New Regex(charactersToRemovePattern, RegexOptions.Compiled)

                Dim result As String = rgx.Replace(s, "")
                strCmpInfo = result
            Catch ex As Exception

            End Try

            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' If the text does not parse directly, it is handed to GetNewXMLFile, and the
                    ' document is loaded instead from test_Db.XML under
                    ' GlobalVariable1.pfFolderPath.
                    xmlDoc.Load(New StringReader(strCmpInfo))
                Catch ex As Exception
                    GetNewXMLFile(strCmpInfo)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' An absolute path of "/ENVELOPE" can only match the root element. The outer loop
                ' therefore runs once when the root is ENVELOPE and not at all otherwise, so index
                ' k below lines up with the entries just added to LedgerArray1.
                Dim xmlNode As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim InnerTxt As String = Nothing
                Dim LedgerArray1 As ArrayList = New ArrayList()

                Dim InnerTxt1 As String = Nothing
                Dim LedgerArray2 As ArrayList = New ArrayList()

                For Each nod As XmlNode In xmlNode
                    Dim K1 As Integer = 0
                    Dim xmlNodel As XmlNodeList = nod.SelectNodes("AUDITSTATNAME")
                    For Each nodel As XmlNode In xmlNodel
                        Try
                            InnerTxt = nodel.InnerText
                            LedgerArray1.Add(InnerTxt)

                        Catch ex As Exception

                        End Try
                    Next

                    ' Voucher type names are shown only in select mode. The checked list is not
                    ' cleared here, so the names are appended to any items it already holds.
                    If Rb_Ext_Select.Checked = True Then
                        For k As Integer = 0 To xmlNodel.Count - 1
                            Try
                                Chk_Ext_VchType.Items.Add(LedgerArray1(k))
                            Catch ex As Exception
                            End Try
                        Next
                    End If

                Next

                ' In all-types mode nothing more is needed. In select mode an empty list, from a
                ' reply with no AUDITSTATNAME entries or a non-ENVELOPE root, ends the routine
                ' with a notice.
                If Rb_Ext_All.Checked = True Then
                ElseIf Rb_Ext_Select.Checked = True Then
                    If Chk_Ext_VchType.Items.Count = 0 Then
                        GlobalVariable1.EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
                GlobalVariable1.EndProgressBar()
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End Try

    End Sub

End Class
