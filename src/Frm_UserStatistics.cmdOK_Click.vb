' Handles the OK button of a Windows form inside an Excel add-in by building an XML export request
' for a "User Statistics" report over the typed date range. GlobalVariable1 sends the request and
' returns the response, which is cleaned, parsed into six parallel lists and shown in DGV_Display.
' The grid is then copied into a newly added worksheet, which is formatted, filtered and frozen at
' the header row. GlobalVariable1 carries the shared state: RequestXML is set before
' Response_TallyRequest is called, and gReSecFld keeps the request text. Excel screen updating and
' alerts stay off for the whole run and are turned back on at every exit.
Imports System.Collections

Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml


Imports System.Text.RegularExpressions
Imports System.Math

Partial Public Class Frm_UserStatistics
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts stay off until the end; each Exit Sub below turns both back
        ' on first, so Excel is never left frozen or silent after an early return.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            GlobalVariable1.STartProgressBar()
            Dim VchOutput As String = Nothing

            Dim Show_User As String = Nothing
            Dim Show_Del_Can As String = Nothing
            ' Cleared so a failure while building the request cannot leave the previous run's XML
            ' in the shared field.
            GlobalVariable1.RequestXML = Nothing
            ' The two check boxes become the literal words "Yes" or "No", which are placed into
            ' the report's SET lines inside the request.
            If Chk_User.Checked = True Then
                Show_User = "Yes"
            Else
                Show_User = "No"
            End If

            If Chk_Can_Del.Checked = True Then
                Show_Del_Can = "Yes"
            Else
                Show_Del_Can = "No"
            End If
            Try
                ' Asks for the report in XML format, with the start and end dates placed as typed
                ' between literal quote marks inside the date elements. For example, a checked
                ' user box and an unchecked cancel/delete box give "SET: AuditUserZeroValueFlag:
                ' Yes" and "SET: AlterBifurcation: No".
                GlobalVariable1.RequestXML = "<ENVELOPE>" _
                                & "<HEADER>" _
                                    & "<VERSION>1</VERSION>" _
                                    & "<TALLYREQUEST>Export</TALLYREQUEST>" _
                                    & "<TYPE>Data</TYPE>" _
                                    & "<ID>User Statistics</ID>" _
                                & "</HEADER>" _
                                & "<BODY>" _
                                & "<DESC>" _
                                        & "<STATICVARIABLES>" _
                                                   & "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" _
                                                        & "<SVFROMDATE TYPE=""Date"">""" & Txt_StartingPeriod.Text & """</SVFROMDATE>" _
                                                        & "<SVTODATE TYPE=""Date"">""" & Txt_EndingPeriod.Text & """</SVTODATE>" _
                                        & "</STATICVARIABLES>" _
                                        & "<TDL>" _
                                           & "<TDLMESSAGE>" _
                                            & "<REPORT NAME=""User Statistics"" ISMODIFY=""Yes"">" _
                                                & "<ADD> SET: AuditUserZeroValueFlag: " & Show_User & "</ADD>" _
                                                & "<ADD> SET: AlterBifurcation: " & Show_Del_Can & "</ADD>" _
                                            & "</REPORT>" _
                                           & "</TDLMESSAGE>" _
                                       & "</TDL>" _
                                    & "</DESC>" _
                                & "</BODY>" _
                            & "</ENVELOPE>"


                Try
                    ' Keeps a copy of the request text in gReSecFld.
                    GlobalVariable1.gReSecFld = GlobalVariable1.RequestXML
                Catch ex As Exception

                End Try
                VchOutput = Nothing
                ' Called with no arguments after RequestXML is set. The response is the only input
                ' for the parsing below.
                VchOutput = GlobalVariable1.Response_TallyRequest()
                Try
                    ' Removes every question mark from the response. If the response is Nothing,
                    ' the exception is swallowed and the Nothing check further down ends the run.
                    VchOutput = VchOutput.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Any error while building or sending the request ends the handler here, with the
                ' progress bar stopped and the Excel flags restored.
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


            ' In VB, comparing a String with = Nothing is true for both Nothing and "", so an
            ' empty response also ends the run quietly without a message.
            If VchOutput = Nothing Then
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim XmlAsText As String = VchOutput

                ' Encoded line breaks and &quot; entities are removed before parsing. For example,
                ' "A&quot;B" becomes "AB".
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim replacement As String = ""
                Dim rgx As New Regex(pattern, RegexOptions.Compiled)

                Dim FormattedText As String = rgx.Replace(XmlAsText, replacement)

                VchOutput = FormattedText
            Catch ex As Exception
            End Try

            Try
                ' Character code 5 is a control character that XML 1.0 does not allow, and
                ' XmlDocument.Load would reject it. Replacing it with a space keeps the text
                ' parseable.
                VchOutput = VchOutput.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try


            Try
                Dim vDBXMLDoc As New XmlDocument()

                Try
                    ' First tries to parse the cleaned response straight from memory.
                    vDBXMLDoc.Load(New StringReader(VchOutput))
                Catch ex As Exception
                    ' If direct parsing fails, GetNewXMLFile is given the response, and the
                    ' document is then loaded from test_Db.XML under pfFolderPath. That same path
                    ' is deleted near the end of this handler.
                    GetNewXMLFile(VchOutput)

                    vDBXMLDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Dim nodeAuditUserListAdd As String = ""
                Dim nod_Aud_UsLi_Add As New ArrayList
                Dim nodeAuditUserTypeAdd As String = ""
                Dim nod_Aud_UsTy_Add As New ArrayList
                Dim nodeAuditUserEntered As String = ""
                Dim nod_Aud_UsEn As New ArrayList
                Dim nodeAuditUserAlteredAdd As String = ""
                Dim nod_Aud_UsAl_Add As New ArrayList
                Dim nodeAuditUserCancelAdd As String = ""
                Dim nod_Aud_UsCa_Add As New ArrayList
                Dim nodeAuditUserDeletedAdd As String = ""
                Dim nod_Aud_UsDe_Add As New ArrayList
                ' "/ENVELOPE" is an absolute path to the root element, so the loop runs at most
                ' once, and not at all if the root has another name.
                Dim nodeENV As XmlNodeList = vDBXMLDoc.DocumentElement.SelectNodes("/ENVELOPE") 'point to Envelope Node 
                For Each node As XmlNode In nodeENV
                    ' The six lists are filled in document order and later read by the same index,
                    ' so item i of each list is taken to belong to the i-th user name. User names
                    ' and types are read under AUDITUSERLIST, while the four "by" values are read
                    ' as direct children of ENVELOPE.
                    Dim nodeUSERLI As XmlNodeList = node.SelectNodes("AUDITUSERLIST/AUDITUSERLISTNAME")
                    For Each aNode As XmlNode In nodeUSERLI
                        Try
                            nodeAuditUserListAdd = aNode.InnerText
                            nod_Aud_UsLi_Add.Add(nodeAuditUserListAdd)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodeUSERTY As XmlNodeList = node.SelectNodes("AUDITUSERLIST/AUDITUSERTYPE")
                    For Each aNode As XmlNode In nodeUSERTY
                        Try
                            nodeAuditUserTypeAdd = aNode.InnerText
                            nod_Aud_UsTy_Add.Add(nodeAuditUserTypeAdd)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodeUSERENTER As XmlNodeList = node.SelectNodes("AUDITUSERENTEREDBY")
                    For Each aNode As XmlNode In nodeUSERENTER
                        Try
                            nodeAuditUserEntered = aNode.InnerText
                            nod_Aud_UsEn.Add(nodeAuditUserEntered)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodeAUDITUSERALTEREDBY As XmlNodeList = node.SelectNodes("AUDITUSERALTEREDBY")
                    For Each aNode As XmlNode In nodeAUDITUSERALTEREDBY
                        Try
                            nodeAuditUserAlteredAdd = aNode.InnerText
                            nod_Aud_UsAl_Add.Add(nodeAuditUserAlteredAdd)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodeUSERCANCELEDBY As XmlNodeList = node.SelectNodes("AUDITUSERCANCELLEDBY")
                    Dim nodeAuditUserCancelled As String = Nothing
                    Dim nod_Aud_UsCa_Add_aray As New ArrayList
                    For Each aNode As XmlNode In nodeUSERCANCELEDBY
                        Try
                            nodeAuditUserCancelAdd = aNode.InnerText
                            nod_Aud_UsCa_Add.Add(nodeAuditUserCancelAdd)
                        Catch ex As Exception

                        End Try

                    Next

                    Dim nodeUSERDELETEDBY As XmlNodeList = node.SelectNodes("AUDITUSERDELETEDBY")
                    Dim nodeAuditUserDeleted As String = Nothing
                    Dim nod_Aud_UsDe_Add_aray As New ArrayList
                    For Each aNode As XmlNode In nodeUSERDELETEDBY
                        Try
                            nodeAuditUserDeletedAdd = aNode.InnerText
                            nod_Aud_UsDe_Add.Add(nodeAuditUserDeletedAdd)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodeAuditUserList_Grid As String = Nothing
                    Dim nodeAuditUserListName_Grid As String = Nothing

                    ' The row count comes from the user-name list alone. If another list is
                    ' shorter, reading past its end throws, the exception is swallowed and that
                    ' cell stays empty. For example, with 3 names and 2 entered-by values, row 3
                    ' gets no value in column 2.
                    For i As Integer = 0 To nodeUSERLI.Count - 1

                        DGV_Display.Rows.Add()

                        Try
                            ' Cells 0 to 5 receive name, type, entered-by, altered-by,
                            ' cancelled-by and deleted-by. Cells 4 and 5 later land in worksheet
                            ' columns E and F.
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = nod_Aud_UsLi_Add(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = nod_Aud_UsTy_Add(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = nod_Aud_UsEn(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = nod_Aud_UsAl_Add(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = nod_Aud_UsCa_Add(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = nod_Aud_UsDe_Add(i)
                        Catch ex As Exception

                        End Try

                    Next
                Next
            Catch ex As Exception
                ' A parse failure shows the exception text and leaves without touching the
                ' workbook.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            GFName = "User_Statistics"

            Try
                ' When the rerun status is "Yes", Exit Try skips the whole logging block.
                If TCAAT_Rerun_Status = "Yes" Then
                    Exit Try
                Else


                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try
                    ' The logging fields are assigned before TCAAT_AddTo_Table(1) is called. Each
                    ' workbook and sheet lookup has its own Try, so a missing active workbook
                    ' leaves that field as it was without skipping the call.
                    ALgReActualFuncName = GFName
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try

                    ALgReintFld = "User"

                    ' Runs before the empty-grid check below, so a run that finds no records still
                    ' reaches this call.
                    TCAAT_AddTo_Table(1)
                End If
            Catch ex As Exception

            End Try

            ' Checked only after logging. An empty grid ends the run before any worksheet is
            ' added.
            If DGV_Display.RowCount = 0 Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Dim objSheet1 As Object
            Dim WrkShtName As String
            ' Worksheets.Add makes the new sheet active, so every later ActiveSheet reference
            ' points at this new sheet, placed right after the sheet that was active.
            objSheet1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add([after]:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            WrkShtName = GlobalVariable1.GFName
            Try
                ' The sheet becomes "Vch_" plus the name that ListOfSheetNames returns for GFName.
                ' If the lookup or the rename fails, Excel's default sheet name stays.
                Dim TallyTableName As String = GlobalVariable1.ListOfSheetNames(WrkShtName)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & TallyTableName
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 gets the grid's header texts, which is why the data is pasted from row 2 and
            ' headers are left out of the clipboard copy.
            For colIndex As Int32 = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colIndex + 1) = DGV_Display.Columns(colIndex).HeaderText.ToString()
            Next

            Dim ConvertDTGToExport As Object = Globals.ThisAddIn.Application.ActiveSheet
            ConvertDTGToExport.Range("A1").EntireRow.Font.Bold = True
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

            DGV_Display.SelectAll()

            ' With headers excluded, the selected grid is read as Unicode tab-separated text and
            ' put on the system clipboard. This replaces whatever the user had copied.
            Dim str As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)

            System.Windows.Forms.Clipboard.SetText(str, TextDataFormat.UnicodeText)

            ' The target range spans from A2 to row RowCount + 1 of the column that
            ' ConvertToLetter returns for ColumnCount. For example, 10 grid rows end in row 11.
            ConvertDTGToExport.Range("A2:" & GlobalVariable1.ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1).Select()
            ConvertDTGToExport.Paste()
            ' Cleared right after pasting, so the grid text does not stay on the clipboard.
            System.Windows.Forms.Clipboard.Clear()

            releaseObject1(ConvertDTGToExport)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' The column index is i + 1 because the used range starts at A1, where the first
            ' header was written. Any column autofitted wider than 80 is capped at 80 with
            ' wrapping turned on, so long text grows down instead of across.
            For i As Integer = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
            Next

            Try
                ' Column F is deleted before E, because deleting E first would shift F left into E
                ' and the second delete would remove the wrong data. This leaves out the
                ' cancelled-by and deleted-by columns when the cancel/delete box is unchecked.
                If Chk_Can_Del.Checked = True Then

                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Delete()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Delete()
                End If
            Catch ex As Exception

            End Try

            Try
                ' Whole columns C to F are right-aligned. These hold the entered, altered,
                ' cancelled and deleted values, and after the deletion above only C and D remain.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            ' The progress bar stops before the finishing steps, which are each allowed to fail on
            ' their own.
            GlobalVariable1.EndProgressBar()
            Try
                ' Removes the fallback file whether or not parsing needed it, so a stale copy
                ' cannot be loaded by a later run.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()


                ' AutoFilter is applied to the block that starts at A1, which puts filter buttons
                ' on the header row.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
            Catch ex As Exception

            End Try

            Try

                GlobalVariable1.HormoniseColName()
                GlobalVariable1.HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            GlobalVariable1.FreezeHeaderRow()

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            ' Closing the form does not end this Sub, so the two Excel flags below are still
            ' restored.
            Close()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

            ' A failure anywhere else in the handler shows the exception text and restores the
            ' progress bar and the Excel flags.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndProgressBar()
        End Try
    End Sub

End Class
