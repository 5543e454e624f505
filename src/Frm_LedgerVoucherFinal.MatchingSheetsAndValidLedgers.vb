' Backs a ledger-voucher form in an Excel add-in. It lists the workbook sheets whose columns match
' the primary table's columns, and it loads lists of ledger names from an XML server reply. Sheet
' matching reads column metadata through an ACE OLE DB connection to the active workbook. The two
' ledger loaders each build the same request in the shared RequestXML field, read the reply from
' Response_TallyRequest, parse it, and fill a checklist and the shared lst. GetNewXMLFile is the
' fallback parser input when the raw reply fails to load. Cancel restores the screen and alert
' settings that the loaders turn off.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO
Imports System.Xml
Imports System.Net.Dns
Imports Microsoft.Office.Tools.Excel
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks each sheet in cboAppendSecondaryFile against the primary table and adds the sheets
    ''' that match to ChkLB_AppendFiles and AppendTBlList. An error in one sheet is swallowed and
    ''' the loop moves on to the next sheet.
    ''' </summary>
    Private Sub Fetch_Matching_Sheets_And_Load_in_CheckBox()
        Dim r As Integer
        Dim lastRow As Object = Nothing, j As Object = Nothing
        ' PriCols is a snapshot of PriLst taken before the loop. PriLst is cleared for every sheet
        ' and refilled from this snapshot.
        Dim PriCols As New ArrayList(PriLst)
        AppendTBlList.Clear()
        Try
            'For Next Limit Added to Set Import Process For All Matched Sheets in Single Go
            For i As Integer = 0 To cboAppendSecondaryFile.Items.Count - 1
                ' SecFileFldOrder keeps this sheet's row-1 headers in column order. Blank header
                ' cells are skipped.
                SecFileFldOrder.Clear()
                Dim oledbcon As New OleDbConnection
                Try
                    ' The width of the sheet's UsedRange sets how many header cells are read.
                    lastRow = Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).UsedRange.Columns.Count
                    For j = 1 To lastRow 'For Loop to store all fields in Original order
                        If Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).Cells(1, j).value IsNot Nothing Then
                            SecFileFldOrder.Add(Globals.ThisAddIn.Application.Worksheets(cboAppendSecondaryFile.Items(i).ToString).Cells(1, j).value)
                        End If
                    Next j

                    lstSelFlds.Items.Clear()
                    PriLst.Clear()
                    Seclst.Clear()
                    Dim dta1 As New DataTable
                    Dim dtaPri, dtasel As New DataTable
                    oledbcon = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;" & _
                                           "Data Source=" & Globals.ThisAddIn.Application.ActiveWorkbook.FullName & _
                                           ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    oledbcon.Open()
                    ' Schema rows for all tables in the workbook. They are used below to find this
                    ' sheet's TABLE_TYPE.
                    dta1 = oledbcon.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
                    ' The OLE DB table name is the sheet name plus "$". It is quoted when it has a
                    ' space, starts with a digit or symbol, or contains punctuation. For example,
                    ' "Sales Q1" becomes "'Sales Q1$'" and "Ledger" becomes "Ledger$".
                    setabname = Me.cboAppendSecondaryFile.Items(i).ToString
                    If setabname.Contains(" ") Then
                        setabname = "'" + setabname + "$'"
                    ElseIf setabname.StartsWith("1") Or setabname.StartsWith("2") Or setabname.StartsWith("3") Or setabname.StartsWith("4") Or setabname.StartsWith("5") Or setabname.StartsWith("6") Or setabname.StartsWith("7") Or setabname.StartsWith("8") Or setabname.StartsWith("9") Then
                        setabname = "'" + setabname + "$'"
                    ElseIf setabname.StartsWith("@") Or setabname.StartsWith("!") Or setabname.StartsWith("#") Or setabname.StartsWith("$") Or setabname.StartsWith("%") Or setabname.StartsWith("^") Or setabname.StartsWith("&") Or setabname.StartsWith("*") Or setabname.StartsWith("`") Then
                        setabname = "'" + setabname + "$'"
                    ElseIf setabname.Contains("-") Or setabname.Contains(".") Or setabname.Contains(",") Or setabname.Contains("@") Or setabname.Contains("!") Or setabname.Contains("#") Or setabname.Contains("$") Or setabname.Contains("%") Or setabname.Contains("^") Or setabname.Contains("&") Or setabname.Contains("*") Or setabname.Contains("`") Then
                        setabname = "'" + setabname + "$'"
                    Else
                        setabname = setabname + "$"
                    End If
                    ' r is the index of the schema row whose TABLE_NAME equals setabname. If
                    ' nothing matches, r stays 0 and row 0's TABLE_TYPE is tested.
                    r = 0
                    For t As Integer = 0 To dta1.Rows.Count - 1
                        If dta1.Rows(t)("TABLE_NAME").ToString = setabname Then r = t
                    Next t
                    dtaPri = oledbcon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, setabname, Nothing})
                    Dim PriCount As Integer = dtaPri.Rows.Count
                    ' tabname is the primary table. The sheet is compared further only when both
                    ' have the same number of columns.
                    dtasel = oledbcon.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
                    Dim SelCount As Integer = dtasel.Rows.Count
                    If SelCount = PriCount Then
                        For ColPri As Integer = 0 To PriCols.Count - 1
                            PriLst.Add(PriCols.Item(ColPri))
                        Next

                        ' Only column names whose DATA_TYPE is in the listed codes are collected.
                        ' Any other code leaves the name out, so the name-by-name comparison below
                        ' can fail. Code 6 also records the column in GlobalVariable1.AppField.
                        For ColSec As Integer = 0 To dtaPri.Rows.Count - 1
                            If dta1.Rows(r)("TABLE_TYPE").ToString = "TABLE" Then
                                Select Case dtaPri.Rows(ColSec)("DATA_TYPE")
                                    Case 130, 201, 129, 202
                                        Seclst.Add(dtaPri.Rows(ColSec)("COLUMN_NAME").ToString)
                                    Case 3, 4, 2, 14, 5, 131, 16, 21, 19, 18, 17, 20
                                        Seclst.Add(dtaPri.Rows(ColSec)("COLUMN_NAME").ToString)
                                    Case 7, 133, 135, 131
                                        Seclst.Add(dtaPri.Rows(ColSec)("COLUMN_NAME").ToString)
                                    Case 6
                                        Seclst.Add(dtaPri.Rows(ColSec)("COLUMN_NAME").ToString)
                                        GlobalVariable1.AppField.Add(dtaPri.Rows(ColSec)("COLUMN_NAME").ToString)
                                End Select
                            End If
                        Next ColSec
                        ' Both lists are sorted so that matching names line up by index whatever
                        ' their order on the sheet.
                        PriLst.Sort()
                        Seclst.Sort()
                        ' Any index where the names differ jumps to abs, and the sheet is not
                        ' added. When the loop reaches the last primary name and the two last
                        ' names are equal, lstSelFlds is filled with the matched names.
                        For k = 0 To PriLst.Count - 1
                            If PriLst.Item(k) = Seclst.Item(k) Then
                                If PriLst.Item(k) = PriLst.Item(PriLst.Count - 1) And PriLst.Item(PriLst.Count - 1) = Seclst.Item(Seclst.Count - 1) Then
                                    lstSelFlds.Items.Clear()
                                    For ColSec As Integer = 0 To Seclst.Count - 1
                                        lstSelFlds.Items.Add(Seclst.Item(ColSec))
                                    Next
                                End If
                            Else
                                GoTo abs
                            End If
                        Next k

                        ' A full match is shown by lstSelFlds holding as many names as PriLst. The
                        ' list is then refilled with the sheet's original header order.
                        If lstSelFlds.Items.Count = PriLst.Count Then
                            ChkLB_AppendFiles.Items.Add(cboAppendSecondaryFile.Items(i).ToString)
                            lstSelFlds.Items.Clear()
                            For sLO = 0 To SecFileFldOrder.Count - 1 'For Loop to keep the Original Field Order of Selected Flds for lstSelflds
                                lstSelFlds.Items.Add(SecFileFldOrder.Item(sLO).ToString)
                            Next sLO
                        End If
                        ' Each table name is recorded only once, even when several passes reach
                        ' this point.
                        If AppendTBlList.Contains(setabname) Then
                        Else
                            AppendTBlList.Add(setabname)
                        End If
                    Else
                        GoTo abs
                    End If
abs:
                Catch ex As Exception
                Finally
                    ' Runs on success, on a jump to abs, and on error, so every sheet's connection
                    ' is closed.
                    oledbcon.Close()
                End Try
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Restores the Excel screen updating and alert settings that the ledger loaders turn off.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Opens the LedgerVouchers topic in the help file. Failures are ignored.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Help.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "LedgerVouchers.html")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills Chk_SelectLedger1 and the shared lst with ledger names from the server's Trial Balance
    ''' export. lst is cleared first, so this replaces anything LoadMonthValidLedger stored.
    ''' </summary>
    Public Sub LoadValidLedger1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_SelectLedger1.Items.Clear()
        lst.Clear()
        Dim responseFromTallyServer As String = Nothing
        ' RequestXML is shared state, and it must be set before Response_TallyRequest is called.
        RequestXML = Nothing
        Try
            'to get ledger list
            RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Trial Balance</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPShowOpening>No</DSPShowOpening>" & "<DSPShowClosing>No</DSPShowClosing>" & "<DSPShowTrans>Yes</DSPShowTrans>" & "<DSPShowNett>No</DSPShowNett>" & "<DSPShowPerc>No</DSPShowPerc>" & "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & "<ADD>SET: ExplodeFlag :""Yes""</ADD>" & "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" & "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" & "</REPORT>" & "<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
            responseFromTallyServer = Nothing
            responseFromTallyServer = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' On a connection error, the progress bar is ended and the message is shown before
            ' leaving, with the checklist left empty.
            EndProgressBar()
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' An empty reply ends the progress bar and loads no ledgers.
        If responseFromTallyServer = Nothing Then
            EndProgressBar()
        Else
            Try
                ' Removes encoded line breaks so that ledger names come out on one line.
                responseFromTallyServer = responseFromTallyServer.Replace("&#13;&#10;", "")
            Catch ex As Exception
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&#10;", "")
            Catch ex As Exception
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&#13;", "")
            Catch ex As Exception
            End Try
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before parsing.
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            'DRawXML
            Try
                Dim xmldoc As New XmlDocument
                Dim envelopeNodes As XmlNodeList
                Dim str As String = responseFromTallyServer
                Try
                    xmldoc.Load(New StringReader(str))
                Catch ex As Exception
                    ' If the raw reply cannot be parsed, the copy without UDF lines, written by
                    ' GetNewXMLFile, is loaded from disk instead.
                    GetNewXMLFile(str)
                    xmldoc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                envelopeNodes = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each node As XmlNode In envelopeNodes
                    ' Each DSPACCNAME element under the root ENVELOPE holds one ledger. Its
                    ' DSPDISPNAME text is the displayed name.
                    Dim nodeList As XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each nodeInner As XmlNode In nodeList
                        LedgerName = nodeInner.SelectSingleNode("DSPDISPNAME").InnerText
                        Chk_SelectLedger1.Items.Add(LedgerName)
                        lst.Add(LedgerName)
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Does the same as LoadValidLedger1, with the same request and parsing, but fills
    ''' Chk_Mon_Ledger. It also clears and refills the shared lst.
    ''' </summary>
    Public Sub LoadMonthValidLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Chk_Mon_Ledger.Items.Clear()
        lst.Clear()
        Dim responseFromTallyServer As String = Nothing
        RequestXML = Nothing
        Try
            RequestXML = "<ENVELOPE>" & "<HEADER>" & "<VERSION>1</VERSION>" & "<TALLYREQUEST>Export</TALLYREQUEST>" & "<TYPE>Data</TYPE>" & "<ID>Trial Balance</ID>" & "</HEADER>" & "<BODY>" & "<DESC>" & "<STATICVARIABLES>" & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & "<DSPShowOpening>No</DSPShowOpening>" & "<DSPShowClosing>No</DSPShowClosing>" & "<DSPShowTrans>Yes</DSPShowTrans>" & "<DSPShowNett>No</DSPShowNett>" & "<DSPShowPerc>No</DSPShowPerc>" & "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & "</STATICVARIABLES>" & "<TDL>" & "<TDLMESSAGE>" & "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & "<ADD>SET: ExplodeFlag :""Yes""</ADD>" & "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & "<LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL>" & "<LOCAL>Collection:Default:Add:Filter:ABC</LOCAL>" & "</REPORT>" & "<SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM>" & "</TDLMESSAGE>" & "</TDL>" & "</DESC>" & "</BODY>" & "</ENVELOPE>"
            responseFromTallyServer = Nothing
            responseFromTallyServer = Response_TallyRequest()
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            HttpReplace()
        Catch ex As Exception
        End Try
        ' When the reply is empty, the progress bar is ended and no ledgers are loaded.
        If responseFromTallyServer = Nothing Then
            EndProgressBar()
        Else
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&#13;&#10;", "")
            Catch ex As Exception
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&#10;", "")
            Catch ex As Exception
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&#13;", "")
            Catch ex As Exception
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            'DRawXML
            Try
                Dim xmldoc As New XmlDocument
                Dim envelopeNodes As XmlNodeList
                Dim xNode As XmlNode
                Dim str As String = responseFromTallyServer
                Try
                    ' Parse failures fall back to the UDF-stripped file, just as in
                    ' LoadValidLedger1.
                    xmldoc.Load(New IO.StringReader(str))
                Catch ex As Exception
                    GetNewXMLFile(str)
                    xmldoc.Load(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try
                envelopeNodes = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                For Each xNode In envelopeNodes
                    Dim nodeList As XmlNodeList = xNode.SelectNodes("DSPACCNAME")
                    For Each nodeInner As XmlNode In nodeList
                        LedgerName = nodeInner.SelectSingleNode("DSPDISPNAME").InnerText
                        Chk_Mon_Ledger.Items.Add(LedgerName)
                        lst.Add(LedgerName)
                    Next
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Turns a 1-based column number into an Excel letter label, covering A to ZZ (26 + 26×26 = 702
    ''' columns). Anything outside that range returns "-". Example: 28 becomes 27, 27 \ 26 = 1 gives
    ''' "A", and 27 Mod 26 = 1 gives "B", so the result is "AB".
    ''' </summary>
    Private Function ConvertToLetter(ByVal num As Integer) As String
        num -= 1
        If num < 0 Or num >= 702 Then Return "-"
        If num < 26 Then
            Return Chr(num + 65)
        Else
            Return Chr(num \ 26 + 64) & Chr(num Mod 26 + 65)
        End If
    End Function
    ''' <summary>
    ''' Releases a COM object, then forces a garbage collection whether or not the release
    ''' succeeded.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the reply to test_Db.XML with every line containing a UDF open or close tag removed.
    ''' The loaders call it when the reply fails to parse and then load the file it writes.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' The old file is deleted first. Errors here are ignored, and WriteAllLines
                ' overwrites the file in any case.
                If File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so that a CR LF pair splits as one break and does not leave
            ' empty lines.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim listCont As List(Of String) = New List(Of String)(lines)
            ' Lines are removed from the end backwards so that removing one does not shift the
            ' indexes still to be checked.
            For index = listCont.Count - 1 To 0 Step -1
                If listCont(index).Contains("<UDF:") Or listCont(index).Contains("</UDF:") Then
                    listCont.RemoveAt(index)
                End If
            Next
            ' Any failure is swallowed. The caller's following Load then fails and reports through
            ' its own error message.
            IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML", listCont)
        Catch ex As Exception
        End Try
    End Sub
End Class
