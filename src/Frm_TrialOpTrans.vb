Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel

Public Class Frm_TrialOpTrans
    ''' <summary>
    ''' Picks the request that Load_Records builds, either "Group" or "Ledger". Any other value,
    ''' including the default Nothing, sends a Nothing request and leaves GFName unchanged. Any
    ''' value other than "Group" is logged as "Ledger Wise".
    ''' </summary>
    Public TransType As String = Nothing
    Private Sub Frm_TrialOpTrans_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Sets the shared QuickTip to "Group Wise" on every load, whatever TransType holds.
        QuickTip = "Group Wise"
    End Sub
    ''' <summary>
    ''' Maps a 1-based column count to Excel column letters of one or two characters. For example, 1
    ''' gives "A", 9 gives "I" and 26 gives "Z".
    ''' </summary>
    Private Function ConvertToLetter(ByVal num As Integer) As String
        'zero index
        num = num - 1
        ' 702 is 26 one-letter names plus 26*26 two-letter names, so 703 or more, and anything
        ' below 1, returns "-".
        If num < 0 Or num >= 702 Then Return "-" 'out of range
        If num < 26 Then
            Return Chr(num + 65)
        Else
            ' Worked example: 27 becomes index 26. 26 \ 26 = 1 gives Chr(65) "A", and 26 Mod 26 =
            ' 0 gives "A", so the result is "AA". 702 becomes 701, which gives "ZZ".
            Return Chr((num \ 26) + 64) + Chr((num Mod 26) + 65)
        End If
    End Function
    ''' <summary>
    ''' Releases the COM reference held by the runtime wrapper so the worksheet object is not kept
    ''' alive by .NET. Because obj is ByVal, setting it to Nothing clears only the local copy.
    ''' GC.Collect in Finally runs whether or not the release threw.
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
    ''' Clears the grid, sends the request chosen by TransType, fills the grid from the reply, logs
    ''' the run and exports to Excel. A failure while requesting shows a message and returns with
    ''' the form open. After a reply is parsed, the form closes whether the export succeeded or not.
    ''' </summary>
    Public Sub Load_Records()
        Dgv_TrailBalance.Rows.Clear()
        Dim pReponse As String = Nothing
        ' Reset so that an unknown TransType sends Nothing rather than whatever request was left
        ' from an earlier run.
        RequestXML = Nothing
        Try
            STartProgressBar()
            If TransType = "Group" Then
                ' Group request: exports the Trial Balance report as XML with opening, transaction
                ' and percentage columns switched on and the explode flag off.
                RequestXML = "<ENVELOPE>" & _
                            "<HEADER>" & _
                            "<VERSION>1</VERSION>" & _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE>" & _
                            "<ID>Trial Balance</ID>" & _
                            "</HEADER>" & _
                            "<BODY>" & _
                            "<DESC>" & _
                            "<STATICVARIABLES>" & _
                            "<EXPLODEFLAG>No</EXPLODEFLAG>" & _
                            "<DSPShowOpening>Yes</DSPShowOpening>" & _
                            "<DSPShowTrans>Yes</DSPShowTrans>" & _
                            "<DSPShowPerc>Yes</DSPShowPerc>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "</STATICVARIABLES>" & _
                            "</DESC>" & _
                            "</BODY>" & _
                            "</ENVELOPE>"

            ElseIf TransType = "Ledger" Then
                ' Ledger request: asks for the same columns plus DSPShowNett No. It also carries
                ' an inline TDL change to the TrialBalance report that sets IsLedgerWise to Yes,
                ' which is the only thing separating it from the Group request.
                RequestXML = "<ENVELOPE>" & _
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
                         "<DSPShowNett>No</DSPShowNett>" & _
                         "<DSPShowOpening>Yes</DSPShowOpening>" & _
                         "<DSPShowTrans>Yes</DSPShowTrans>" & _
                         "<DSPShowPerc>Yes</DSPShowPerc>" & _
                         "</STATICVARIABLES>" & _
                         "<TDL>" & _
                         "<TDLMESSAGE>" & _
                         "<REPORT NAME=""TrialBalance"" ISMODIFY=""Yes"">" & _
                         "<ADD>" & _
                         "  SET: IsLedgerWise :""Yes""" & _
                         "</ADD>" & _
                         "</REPORT>" & _
                         "</TDLMESSAGE>" & _
                         "</TDL>" & _
                         "</DESC>" & _
                         "</BODY>" & _
                         "</ENVELOPE>"
            End If
            Try
                gReSecFld = RequestXML
            Catch ex As Exception
            End Try
            pReponse = Nothing
            ' Response_TallyRequest takes no arguments, so RequestXML has to be assigned before
            ' this call. The reply is either a string or Nothing.
            pReponse = Response_TallyRequest()
            Try
                ' Removes every "?" from the reply. When the reply is Nothing, Replace throws and
                ' the empty Catch lets the Nothing test below end the method quietly.
                pReponse = pReponse.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Request failure path: the progress bar is ended and screen updating is restored
            ' before the message. The method returns with the grid already cleared and nothing
            ' exported.
            Call HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Call HttpReplace()
        Catch ex As Exception
        End Try
        ' In VB a String compared with = Nothing is True for both Nothing and "". An empty reply
        ' therefore also exits here, with no message and the form left open.
        If pReponse = Nothing Or pReponse = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        Else
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so XmlDocument.Load
                ' would reject the reply. Each one is turned into a space before parsing.
                pReponse = pReponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As New XmlDocument
                Dim strData As String = pReponse
                xmlDoc.Load(New IO.StringReader(strData))
                ' "/ENVELOPE" is an absolute path to the root element, so this list holds at most
                ' one node. Account names and their amounts arrive as two sibling lists,
                ' DSPACCNAME and DSPACCINFO, and are matched by position.
                Dim Master_Node As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim D_Name As String = ""
                Dim Closing_Debit As String = ""
                Dim Closing_Credit As String = ""
                For Each xmlEN As XmlNode In Master_Node
                    ' Accout_Cnt is the position of the current DSPACCNAME. Only the DSPACCINFO
                    ' whose counter equals it is used. For example, the third name (Accout_Cnt 2)
                    ' takes the third info block. Each name rescans the whole info list, so the
                    ' work grows with the square of the account count.
                    Dim Accout_Cnt As Integer = 0

                    Dim Performance_Achievment As XmlNodeList = xmlEN.SelectNodes("DSPACCNAME")
                    For Each xmlNodPA As XmlNode In Performance_Achievment
                        D_Name = ""
                        Try
                            ' When DSPDISPNAME is missing, SelectSingleNode returns Nothing and
                            ' InnerText throws. The exception is swallowed and the row gets an
                            ' empty name.
                            D_Name = xmlNodPA.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim DSPACCINFO_Cnt As Integer = 0
                        Try
                            Dim DSPACCINFO As XmlNodeList = xmlEN.SelectNodes("DSPACCINFO")
                            For Each xmlNodPa2 As XmlNode In DSPACCINFO
                                If Accout_Cnt = DSPACCINFO_Cnt Then
                                    Dim Debit_Opening As String = Nothing
                                    Dim Credit_Opening As String = Nothing
                                    Dim Trans_Debit As String = Nothing
                                    Dim Trans_Debit_Perc As String = Nothing
                                    Dim Trans_Credit As String = Nothing
                                    Dim Trans_Credit_Perc As String = Nothing
                                    ' Each amount is read in its own Try, so a missing element
                                    ' leaves only that variable as Nothing.
                                    Try
                                        Debit_Opening = xmlNodPa2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText


                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Debit = xmlNodPa2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Debit_Perc = xmlNodPa2.SelectSingleNode("DSPDRAMT/DSPPERC").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Credit = xmlNodPa2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Credit_Perc = xmlNodPa2.SelectSingleNode("DSPCRAMT/DSPPERC").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        ' Despite its name, Credit_Opening holds the closing
                                        ' amount, read from DSPCLAMT/DSPCLAMTA.
                                        Credit_Opening = xmlNodPa2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                                    Catch ex As Exception
                                    End Try
                                    ' Appends a row and fills it through RowCount - 1. The layout
                                    ' is: 0 name, 1 or 2 opening by sign, 3 debit total, 4 debit
                                    ' %, 5 credit total, 6 credit %, 7 or 8 closing by sign.
                                    Dgv_TrailBalance.Rows.Add()
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = D_Name

                                    ' The sign picks the column. "-1500.00" goes to cell 1 as
                                    ' "1500.00", while "1500.00" or a missing value goes to cell 2
                                    ' unchanged.
                                    If Debit_Opening IsNot Nothing AndAlso Debit_Opening.Contains("-") Then

                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = Debit_Opening.Replace("-", "")
                                    Else
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = Debit_Opening
                                    End If
                                    ' The debit total is stored without minus signs. If it was
                                    ' missing, Replace throws, the Try around the info loop
                                    ' catches it, and this row keeps only its name and opening.
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = Trans_Debit.Replace("-", "")
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = Trans_Debit_Perc
                                    ' The credit total and both percentages are stored exactly as
                                    ' received, signs included.
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = Trans_Credit
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(6).Value = Trans_Credit_Perc
                                    ' Closing uses the same sign rule as opening: negative goes to
                                    ' cell 7 without its sign, otherwise cell 8. A missing closing
                                    ' amount throws here, leaving cells 7 and 8 empty.
                                    If Credit_Opening.Contains("-") Then
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(7).Value = Credit_Opening.Replace("-", "")
                                    Else
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(8).Value = Credit_Opening
                                    End If
                                End If
                                DSPACCINFO_Cnt = DSPACCINFO_Cnt + 1
                            Next


                        Catch ex As Exception
                        End Try
                        ' Advances even when the name could not be read, so later names still pair
                        ' with the right info block.
                        Accout_Cnt = Accout_Cnt + 1

                    Next


                Next
                ' Starts at 1 so the name column keeps its default alignment while every amount
                ' column is right-aligned.
                For bje As Integer = 1 To Dgv_TrailBalance.Columns.Count - 1
                    Dgv_TrailBalance.Columns(bje).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                ' GFName is both the base for the sheet name and the function name written to the
                ' activity log.
                If TransType = "Group" Then
                    GFName = "TB_Groupwise"
                ElseIf TransType = "Ledger" Then
                    GFName = "TB_Ledgerwise"
                End If
                Try
                    ' Called before the log fields are set. Any failure is ignored.
                    GetCompanyName()
                Catch ex As Exception

                End Try
                ' The log fields are filled from shared state and TCAAT_AddTo_Table(1) records
                ' them. This happens before the empty-grid check, so a run that found no rows is
                ' still logged.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                ' Each property is read in its own Try, so with no active workbook or sheet that
                ' log field keeps its earlier value.
                Try : ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name() : Catch ex As Exception : End Try
                Try : ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name() : Catch ex As Exception : End Try
                Try : ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName : Catch ex As Exception : End Try
                If TransType = "Group" Then
                    ALgReintFld = "Group Wise"
                Else
                    ALgReintFld = "Ledger Wise"
                End If
                Call TCAAT_AddTo_Table(1)
                ' No rows: the user is told, the form closes, and no workbook or sheet is created.
                If Dgv_TrailBalance.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
                Try
                    Dim xlWorkSheet1 As Object
                    Dim xlWorkSheet As Object
                    Dim misValue As Object

                    ' A saved workbook's FullName contains a folder path, while an unsaved one is
                    ' just its name, such as "Book1". Saved workbooks are left alone and a new
                    ' workbook is added instead; an unsaved one receives the new sheet.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else

                    End If
                    ' The second argument of Worksheets.Add is After. The new sheet is placed
                    ' after the active one and becomes the active sheet, which every later line
                    ' addresses through ActiveSheet.
                    xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim xlSht As String = GFName
                    Try
                        ' The name comes from ListOfSheetNames for GFName. If that call or the
                        ' rename fails, the sheet keeps Excel's default name.
                        Dim shtNName As String = ListOfSheetNames(xlSht)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = shtNName
                    Catch ex As Exception

                    End Try
                    Try
                        Call Delimiters()
                    Catch ex As Exception
                    End Try
                    Dim i1 As Int32
                    ' Writes the header row from the grid's header texts. Excel cells are 1-based,
                    ' hence i1 + 1.
                    For i1 = 0 To Dgv_TrailBalance.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = Dgv_TrailBalance.Columns(i1).HeaderText.ToString
                    Next

                    xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                    misValue = System.Reflection.Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        ' Data moves in one paste instead of cell by cell. The grid is copied as
                        ' tab-separated Unicode text without headers and pasted from A2. With 9
                        ' columns and 40 rows the target is "A2:I41", the +1 allowing for the
                        ' header row. The user's clipboard is overwritten and then cleared.
                        Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_TrailBalance.SelectAll()
                        Dim pClipboardContent = Dgv_TrailBalance.GetClipboardContent()
                        Dim clpbrdData = TryCast(pClipboardContent.GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clpbrdData, TextDataFormat.UnicodeText)
                        .Range("A2:" & ConvertToLetter(Dgv_TrailBalance.ColumnCount) & CStr(Dgv_TrailBalance.RowCount + 1), misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With
                    ' Only the wrapper held in xlWorkSheet is released. The lines that follow
                    ' reach the sheet again through Globals.
                    Call releaseObject1(xlWorkSheet)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' With row 2 selected, FreezePanes keeps row 1 visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' After autofit, any column wider than 80 is capped at 80. Each column is
                    ' selected because its width is read and set through Selection.
                    For iic As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iic + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iic + 1).select
                    Next
                    ''''''''''''''''Formatting With Comma style''''''''''''''''Formatting With Comma style''''''''''''''''
                    Try
                        ' Selecting B2:I2 and widening it to whole columns right-aligns all amount
                        ' columns. This overrides the left alignment given to UsedRange above.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:I2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    ''''''''''''''''''''''''''''''''''''''''''''''' For Handling AutoFilters
                    Try
                        ' AutoFilter on A1 adds filter drop-downs across the contiguous header and
                        ' data block.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception
                    End Try
                    Try
                        ' These helpers share one Try, so a failure in one skips the ones after
                        ' it.
                        Call HttpReplace()
                        Call HormoniseColName()
                        Call HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    ' Called outside any inner Try, so a failure here falls to the export Catch
                    ' below.
                    Call FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            ' Reached after both export success and failure, and after a parse failure. The
            ' progress bar and screen updating are reset again on the way out.
            Me.Close()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True

        End If
    End Sub
    ''' <summary>
    ''' Runs the same parse and export as Load_Records for the request held in gReSecFld, so
    ''' gReSecFld must be filled first, for example by Load_Records. Unlike Load_Records, it always
    ''' uses the sheet base "TrialBalance_OpTr" and writes no activity log. It also applies no
    ''' AutoFilter, skips FreezeHeaderRow, and closes the form only when no rows were found.
    ''' </summary>
    Public Sub TB_Load_Grp_Led()
        Dgv_TrailBalance.Rows.Clear()
        Dim pReponse As String = Nothing
        RequestXML = Nothing
        Try
            STartProgressBar()

            Try
                ' Replays the stored request unchanged. Its TransType-specific content decides
                ' whether group or ledger rows come back.
                RequestXML = gReSecFld
            Catch ex As Exception
            End Try
            pReponse = Nothing
            pReponse = Response_TallyRequest()
            Try
                pReponse = pReponse.Replace("?", "")
            Catch ex As Exception
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Call HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Call HttpReplace()
        Catch ex As Exception
        End Try
        ' The same rule applies as in Load_Records: Nothing and "" both end here without a
        ' message.
        If pReponse = Nothing Or pReponse = Nothing Then
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        Else
            Try
                pReponse = pReponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim xmlDoc As New XmlDocument
                Dim strData As String = pReponse
                xmlDoc.Load(New IO.StringReader(strData))
                Dim Master_Node As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim D_Name As String = ""
                Dim Closing_Debit As String = ""
                Dim Closing_Credit As String = ""
                ' Pairs DSPACCNAME with DSPACCINFO by position, exactly as in Load_Records.
                For Each xmlEN As XmlNode In Master_Node
                    Dim Accout_Cnt As Integer = 0

                    Dim Performance_Achievment As XmlNodeList = xmlEN.SelectNodes("DSPACCNAME")
                    For Each xmlNodPA As XmlNode In Performance_Achievment
                        D_Name = ""
                        Try
                            D_Name = xmlNodPA.SelectSingleNode("DSPDISPNAME").InnerText
                        Catch ex As Exception
                        End Try
                        Dim DSPACCINFO_Cnt As Integer = 0
                        Try
                            Dim DSPACCINFO As XmlNodeList = xmlEN.SelectNodes("DSPACCINFO")
                            For Each xmlNodPa2 As XmlNode In DSPACCINFO
                                If Accout_Cnt = DSPACCINFO_Cnt Then
                                    Dim Debit_Opening As String = Nothing
                                    Dim Credit_Opening As String = Nothing
                                    Dim Trans_Debit As String = Nothing
                                    Dim Trans_Debit_Perc As String = Nothing
                                    Dim Trans_Credit As String = Nothing
                                    Dim Trans_Credit_Perc As String = Nothing
                                    Try
                                        Debit_Opening = xmlNodPa2.SelectSingleNode("DSPOPAMT/DSPOPAMTA").InnerText


                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Debit = xmlNodPa2.SelectSingleNode("DSPDRAMT/DSPDRAMTA").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Debit_Perc = xmlNodPa2.SelectSingleNode("DSPDRAMT/DSPPERC").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Credit = xmlNodPa2.SelectSingleNode("DSPCRAMT/DSPCRAMTA").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Trans_Credit_Perc = xmlNodPa2.SelectSingleNode("DSPCRAMT/DSPPERC").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Try
                                        Credit_Opening = xmlNodPa2.SelectSingleNode("DSPCLAMT/DSPCLAMTA").InnerText

                                    Catch ex As Exception
                                    End Try
                                    Dgv_TrailBalance.Rows.Add()
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(0).Value = D_Name

                                    ' Same sign rules: negative opening goes to cell 1, negative
                                    ' closing to cell 7, each with its minus removed.
                                    If Debit_Opening IsNot Nothing AndAlso Debit_Opening.Contains("-") Then

                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(1).Value = Debit_Opening.Replace("-", "")
                                    Else
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(2).Value = Debit_Opening
                                    End If
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(3).Value = Trans_Debit.Replace("-", "")
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(4).Value = Trans_Debit_Perc
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(5).Value = Trans_Credit
                                    Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(6).Value = Trans_Credit_Perc
                                    If Credit_Opening.Contains("-") Then
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(7).Value = Credit_Opening.Replace("-", "")
                                    Else
                                        Dgv_TrailBalance.Rows(Dgv_TrailBalance.RowCount - 1).Cells(8).Value = Credit_Opening
                                    End If
                                End If
                                DSPACCINFO_Cnt = DSPACCINFO_Cnt + 1
                            Next


                        Catch ex As Exception
                        End Try
                        Accout_Cnt = Accout_Cnt + 1

                    Next


                Next
                For bje As Integer = 1 To Dgv_TrailBalance.Columns.Count - 1
                    Dgv_TrailBalance.Columns(bje).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Next
                ' A fixed name that does not depend on TransType or on the replayed request.
                GFName = "TrialBalance_OpTr"
                ' This is the only path in this method that closes the form.
                If Dgv_TrailBalance.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Me.Close()
                    Exit Sub
                End If
                Try
                    Dim xlWorkSheet1 As Object
                    Dim xlWorkSheet As Object
                    Dim misValue As Object

                    ' Same choice as in Load_Records: a saved active workbook gets a new workbook,
                    ' an unsaved one gets the new sheet.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("\") Or Globals.ThisAddIn.Application.ActiveWorkbook.FullName.Contains("/") Then
                        Globals.ThisAddIn.Application.Workbooks.Add()
                    Else

                    End If
                    xlWorkSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim xlSht As String = GFName
                    Try
                        Dim shtNName As String = ListOfSheetNames(xlSht)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = shtNName
                    Catch ex As Exception

                    End Try
                    Try
                        Call Delimiters()
                    Catch ex As Exception
                    End Try
                    Dim i1 As Int32
                    For i1 = 0 To Dgv_TrailBalance.Columns.Count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i1 + 1) = Dgv_TrailBalance.Columns(i1).HeaderText.ToString
                    Next

                    xlWorkSheet = Globals.ThisAddIn.Application.ActiveSheet
                    misValue = System.Reflection.Missing.Value
                    With xlWorkSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True
                        Dgv_TrailBalance.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        Dgv_TrailBalance.SelectAll()
                        Dim pClipboardContent = Dgv_TrailBalance.GetClipboardContent()
                        Dim clpbrdData = TryCast(pClipboardContent.GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(clpbrdData, TextDataFormat.UnicodeText)
                        ' Same clipboard transfer, with the paste range sized from the grid's
                        ' column and row counts.
                        .Range("A2:" & ConvertToLetter(Dgv_TrailBalance.ColumnCount) & CStr(Dgv_TrailBalance.RowCount + 1), misValue).Select()
                        .Paste()
                        Clipboard.Clear()
                    End With
                    Call releaseObject1(xlWorkSheet)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' Frozen panes here come only from this line; FreezeHeaderRow is not called in
                    ' this method.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    For iic As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iic + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, iic + 1).select
                    Next
                    ''''''''''''''''Formatting With Comma style''''''''''''''''Formatting With Comma style''''''''''''''''
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("B2:I2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception
                    End Try
                    Try
                        ' Same column formats as in Load_Records, relying on the same nine-column
                        ' grid layout.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("H:I").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Call HttpReplace()
                        Call HormoniseColName()
                        Call HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    ' Leaves the cursor on A1. No AutoFilter is applied in this method.
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
            ' Reached on export success, export failure and parse failure alike. The form stays
            ' open.
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub
End Class
