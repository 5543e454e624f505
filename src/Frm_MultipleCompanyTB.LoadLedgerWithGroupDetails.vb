' Builds one Excel trial-balance worksheet for each company ticked in Clb_ListOfCompanies, and
' then runs the workbook-wide finishing steps. For each company the method puts an XML export
' request in the RequestXML field and calls Response_TallyRequest, which takes no arguments. It
' cleans and parses the reply into parallel lists joined by position, and fills DGV_Display from
' them. The grid is then copied through the clipboard onto a new sheet, formatted, and stripped of
' the columns whose checkboxes are clear. DGV_Display and the clipboard are reused for every
' company, so each company must finish before the next one starts. After the loop the workbook is
' saved, and the append, consolidate, blank-sheet cleanup and index steps run before the form
' closes.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports System.Data.OleDb
Imports System.Management
Imports Microsoft.Office.Interop.Excel
Imports System.Data.DataTable

Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects Excel to have an active workbook and sheet, because each new sheet is inserted after
    ''' the active one. Also expects DGV_Display to already hold at least 11 columns, since cells 0
    ''' to 10 are written. An error reaching the server or parsing a reply ends the whole run with a
    ''' message and leaves the form open.
    ''' </summary>
    Protected Sub LoadLedgerWithGroupDetails()
        ' Screen updating and alerts are turned off for the whole run, so that column deletions
        ' and sheet deletions neither redraw nor prompt. They stay off when the form closes.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim rowNdx As Integer
        Dim RowCount As Integer
        Dim ListOfCompanies As New ArrayList
        ' Collects only the ticked names, in list order. That order later supplies the numeric
        ' suffix used when a sheet rename has to be retried.
        For rowNdx = 0 To Clb_ListOfCompanies.Items.Count - 1
            If Clb_ListOfCompanies.GetItemChecked(rowNdx) = True Then
                ListOfCompanies.Add(Clb_ListOfCompanies.Items(rowNdx).ToString)
            End If
        Next

        ' RowCount is the last index, not a count. With nothing ticked it is -1, so the company
        ' loop is skipped, but the save and the finishing steps after it still run.
        RowCount = ListOfCompanies.Count - 1

        Dim i As Integer
        Dim SelectedCompany As String
        For i = 0 To RowCount
            SelectedCompany = Nothing
            SelectedCompany = ListOfCompanies(i).ToString
            ' Clears the previous company's rows so they are not written onto this company's
            ' sheet.
            DGV_Display.Rows.Clear()
            Dim XMLResonse As String = Nothing
            ' RequestXML is a field, not a local. It is set here before Response_TallyRequest is
            ' called with no arguments.
            RequestXML = Nothing
            Try
                StartMTBMsg1()

                ' Asks for a trial-balance data export over the chosen period, in day/month/year
                ' form without zero padding and wrapped in double quotes. The inline definitions
                ' add two fields to ledger lines only, tagged Parent and PrimaryGroup, and set the
                ' report to list ledgers. SecurityElement.Escape turns XML-special characters in
                ' the company name into entities, so "A & B" is sent as "A &amp; B".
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
                         "<SVFROMDATE TYPE=""Date"">""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</SVFROMDATE>" & _
                         "<SVTODATE TYPE=""Date"">""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</SVTODATE>" & _
                         "<SVCURRENTCOMPANY>" & System.Security.SecurityElement.Escape(Trim(SelectedCompany)) & "</SVCURRENTCOMPANY>" & _
                         "<DSPShowOpening>Yes</DSPShowOpening>" & _
                         "<DSPShowClosing>Yes</DSPShowClosing>" & _
                         "<DSPShowTrans>Yes</DSPShowTrans>" & _
                         "<DSPShowNett>No</DSPShowNett>" & _
                         "<DSPShowPerc>Yes</DSPShowPerc>" & _
                         "<DSPShowAllAccounts>No</DSPShowAllAccounts>" & _
                         "</STATICVARIABLES>" & _
                         "<TDL>" & _
                         "<TDLMESSAGE>" & _
                         "<LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                         "<OPTIONS>Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS>" & _
                         "</LINE>" & _
                         "<LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                         "<ADD>Field:At Beginning:TypEField</ADD>" & _
                         "</LINE>" & _
                         "<FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                         "<USE>Name Field</USE>" & _
                         "<SET>$Parent:Ledger:#DSPDispName</SET>" & _
                         "<XMLTAG>Parent</XMLTAG>" & _
                         "</FIELD>" & _
                         "<LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                         "<OPTIONS>Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName</OPTIONS>" & _
                         "</LINE>" & _
                         "<LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                         "<ADD>Field:At Beginning:TypFField</ADD>" & _
                         "</LINE>" & _
                         "<FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                         "<USE>Name Field</USE>" & _
                         "<SET>$_PrimaryGroup:Ledger:#DSPDispName</SET>" & _
                         "<XMLTAG>PrimaryGroup</XMLTAG>" & _
                         "</FIELD>" & _
                         "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & _
                         "<ADD>SET: IsLedgerWise :""Yes""</ADD>" & _
                         "</REPORT>" & _
                         "</TDLMESSAGE>" & _
                         "</TDL>" & _
                         "</DESC>" & _
                         "</BODY>" & _
                         "</ENVELOPE>"

                XMLResonse = Nothing

                ' The reply comes back as one string. Every "?" in it is then removed. If the
                ' reply is Nothing, the Replace throws, the error is swallowed, and the reply
                ' stays Nothing.
                XMLResonse = Response_TallyRequest()
                Try
                    XMLResonse = XMLResonse.Replace("?", "")
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed request stops the whole run here, not just this company. Companies
                ' after it are never processed, and the post-loop save, consolidate and index
                ' steps do not run.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try


            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Try
                Dim input As String = XMLResonse
                Dim pattern As String = "<ENVELOPE>"
                Dim regexg As Regex = New Regex(pattern, RegexOptions.Compiled)
                ' Inserts one empty PRIMARYGROUP and one empty PARENT element directly after the
                ' opening ENVELOPE tag. Those empty nodes become element 0 of the parent and
                ' primary-group lists, which is why the grid reads those two lists at ldgNdx + 1
                ' while the name list is read at ldgNdx.
                Dim result As String = regexg.Replace(input, "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>")
                XMLResonse = result
            Catch ex As Exception

            End Try

            ' A null or empty response skips this company without a message, and the run moves
            ' on. This includes a null that made the earlier Replace or regex step throw. In
            ' Visual Basic an empty string compares equal to vbNullString.
            If XMLResonse = vbNullString Then
                EndProgressBar()
                Continue For
            End If

            Try
                Dim input As String = XMLResonse
                ' Removes encoded CR/LF and &quot; entities before parsing. Line breaks inside
                ' values disappear and double quotes in names are dropped.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim regexg As Regex = New Regex(pattern, RegexOptions.Compiled)
                Dim result As String = regexg.Replace(input, "")
                XMLResonse = result
            Catch ex As Exception

            End Try

            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it would make
                ' XmlDocument.Load throw. It is turned into a space instead.
                XMLResonse = XMLResonse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xmldoc As XmlDocument = New XmlDocument()

                Try
                    ' If the cleaned string does not parse, GetNewXMLFile is handed the same text
                    ' and the document is reloaded from a fixed file under pfFolderPath. That file
                    ' is deleted near the end of each company's pass. If the second load also
                    ' fails, the outer Catch ends the run.
                    xmldoc.Load(New StringReader(XMLResonse))
                Catch ex As Exception
                    GetNewXMLFile(XMLResonse)
                    xmldoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")

                End Try

                ' Each list holds one column's values, gathered separately by XPath, and row N of
                ' the grid takes element N of each list. A ledger missing a node in one list
                ' shifts every later ledger's value in that column up by one.
                Dim LdgPriGrp As ArrayList = New ArrayList
                Dim LdgPri As String = Nothing

                Dim LdgParGrp As ArrayList = New ArrayList
                Dim LdgPar As String = Nothing


                Dim LdgPriGrp_s As ArrayList = New ArrayList
                Dim LdgPri_s As String = Nothing

                Dim LdgOpBals As ArrayList = New ArrayList
                Dim LdgOpBal As String = Nothing

                Dim LdgDrs As ArrayList = New ArrayList
                Dim LdgDr As String = Nothing

                Dim LdgDrPercs As ArrayList = New ArrayList
                Dim LdgDrPerc As String = Nothing

                Dim LdgCrs As ArrayList = New ArrayList
                Dim LdgCr As String = Nothing

                Dim LdgCrPercs As ArrayList = New ArrayList
                Dim LdgCrPerc As String = Nothing

                Dim LdgClBals As ArrayList = New ArrayList
                Dim LdgClBal As String = Nothing

                Dim NodeList_Envlope As XmlNodeList
                ' Absolute path, so this matches only when the root element is ENVELOPE. Any other
                ' root gives an empty list, no rows are added, and the company is then reported as
                ' having no records.
                NodeList_Envlope = xmldoc.DocumentElement.SelectNodes("/ENVELOPE")
                '--------------------------------------------------------------------------------------------


                'Only For Names
                For Each Nd_Envlope As XmlNode In NodeList_Envlope
                    '------------------------------DSPACCNAME/DSPDISPNAME--------------------------------------
                    Dim nl_Lgr_Name As XmlNodeList
                    ' The names found here set the number of grid rows. Every other list is read
                    ' against this count.
                    nl_Lgr_Name = Nd_Envlope.SelectNodes("DSPACCNAME/DSPDISPNAME")


                    '---Loop Through Each Ledger----

                    For Each Lgr_Nd As XmlNode In nl_Lgr_Name
                        Try
                            LdgPri = Lgr_Nd.InnerText
                            LdgPriGrp.Add(LdgPri)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim voucherNum As Integer = 0
                    Dim oldVoucherNum As Integer = 0

                    '---------------------------------------------------------------------------

                    '------------------------------PARENT--------------------------------------
                    Dim nl_par As XmlNodeList
                    nl_par = Nd_Envlope.SelectNodes("PARENT")

                    '---Loop Through Each Ledger----

                    For Each prin_Nd As XmlNode In nl_par
                        Try
                            LdgPar = prin_Nd.InnerText
                            LdgParGrp.Add(LdgPar)
                        Catch ex As Exception
                        End Try
                    Next

                    '---------------------------------------------------------------------------
                    '------------------------------PRIMARY--------------------------------------
                    Dim nl_pri As XmlNodeList
                    nl_pri = Nd_Envlope.SelectNodes("PRIMARYGROUP")

                    '---Loop Through Each Ledger----

                    For Each prin_Nd As XmlNode In nl_pri
                        Try
                            LdgPri_s = prin_Nd.InnerText
                            LdgPriGrp_s.Add(LdgPri_s)
                        Catch ex As Exception
                        End Try
                    Next

                    '------------------------------OPBals--------------------------------------
                    Dim nl_Op As XmlNodeList
                    ' Opening amounts keep their sign at this stage. The sign is used later to
                    ' choose between two grid columns.
                    nl_Op = Nd_Envlope.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                    '---Loop Through Each Ledger----

                    For Each Op_Nd As XmlNode In nl_Op
                        Try
                            LdgOpBal = Op_Nd.InnerText
                            LdgOpBals.Add(LdgOpBal)
                        Catch ex As Exception
                        End Try
                    Next

                    '---------------------------------------------------------------------------

                    '------------------------------DRs--------------------------------------
                    Dim nl_DrAmts As XmlNodeList
                    nl_DrAmts = Nd_Envlope.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")

                    '---Loop Through Each Ledger----
                    For Each Dr_Nd_Amt As XmlNode In nl_DrAmts
                        Try
                            LdgDr = Dr_Nd_Amt.InnerText
                            ' Debit amounts are stored without their minus sign, so this column
                            ' holds only the size of the amount.
                            LdgDr = LdgDr.Replace("-", "")
                            LdgDrs.Add(LdgDr)
                        Catch ex As Exception
                        End Try
                    Next

                    '---------------------------------------------------------------------------

                    '------------------------------DR Distribution Percs--------------------------------------
                    Dim nl_DrPercs As XmlNodeList
                    ' Debit and credit percentages are read from the DSPPERC children of their own
                    ' amount elements and kept as raw text.
                    nl_DrPercs = Nd_Envlope.SelectNodes("DSPACCINFO/DSPDRAMT/DSPPERC")
                    '---Loop Through Each Ledger----
                    For Each dr_Nd_Perc As XmlNode In nl_DrPercs
                        Try
                            LdgDrPerc = dr_Nd_Perc.InnerText
                            LdgDrPercs.Add(LdgDrPerc)
                        Catch ex As Exception
                        End Try
                    Next

                    '---------------------------------------------------------------------------
                    '------------------------------CRs--------------------------------------
                    Dim nl_Crs As XmlNodeList
                    nl_Crs = Nd_Envlope.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                    '---Loop Through Each Ledger----
                    For Each Cr_Nd As XmlNode In nl_Crs
                        Try
                            LdgCr = Cr_Nd.InnerText
                            ' The minus sign is stripped from credit amounts too, matching the
                            ' debit handling.
                            LdgCr = LdgCr.Replace("-", "")
                            LdgCrs.Add(LdgCr)
                        Catch ex As Exception
                        End Try
                    Next

                    '---------------------------------------------------------------------------

                    '------------------------------CR Distribution Percs--------------------------------------
                    Dim nl_CrPercs As XmlNodeList
                    nl_CrPercs = Nd_Envlope.SelectNodes("DSPACCINFO/DSPCRAMT/DSPPERC")
                    '---Loop Through Each Ledger----
                    For Each Cr_Nd_Perc As XmlNode In nl_CrPercs
                        Try
                            LdgCrPerc = Cr_Nd_Perc.InnerText
                            LdgCrPercs.Add(LdgCrPerc)
                        Catch ex As Exception
                        End Try
                    Next

                    '------------------------------Closing Bal--------------------------------------
                    Dim nl_cls As XmlNodeList
                    ' Closing amounts keep their sign for the split below. An empty closing amount
                    ' also decides whether the whole row is kept.
                    nl_cls = Nd_Envlope.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")

                    '---Loop Through Each Ledger----

                    For Each cls_Nd As XmlNode In nl_cls
                        Try
                            LdgClBal = cls_Nd.InnerText
                            LdgClBals.Add(LdgClBal)
                        Catch ex As Exception
                        End Try
                    Next

                    '--------------------- START OF CLOSING BAL LOOP LOOP THROUGH LDGS TO DISPLAY ITS DETAILS-- ------------------------------------------
                    For ldgNdx As Integer = 0 To nl_Lgr_Name.Count - 1

                        'IMP
                        DGV_Display.Rows.Add()
                        ' Each cell is set in its own Try. An index past the end of a shorter list
                        ' leaves just that cell empty and does not lose the row.
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = LdgPriGrp(ldgNdx)

                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LdgParGrp(ldgNdx + 1)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = LdgPriGrp_s(ldgNdx + 1)


                        Catch ex As Exception
                        End Try
                        Try
                            ' The sign picks the column. For example, "-1,000.00" goes into cell 3
                            ' as "1,000.00", while "500.00" goes into cell 4 unchanged.
                            If LdgOpBals(ldgNdx).Contains("-") Then
                                Dim _LdgOpBal As String = Nothing
                                _LdgOpBal = LdgOpBals(ldgNdx)
                                _LdgOpBal = _LdgOpBal.Replace("-", "")
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = _LdgOpBal
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = LdgOpBals(ldgNdx)
                            End If

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = LdgDrs(ldgNdx)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = LdgDrPercs(ldgNdx)

                        Catch ex As Exception

                        End Try


                        Try

                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = LdgCrs(ldgNdx)


                        Catch ex As Exception

                        End Try

                        Try

                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = LdgCrPercs(ldgNdx)


                        Catch ex As Exception

                        End Try
                        Try
                            ' An empty closing amount compares equal to Nothing in Visual Basic,
                            ' so such a row is blanked in every cell, including the name. Rows
                            ' with a blank column A are later deleted from the sheet, which
                            ' removes these rows from the output.
                            If LdgClBals(ldgNdx) = Nothing Then
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = ""
                            ElseIf LdgClBals(ldgNdx).Contains("-") Then
                                Dim _LdgClBal As String = Nothing
                                _LdgClBal = LdgClBals(ldgNdx)
                                _LdgClBal = _LdgClBal.Replace("-", "")
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = _LdgClBal
                            Else
                                DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = LdgClBals(ldgNdx)
                            End If

                        Catch ex As Exception

                        End Try

                    Next
                Next
            Catch ex As Exception
                ' A failure anywhere in parsing or grid filling ends the whole run with the error
                ' text, not just this company.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Dim _DGV_Rows As Integer = DGV_Display.Rows.Count - 1
                Dim dgvRowNdx As Integer
                For dgvRowNdx = 0 To _DGV_Rows
                    ' Cleans cells 4 and 5 down to digits and dots. For example, "1,250.00 Dr"
                    ' becomes "1250.00". Cells 3, 9 and 10 keep any thousands separators they
                    ' arrived with.
                    If DGV_Display.Rows(dgvRowNdx).Cells(4).Value IsNot Nothing Then
                        DGV_Display.Rows(dgvRowNdx).Cells(4).Value = DGV_Display.Rows(dgvRowNdx).Cells(4).Value.ToString().Replace("-", "")
                        Dim DR_OpBalColVal As String = DGV_Display.Rows(dgvRowNdx).Cells(4).Value
                        ' Reads as (value = Nothing) = False, so an empty string skips the
                        ' character filter. The For Each walks the string as it was when the loop
                        ' began, even though the variable is reassigned inside it.
                        If DR_OpBalColVal = Nothing = False Then
                            For Each ch As Char In DR_OpBalColVal
                                Select Case ch
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        DR_OpBalColVal = DR_OpBalColVal.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(dgvRowNdx).Cells(4).Value = DR_OpBalColVal
                    End If
                    If DGV_Display.Rows(dgvRowNdx).Cells(5).Value IsNot Nothing Then
                        Dim DR_ClBalColVal As String = DGV_Display.Rows(dgvRowNdx).Cells(5).Value
                        If DR_ClBalColVal = Nothing = False Then
                            For Each ch As Char In DR_ClBalColVal
                                Select Case ch
                                    Case "."c, "0"c To "9"c
                                    Case Else
                                        DR_ClBalColVal = DR_ClBalColVal.Replace(ch, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(dgvRowNdx).Cells(5).Value = DR_ClBalColVal
                    End If
                Next
            Catch ex As Exception

            End Try


            ' Right-aligns the two cleaned grid columns for display on the form only. The sheet is
            ' aligned separately further down.
            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            'For Activity Trails
            GFName = "Trans_Ledger"
            Try
                GetCompanyName()
            Catch ex As Exception

            End Try
            ' GFName is set just before GetCompanyName runs, and these log fields are copied after
            ' it. Whatever values that call leaves are the ones recorded.
            ALgReActualFuncName = GFName
            ALgReFirstFld = gReFirstFld
            ALgReSecFld = gReSecFld


            Try
                ' Each workbook and sheet lookup is guarded separately. A failure keeps whatever
                ' value the field already held.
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

            ALgReintFld = "For Multiple Companies"
            ' The log entry is written before the empty-grid check, so a company that yields no
            ' rows is still logged.
            TCAAT_AddTo_Table(1)

            ' An empty grid skips this company, and no sheet is made for it. The run goes on with
            ' the next company.
            If DGV_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Continue For
            End If

            ' Inserts the sheet after the active one. Excel makes a newly added sheet active, so
            ' every later ActiveSheet call in this pass works on it.
            Dim NewWS As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

            Try

                ' Hyphens become underscores in the sheet name. TB_ShtName collects each name
                ' given, with any remaining hyphens turned into spaces. An error inside the retry
                ' in the Catch below is not caught and leaves the method.
                SelectedCompany = SelectedCompany.Replace("-", "_")
                Dim _tstr As String = SelectedCompany
                _tstr = ListOfSheetNames(_tstr)
                Globals.ThisAddIn.Application.ActiveSheet.Name = _tstr
                TB_ShtName += _tstr
                TB_ShtName = TB_ShtName.Replace("-", " ")
            Catch ex As Exception
                ' The rename failed, for example on a name longer than Excel's 31-character limit
                ' or a duplicate. This retries with the first 20 characters plus the 1-based
                ' position in the ticked list, so a long name ticked third becomes its first 20
                ' characters followed by "3". A name shorter than 20 characters is kept whole
                ' before the position is added.
                SelectedCompany = SelectedCompany.Replace("-", "_")

                Dim _tstr As String = SelectedCompany

                _tstr = _tstr.Substring(0, Math.Min(20, _tstr.Length)) & (i + 1)

                _tstr = ListOfSheetNames(_tstr)
                Globals.ThisAddIn.Application.ActiveSheet.name = _tstr
                TB_ShtName += _tstr
                TB_ShtName = TB_ShtName.Replace("-", " ")
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Row 1 takes the grid's header texts, one per column from column A onward. The later
            ' column removals find columns by these texts.
            For colNdx As Integer = 0 To DGV_Display.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, colNdx + 1) = DGV_Display.Columns(colNdx).HeaderText.ToString
            Next

            Dim selectedCellsRange As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With selectedCellsRange
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid text is copied without headers, as tab-separated Unicode text, and
                ' pasted starting at A2. For 11 columns and 50 rows the target is A2 through the
                ' column letter ConvertToLetter gives for 11, row 51. The clipboard is emptied
                ' afterwards so the grid text does not stay there.
                DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_Display.SelectAll()
                Dim NewPasteString As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(NewPasteString, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(selectedCellsRange)

            'Format Pages
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            ' Autofit runs twice, here and after the header row is restyled, so that widths follow
            ' the final header formatting.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Top and left alignment is applied to the whole used range first. Header row and
            ' number columns are realigned later, so this order matters.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            'Freeze Frames to make the first Rows Constant
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            ' Selecting row 2 before FreezePanes keeps row 1 fixed while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            'Reset the cursor to make the first cell under focus
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            'Column Headings bold
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.font.bold = True

            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


            ' Any column that autofit made wider than 80 is capped at 80, and its text is wrapped
            ' instead.
            For column As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).select()
            Next
            ' Amount columns D, E, F, H, J and K, which hold grid cells 3, 4, 5, 7, 9 and 10, get
            ' the Comma style. These formats are set before any column is removed, so each format
            ' moves with its column when neighbours are deleted.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception
            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"

            Catch ex As Exception

            End Try
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"


            Catch ex As Exception

            End Try

            Try
                ' Deletes every row whose column A is blank, which removes the rows blanked for an
                ' empty closing amount. When there are no blank cells, SpecialCells throws, and
                ' that error is ignored.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


            Try
                ' Right-aligns columns D to K, the numeric columns, on the active sheet.
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 7).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 8).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 9).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 10).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 11).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            Catch ex As Exception

            End Try


            FreezeHeaderRow()

            ' An empty Then branch means a ticked box keeps its columns. Only a clear box triggers
            ' removal.
            If Chk_ShowOpBal.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Columns are scanned from 50 down to 1. Deleting a column shifts only the
                    ' columns to its right, which have already been checked, so no header is
                    ' skipped.
                    For HrColNum As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Op_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Op_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

            If Chk_ShowClBal.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For HrColNum As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Cls_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Cls_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If

            If Chk_ShowTrans.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    For HrColNum As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Trans_Debit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Trans_Credit" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next

                Catch ex As Exception
                End Try
            End If

            If Chk_ShowPerc.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    For HrColNum As Integer = 50 To 1 Step -1

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Trans_Debit_Perc" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Trans_Credit_Perc" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception
                End Try

            End If

            If Chk_Parent.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    For HrColNum As Integer = 50 To 1 Step -1
                        ' Removes the Parent column by header text when its box is clear. The same
                        ' header match is used for the primary-group column below.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                    Next
                Catch ex As Exception
                End Try
            End If

            If Chk_PriGroup.Checked = True Then

            Else
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    For HrColNum As Integer = 50 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, HrColNum).Value = "Primary_Group" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(HrColNum).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                    Next
                Catch ex As Exception
                End Try
            End If

            Globals.ThisAddIn.Application.Cells(1, 1).select

            EndProgressBar()
            Try
                ' Removes the file that the parse fallback reads, so a later company cannot load a
                ' file left over from this one.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try


            'Filtered_Output
            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                ' Calling AutoFilter with no arguments on A1 toggles the filter over the header
                ' region of the new sheet.
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception
            End Try

            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Next
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The workbook is saved once, after every company has been processed and before the
        ' append, consolidate and index steps change it.
        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Try
            If Chk_Append.Checked Then
                appendws()
                Try

                    ' Formats whatever sheet is active after appendws. Comma goes on E, F, G, I, K
                    ' and L, and percentages on H and J, each one column to the right of the
                    ' per-company layout.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"


                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception
                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("L:L").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"

                Catch ex As Exception

                End Try
                Try

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"

                Catch ex As Exception

                End Try

            End If


        Catch ex As Exception

        End Try

        Try
            If chk_Consolidate.Checked = True Then
                ' Consolidation runs only when its box is ticked. Any error in it is ignored, and
                ' blank sheets are deleted either way.
                Consolidate()
            End If
        Catch ex As Exception

        End Try

        DeleteBlankWorksheets(Globals.ThisAddIn.Application.ActiveWorkbook)

        Try
            If Chk_IndexSheet.Checked = True Then
                Dim FirstSheet As String = Nothing
                FirstSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' The index sheet is skipped when the active sheet is still named "Sheet1".
                If FirstSheet = "Sheet1" Then
                Else
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    IndexSheet()
                End If
            End If
        Catch ex As Exception

        End Try
        ' The form closes with screen updating and alerts still turned off in Excel.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
    End Sub


End Class
