' Loads the names of ledgers that have any debit or credit activity into Chk_SelectLedger1, and
' fills a sheet of ledger names with each one's parent, primary group and closing balance.
' LoadValidLedger1 sends an XML trial-balance export request, cleans the reply text, parses it and
' adds each ledger's display name to the list. DisplayListOfLedgers groups the active sheet's Name
' column through FrmNavigate and works on whatever sheet is active after the export. It then looks
' up every name in the sheet named by Deleted_ShtName1, whose rows 2 to LedgersCnt must hold name,
' parent, group and balance in columns A to D. Both methods rely on shared state such as
' RequestXML, cDs and the progress bar.
#Region "Imports"
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports System.Data
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Data.Odbc
Imports System.Data.DataTable
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices

#End Region

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checked list of ledger display names, rebuilt from scratch on each call to LoadValidLedger1.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger1 As System.Windows.Forms.CheckedListBox

#Region "GlobalShitName" 'Common Sub to Call LoadValidLedger1

    ''' <summary>
    ''' Requests the ledger-wise trial balance and fills Chk_SelectLedger1 with one entry per
    ''' DSPACCNAME element in the reply, in reply order. A connection error shows a message and
    ''' leaves the list empty. A parse error keeps any names already added.
    ''' </summary>
    Public Sub LoadValidLedger1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The list is cleared first, so a failed request still leaves no stale names from an
        ' earlier call.
        Chk_SelectLedger1.Items.Clear()
        Dim sResponse As String = Nothing
        GlobalVariable1.RequestXML = Nothing
        Try


            ' The request asks for the Trial Balance report in XML, exploded and ledger-wise,
            ' fetching TBalDebits and TBalCredits. Its filter ABC keeps only ledgers whose credits
            ' or debits are above zero, so ledgers with no activity never reach the list.
            RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Trial Balance</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><DSPShowOpening>No</DSPShowOpening><DSPShowClosing>No</DSPShowClosing><DSPShowTrans>Yes</DSPShowTrans><DSPShowNett>No</DSPShowNett><DSPShowPerc>No</DSPShowPerc><DSPShowAllAccounts>No</DSPShowAllAccounts></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Trial Balance"" ISMODIFY=""Yes""><ADD>SET: ExplodeFlag :""Yes""</ADD><ADD>SET: IsLedgerWise :""Yes""</ADD><LOCAL>Collection:Default:Add:Fetch:TBalDebits,TBalCredits</LOCAL><LOCAL>Collection:Default:Add:Filter:ABC</LOCAL></REPORT><SYSTEM TYPE=""Formulae"" NAME=""ABC"" ISMODIFY=""No"" ISFIXED=""No"" ISINTERNAL=""No"">$TBalCredits>0 OR $TBalDebits >0</SYSTEM></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
            sResponse = Nothing
            ' The request text is set just before this call. Any exception it raises is handled by
            ' the outer Catch, which ends the progress bar and exits.
            sResponse = Response_TallyRequest()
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


        ' In Visual Basic an empty string also equals Nothing here, so an empty reply ends the
        ' progress bar without parsing.
        If sResponse = Nothing Then
            EndProgressBar()
        Else
            Try
                ' The combined CR LF entity is removed before the single ones; in the opposite
                ' order the pair would already be broken apart.
                sResponse = sResponse.Replace("&#13;&#10;", "") 'To Remove Invalid Characters in the imported responseXML
            Catch ex As Exception

            End Try
            Try
                sResponse = sResponse.Replace("&#10;", "")   'To Remove Invalid Characters in the imported responseXML 
            Catch ex As Exception

            End Try
            Try
                sResponse = sResponse.Replace("&#13;", "")   'To Remove Invalid Characters in the imported responseXML 
            Catch ex As Exception

            End Try
            Try
                ' Chr(5) is a control character that XML does not allow, so it is swapped for a
                ' space before parsing.
                sResponse = sResponse.Replace(Chr(5), " ")   'To Remove Invalid Characters in the imported responseXML 
            Catch ex As Exception

            End Try
            Try


                Dim XMLDOC As New XmlDocument

                Try
                    XMLDOC.Load(New StringReader(sResponse))
                Catch ex As Exception
                    ' If the text will not parse, GetNewXMLFile is given the reply, and the
                    ' document is read from a fixed file under pfFolderPath instead.
                    GetNewXMLFile(sResponse)
                    XMLDOC.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                Dim nodes As XmlNodeList = XMLDOC.DocumentElement.SelectNodes("/ENVELOPE")
                Dim DSPDISPNAME As String

                For Each node As XmlNode In nodes

                    Dim nodes1 As XmlNodeList = node.SelectNodes("DSPACCNAME")
                    For Each Node1 As XmlNode In nodes1


                        ' A DSPACCNAME without a DSPDISPNAME child throws here. The outer Catch
                        ' shows the message and stops adding names.
                        DSPDISPNAME = Node1.SelectSingleNode("DSPDISPNAME").InnerText

                        Chk_SelectLedger1.Items.Add(DSPDISPNAME)

                    Next

                Next
            Catch Ex As Exception
                MessageBox.Show("Error in reading Ledgers: " & Ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Builds the ledger detail sheet from the active sheet's Name column. It stops early when cell
    ''' A1 reads "No Records Found" or when the grouped query returns no rows.
    ''' </summary>
    Private Sub DisplayListOfLedgers()
        Try


            ' Reading A1 may fail, for example when it is empty or holds an error. The failure is
            ' ignored and processing continues.
            Dim LineName As String = Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value
            If LineName = "No Records Found" Then
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Call STartProgressBar()

            Dim ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            ' The sheet name followed by $ is how a worksheet is addressed as a table in an Excel
            ' data query. Grouping by Name gives one row per distinct name.
            gREQryStr = "Select [Name] From [" & ActiveSheetName & "$] Group By [Name]"
            Dim xSheetName As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            With New FrmNavigate
                If FrmResultsEarlyBinding() Then

                    ' No distinct names means there is nothing to export, so the progress bar is
                    ' closed before leaving.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        Call EndProgressBar()
                        Exit Sub
                    End If

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    .LoadClassify()
                    .ExportToExcel()

                    xSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                End If
            End With

            Dim ShtName As String = ActualShtName
            Try
                SheetFileName = ListOfSheetNames(ShtName)
                ' Renaming fails on a duplicate or invalid sheet name. The error is swallowed and
                ' the old name kept.
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Add_Filter()
            Dim LastRow As Integer
            ' The row count of the used range sets the bottom of the fill. For example, a header
            ' plus 40 names gives 41, so the fill range is B2:D41.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
                Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ClosingBalance"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                ' In R1C1 form, RC[-1] from column B is column A on the same row. The lookup
                ' returns column 2 of the block A2:D{LedgersCnt} on Deleted_ShtName1, using exact
                ' match. With LedgersCnt = 50 the block is A2:D50.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"


                Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

                Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,4,0)"


                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D2").Select()
                Try
                    ' An AutoFill failure is ignored, which leaves only row 2 holding formulas.
                    Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D" & LastRow))
                Catch ex As Exception

                End Try


                ' Pasting values over the formulas makes the results independent of the lookup
                ' sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:D" & LastRow).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                False, Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Name"

                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("B:D").Select()
                    ' Names with no exact match in the lookup sheet show #N/A. Those cells are
                    ' blanked in columns B to D.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                                           MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            Catch ex As Exception
                MessageBox.Show("Error in filling Ledger details: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
            ' Any other failure closes the progress bar without a message.
            Call EndProgressBar()
        End Try

    End Sub
#End Region

End Class
