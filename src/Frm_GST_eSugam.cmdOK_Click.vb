' Builds an XML export request from the form's options, sends it through Response_TallyRequest,
' and loads the reply into an XmlDocument. The reply's flat run of sibling elements is turned into
' parallel per-field lists, which are then zipped by index into rows of DGV_Display. The grid is
' copied through the clipboard onto a newly added Excel worksheet, and that sheet is then
' formatted and filtered. Excel screen updating and alerts are switched off for the whole run and
' must be switched back on at every exit. The request XML, sheet name and workbook details are
' also copied into the activity-log fields before TCAAT_AddTo_Table is called.
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Net.Http
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Math
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Dynamic
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the final fall-through path closes the form. The early exits (bad date range,
    ''' connection failure, empty reply, parse or logging failure) leave the form open so the user
    ''' can change options and retry.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Both settings are restored on each Exit Sub below and in the outer Catch. Any new early
        ' return must do the same, or Excel stays frozen and silent.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try

            STartProgressBar()
            ' Only the date parts are compared, so a start and end on the same day is accepted.
            ' Equal dates give a one-day range in the custom envelope.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If
            Dim gRes As String = Nothing
            ' RequestXML is reset so a stale envelope from an earlier click cannot be sent. If
            ' neither source radio button is checked, it stays Nothing when it reaches gReSecFld.
            RequestXML = Nothing

            Dim SeperateTaxColumn As String = Nothing
            Dim ShowAllNumbers As String = Nothing

            'Tally.ERP 9 Series E
            If Rb_ShowAll.Checked = True Then
                ShowAllNumbers = "Yes"
            ElseIf Rb_ShowPending.Checked = True Then
                ShowAllNumbers = "No"
            End If

            ' The ElseIf is the exact complement of the If, so SeperateTaxColumn always ends up as
            ' either "Yes" or "No".
            If Chk_SeperateCol.Checked = True Then
                SeperateTaxColumn = "Yes"
            ElseIf Chk_SeperateCol.Checked = False Then
                SeperateTaxColumn = "No"
            End If
            ' Any exception from building or sending the request lands in the ex1 handler, which
            ' reports it as a connection error and exits.
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' The gateway envelope sends no SVFROMDATE or SVTODATE, so the date pickers
                    ' only affect the custom request below. Both envelopes set the same two report
                    ' variables from the option controls.
                    RequestXML = "<ENVELOPE>" & _
                             "<HEADER>" & _
                             "<VERSION>1</VERSION>" & _
                             "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                             "<TYPE>Data</TYPE>" & _
                             "<ID>GSTewaybill</ID>" & _
                             "</HEADER>" & _
                             "<BODY>" & _
                             "<DESC>" & _
                             "<STATICVARIABLES>" & _
                             "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                             "</STATICVARIABLES>" & _
                             "<TDL>" & _
                             "<TDLMESSAGE>" & _
                             "<REPORT NAME=""GSTewaybill"" ISMODIFY=""Yes"">" & _
                             "<ADD>SET : GSTShowAllNumbers : " + ShowAllNumbers + " </ADD>" & _
                             "<ADD>SET : GSTeSugamTaxColumnVar : " + SeperateTaxColumn + " </ADD>" & _
                             "</REPORT>" & _
                             "</TDLMESSAGE>" & _
                             "</TDL>" & _
                             "</DESC>" & _
                             "</BODY>" & _
                             "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Dates are built from Day, Month and Year with no zero padding, in
                    ' day/month/year order. For example, day 7 of month 3 becomes 7/3/ followed by
                    ' the four-digit year.
                    RequestXML = "<ENVELOPE>" & _
                            "<HEADER>" & _
                            "<VERSION>1</VERSION>" & _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" & _
                            "<TYPE>Data</TYPE>" & _
                            "<ID>GSTewaybill</ID>" & _
                            "</HEADER>" & _
                            "<BODY>" & _
                            "<DESC>" & _
                            "<STATICVARIABLES>" & _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                            "</STATICVARIABLES>" & _
                            "<TDL>" & _
                            "<TDLMESSAGE>" & _
                            "<REPORT NAME=""GSTewaybill"" ISMODIFY=""Yes"">" & _
                            "<ADD> SET: SVFROMDATE :""" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & """</ADD>" & _
                            "<ADD> SET: SVTODATE :""" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & """</ADD>" & _
                         "<ADD>SET : GSTShowAllNumbers : " + ShowAllNumbers + " </ADD>" & _
                         "<ADD>SET : GSTeSugamTaxColumnVar : " + SeperateTaxColumn + " </ADD>" & _
                            "</REPORT>" & _
                            "</TDLMESSAGE>" & _
                            "</TDL>" & _
                            "</DESC>" & _
                            "</BODY>" & _
                            "</ENVELOPE>"

                End If
                Try
                    ' gReSecFld keeps the exact request text; it is later copied into ALgReSecFld
                    ' for the activity log.
                    gReSecFld = RequestXML
                Catch ex As Exception
                End Try

                gRes = Nothing
                ' An exception thrown here skips the cleanup below and goes straight to the ex1
                ' handler. A Nothing return is not an exception and is handled at the gRes =
                ' Nothing check.
                gRes = Response_TallyRequest()
                Try
                    ' Every "?" character is stripped from the reply before parsing. The Try
                    ' absorbs the NullReferenceException raised when gRes is Nothing.
                    gRes = gRes.Replace("?", "")
                Catch ex As Exception
                End Try

                Try
                    ' HttpReplace runs here inside the request block and again after it. Each
                    ' call's exceptions are swallowed, so a failure in it never stops the export.
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex1 As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("Error in Tally Connection: " & ex1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End Try

            Try
                ' This second call also runs after the inner call has already succeeded; both
                ' calls happen on every successful request.
                HttpReplace()
            Catch ex As Exception
            End Try

            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string. So both a missing reply and an empty reply end the run silently, with no
            ' message and the form left open.
            If gRes = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim InputString As String = gRes

                ' Removing line break and quote entities from the response
                Dim MyRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' If the regex step fails, gRes keeps the unfiltered reply and parsing continues
                ' with it.
                Dim OutputString As String = MyRegex.Replace(InputString, "")

                gRes = OutputString

            Catch ex As Exception

            End Try


            ' Failures anywhere from parsing through the activity-log call go to the ex_1 handler.
            ' That handler shows the message, restores Excel and exits without creating a sheet.
            Try
                ' create an xmldocument object to hold the xml file.
                Dim xmlDoc As New XmlDocument()

                ' load the xml from the response.
                Try
                    ' If the reply text is not well-formed, GetNewXMLFile is given the reply, and
                    ' the document is reloaded from test_Db.XML under pfFolderPath. That file is
                    ' deleted near the end of a successful run; a failure of this second load
                    ' escapes to ex_1.
                    xmlDoc.Load(New StringReader(gRes))
                Catch ex As Exception
                    GetNewXMLFile(gRes)
                    xmlDoc.Load(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End Try

                ' Use to get values from the Parent Node in XML
                Dim Node0_NodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

                For Each node0 As XmlNode In Node0_NodeList

                    'INVOICE DETAILS 
                    Dim GSTEWAYANNEXUREDATE_NodeList = node0.SelectNodes("GSTEWAYANNEXUREDATE")
                    Dim GSTEWAYANNEXUREDATE_String As String = Nothing
                    Dim GSTEWAYANNEXUREDATE_List As New ArrayList

                    ' The Try around each InnerText read means a failed read just leaves that
                    ' entry out. That shifts every later entry of this list by one against the
                    ' other lists.
                    For Each d As XmlNode In GSTEWAYANNEXUREDATE_NodeList
                        Try
                            GSTEWAYANNEXUREDATE_String = d.InnerText
                            GSTEWAYANNEXUREDATE_List.Add(GSTEWAYANNEXUREDATE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VATPARTYNAME_NodeList = node0.SelectNodes("VATPARTYNAME")
                    Dim VATPARTYNAME_String As String = Nothing
                    Dim VATPARTYNAME_List As New ArrayList

                    For Each d As XmlNode In VATPARTYNAME_NodeList
                        Try
                            VATPARTYNAME_String = d.InnerText
                            VATPARTYNAME_List.Add(VATPARTYNAME_String)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim VATPARTYTIN_NodeList = node0.SelectNodes("VATPARTYTIN")
                    Dim VATPARTYTIN_String As String = Nothing
                    Dim VATPARTYTIN_List As New ArrayList

                    For Each d As XmlNode In VATPARTYTIN_NodeList
                        Try
                            VATPARTYTIN_String = d.InnerText
                            VATPARTYTIN_List.Add(VATPARTYTIN_String)
                        Catch ex As Exception
                        End Try
                    Next


                    Dim GSTEWAYVCHTYPE_NodeList = node0.SelectNodes("GSTEWAYVCHTYPE")
                    Dim GSTEWAYVCHTYPE_String As String = Nothing
                    Dim GSTEWAYVCHTYPE_List As New ArrayList

                    For Each d As XmlNode In GSTEWAYVCHTYPE_NodeList
                        Try
                            GSTEWAYVCHTYPE_String = d.InnerText
                            GSTEWAYVCHTYPE_List.Add(GSTEWAYVCHTYPE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VATVOUCHERNO_NodeList = node0.SelectNodes("VATVOUCHERNO")
                    Dim VATVOUCHERNO_String As String = Nothing
                    Dim VATVOUCHERNO_List As New ArrayList

                    For Each d As XmlNode In VATVOUCHERNO_NodeList
                        Try
                            VATVOUCHERNO_String = d.InnerText
                            VATVOUCHERNO_List.Add(VATVOUCHERNO_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VATSUPPLIERINVNO_NodeList = node0.SelectNodes("VATSUPPLIERINVNO")
                    Dim VATSUPPLIERINVNO_String As String = Nothing
                    Dim VATSUPPLIERINVNO_List As New ArrayList

                    For Each d As XmlNode In VATSUPPLIERINVNO_NodeList
                        Try
                            VATSUPPLIERINVNO_String = d.InnerText
                            VATSUPPLIERINVNO_List.Add(VATSUPPLIERINVNO_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim GSTSUPPLIERINVDT_NodeList = node0.SelectNodes("GSTSUPPLIERINVDT")
                    Dim GSTSUPPLIERINVDT_String As String = Nothing
                    Dim GSTSUPPLIERINVDT_List As New ArrayList

                    For Each d As XmlNode In GSTSUPPLIERINVDT_NodeList
                        Try
                            GSTSUPPLIERINVDT_String = d.InnerText
                            GSTSUPPLIERINVDT_List.Add(GSTSUPPLIERINVDT_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim GSTEWAYVALUE_NodeList = node0.SelectNodes("GSTEWAYVALUE")
                    Dim GSTEWAYVALUE_String As String = Nothing
                    Dim GSTEWAYVALUE_List As New ArrayList

                    ' Amount fields have all "-" characters removed, so sign is lost. For example,
                    ' "-1500.00" is stored as "1500.00", and a credit and a debit of the same size
                    ' look identical.
                    For Each d As XmlNode In GSTEWAYVALUE_NodeList
                        Try
                            GSTEWAYVALUE_String = d.InnerText
                            Try
                                GSTEWAYVALUE_String = GSTEWAYVALUE_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTEWAYVALUE_List.Add(GSTEWAYVALUE_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim GSTEWAYIGSTAMOUNT_NodeList = node0.SelectNodes("GSTEWAYIGSTAMOUNT")
                    Dim GSTEWAYIGSTAMOUNT_String As String = Nothing
                    Dim GSTEWAYIGSTAMOUNT_List As New ArrayList

                    For Each d As XmlNode In GSTEWAYIGSTAMOUNT_NodeList
                        Try
                            GSTEWAYIGSTAMOUNT_String = d.InnerText
                            Try
                                GSTEWAYIGSTAMOUNT_String = GSTEWAYIGSTAMOUNT_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTEWAYIGSTAMOUNT_List.Add(GSTEWAYIGSTAMOUNT_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim GSTEWAYCGSTAMOUNT_NodeList = node0.SelectNodes("GSTEWAYCGSTAMOUNT")
                    Dim GSTEWAYCGSTAMOUNT_String As String = Nothing
                    Dim GSTEWAYCGSTAMOUNT_List As New ArrayList

                    For Each d As XmlNode In GSTEWAYCGSTAMOUNT_NodeList
                        Try
                            GSTEWAYCGSTAMOUNT_String = d.InnerText
                            Try
                                GSTEWAYCGSTAMOUNT_String = GSTEWAYCGSTAMOUNT_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTEWAYCGSTAMOUNT_List.Add(GSTEWAYCGSTAMOUNT_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim GSTEWAYSGSTAMOUNT_NodeList = node0.SelectNodes("GSTEWAYSGSTAMOUNT")
                    Dim GSTEWAYSGSTAMOUNT_String As String = Nothing
                    Dim GSTEWAYSGSTAMOUNT_List As New ArrayList

                    For Each d As XmlNode In GSTEWAYSGSTAMOUNT_NodeList
                        Try
                            GSTEWAYSGSTAMOUNT_String = d.InnerText
                            Try
                                GSTEWAYSGSTAMOUNT_String = GSTEWAYSGSTAMOUNT_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTEWAYSGSTAMOUNT_List.Add(GSTEWAYSGSTAMOUNT_String)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim GSTEWAYCESSAMOUNT_NodeList = node0.SelectNodes("GSTEWAYCESSAMOUNT")
                    Dim GSTEWAYCESSAMOUNT_String As String = Nothing
                    Dim GSTEWAYCESSAMOUNT_List As New ArrayList

                    For Each d As XmlNode In GSTEWAYCESSAMOUNT_NodeList
                        Try
                            GSTEWAYCESSAMOUNT_String = d.InnerText
                            Try
                                GSTEWAYCESSAMOUNT_String = GSTEWAYCESSAMOUNT_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTEWAYCESSAMOUNT_List.Add(GSTEWAYCESSAMOUNT_String)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim AMOUNTFIELD_NodeList = node0.SelectNodes("AMOUNTFIELD")
                    Dim AMOUNTFIELD_String As String = Nothing
                    Dim AMOUNTFIELD_List As New ArrayList

                    For Each d As XmlNode In AMOUNTFIELD_NodeList
                        Try
                            AMOUNTFIELD_String = d.InnerText
                            Try
                                AMOUNTFIELD_String = AMOUNTFIELD_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            AMOUNTFIELD_List.Add(AMOUNTFIELD_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim AMOUNTBASEFIELD_NodeList = node0.SelectNodes("AMOUNTBASEFIELD")
                    Dim AMOUNTBASEFIELD_String As String = Nothing
                    Dim AMOUNTBASEFIELD_List As New ArrayList

                    For Each d As XmlNode In AMOUNTBASEFIELD_NodeList
                        Try
                            AMOUNTBASEFIELD_String = d.InnerText
                            Try
                                AMOUNTBASEFIELD_String = AMOUNTBASEFIELD_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            AMOUNTBASEFIELD_List.Add(AMOUNTBASEFIELD_String)
                        Catch ex As Exception
                        End Try
                    Next

                    Dim VATTOTALVALUE_NodeList = node0.SelectNodes("VATTOTALVALUE")
                    Dim VATTOTALVALUE_String As String = Nothing
                    Dim VATTOTALVALUE_List As New ArrayList

                    For Each d As XmlNode In VATTOTALVALUE_NodeList
                        Try
                            VATTOTALVALUE_String = d.InnerText
                            Try
                                VATTOTALVALUE_String = VATTOTALVALUE_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            VATTOTALVALUE_List.Add(VATTOTALVALUE_String)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim GSTESUGAMNO_NodeList = node0.SelectNodes("GSTESUGAMNO")
                    Dim GSTESUGAMNO_String As String = Nothing
                    Dim GSTESUGAMNO_List As New ArrayList

                    For Each d As XmlNode In GSTESUGAMNO_NodeList
                        Try
                            GSTESUGAMNO_String = d.InnerText
                            Try
                                ' The same hyphen stripping is applied to GSTESUGAMNO, so any
                                ' hyphen inside the number text is removed too. For example,
                                ' "12-34" is stored as "1234".
                                GSTESUGAMNO_String = GSTESUGAMNO_String.Replace("-", "")
                            Catch ex As Exception
                            End Try
                            GSTESUGAMNO_List.Add(GSTESUGAMNO_String)
                        Catch ex As Exception
                        End Try
                    Next
                    ' The number of rows is set by the GSTEWAYANNEXUREDATE count alone. If another
                    ' list is shorter, its index throws and the per-cell Try leaves that cell
                    ' empty; extra entries in a longer list are ignored.
                    For I As Integer = 0 To GSTEWAYANNEXUREDATE_NodeList.Count - 1
                        ' The row just appended is addressed as RowCount - 1. Grid cell indexes 0
                        ' to 15 map to sheet columns A to P after the paste.
                        DGV_Display.Rows.Add()
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = GSTEWAYANNEXUREDATE_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = VATPARTYNAME_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VATPARTYTIN_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = GSTEWAYVCHTYPE_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = VATVOUCHERNO_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = VATSUPPLIERINVNO_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = GSTSUPPLIERINVDT_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = GSTEWAYVALUE_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(8).Value = GSTEWAYIGSTAMOUNT_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(9).Value = GSTEWAYCGSTAMOUNT_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(10).Value = GSTEWAYSGSTAMOUNT_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(11).Value = GSTEWAYCESSAMOUNT_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(12).Value = AMOUNTFIELD_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(13).Value = AMOUNTBASEFIELD_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(14).Value = VATTOTALVALUE_List(I)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(15).Value = GSTESUGAMNO_List(I)
                        Catch ex As Exception
                        End Try
                    Next
                Next

                'Generating a Dynamnic Final Sheet Name.

                Try

                    ' There are four named variants, one for each combination of the two options.
                    ' If neither radio button is checked, no branch matches and GFName keeps
                    ' whatever value it already held.
                    If Rb_ShowAll.Checked = True And Chk_SeperateCol.Checked = True Then
                        GFName = "eSugam_All_SepCol"

                    ElseIf Rb_ShowAll.Checked = True And Chk_SeperateCol.Checked = False Then
                        GFName = "eSugam_All"
                    ElseIf Rb_ShowPending.Checked = True And Chk_SeperateCol.Checked = True Then
                        GFName = "eSugam_Pending_SepCol"
                    ElseIf Rb_ShowPending.Checked = True And Chk_SeperateCol.Checked = False Then
                        GFName = "eSugam_Pending"

                    End If

                Catch ex As Exception
                End Try


                'Generating Report Variables for Activity Report
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ' The activity-log fields are filled from shared state, with GFName as the
                ' function name and the saved request XML as the second field. They must be set
                ' before TCAAT_AddTo_Table reads them.
                ALgReActualFuncName = GFName
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld

                Try
                    ' Each workbook property is read in its own Try, so a missing active workbook
                    ' or sheet leaves that one field unchanged without blocking the log entry.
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
                ' This runs before any worksheet is created, so it is logged even when the reply
                ' yields no rows.
                TCAAT_AddTo_Table(1)

            Catch ex_1 As Exception
                EndProgressBar()
                MessageBox.Show(ex_1.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Dim NewToSheet As String = Nothing

            ' Both branches add a sheet after the active one and rename it; only the non-empty
            ' branch writes data. Worksheets.Add makes the new sheet active, so the ActiveSheet
            ' references that follow target it.
            If DGV_Display.RowCount = 0 Then
                Dim NewWorksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                (after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FinalSheetNamecheck As String = GFName
                Try

                    Dim results44 As String
                    ' If the rename is rejected, for example because a sheet with that name
                    ' already exists, the Catch retries with the current millisecond (0 to 999)
                    ' appended. If the retry also fails, the error escapes to the outer handler.
                    results44 = ListOfSheetNames(FinalSheetNamecheck)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = results44
                Catch ex4 As Exception
                    Dim results44 As String
                    results44 = ListOfSheetNames(FinalSheetNamecheck)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = results44 & Now.Millisecond
                End Try
            Else
                Dim NewWorksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add _
                (after:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim FinalSheetNamecheck As String = GFName
                Try

                    Dim results44 As String
                    results44 = ListOfSheetNames(FinalSheetNamecheck)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = results44
                Catch ex4 As Exception
                    Dim results44 As String
                    results44 = ListOfSheetNames(FinalSheetNamecheck)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = results44 & Now.Millisecond
                End Try

                Try
                    ' Delimiters is called just before the clipboard paste, and its exceptions are
                    ' ignored.
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 receives the grid's header texts, one column per grid column. The data
                ' therefore starts at row 2.
                For I = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, I + 1) = DGV_Display.Columns(I).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    ' Header text is left out of the copy because row 1 already holds it.
                    ' SelectAll plus GetClipboardContent produces the whole grid as Unicode text.
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()

                    Dim Result_rawBibdata As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' This overwrites whatever the user had on the clipboard, and the Clear call
                    ' below empties it afterwards.
                    Clipboard.SetText(Result_rawBibdata, TextDataFormat.UnicodeText)

                    ' The paste target spans from A2 to the last grid column, ending at row
                    ' RowCount + 1. For example, 10 grid rows fill rows 2 to 11.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & CStr(DGV_Display.RowCount + 1), misValue).Select()
                    .Paste()
                    Clipboard.Clear()
                End With

                ' After this call, the sheet is reached only through ActiveSheet, never through
                ' xlWorkSheet again.
                releaseObject1(xlWorkSheet)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' After autofit, any column wider than 80 is capped at 80 and set to wrap its
                ' text, so long names don't make the sheet unreadably wide. Each column is
                ' selected so that Selection.ColumnWidth reads that column.
                For jjj As Object = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jjj + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, jjj + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, jjj + 1).select()
                Next
            End If

            'Freeing Header
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                ' Column A is right-aligned here, overriding the left alignment applied to it
                ' earlier.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                ' C2:P2 expands to whole columns C through P, which are the grid's cells 2 to 15,
                ' and all of them are right-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Range("C2:P2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            'Deleting Expect And Import Columns
            Try
                If Chk_SeperateCol.Checked = True Then
                    'CESS
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("I:L").Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If
            Catch ex As Exception

            End Try

            'HORMONISING HEADER
            Try
                ' The header row is centered again because the right alignment applied to whole
                ' columns above also changed row 1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
                Globals.ThisAddIn.Application.Selection.EntireRow.Select
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                End With
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Catch ex As Exception
            End Try
            Try
                ' Comma style is applied by column position. Without the deletion, H:O holds grid
                ' cells 7 to 14. With the deletion, it holds cell 7 plus cells 12 to 15, which now
                ' sit in I:L, and three empty columns.
                With Globals.ThisAddIn.Application.ActiveSheet.Columns("H:O").EntireColumn
                    .Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                End With
            Catch ex As Exception
            End Try

            EndProgressBar()

            Try
                'Deleting a File after Use
                If IO.File.Exists(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath + "\PRISAREX\T_CAAT\test_Db.XML")
                End If

            Catch ex As Exception

            End Try
            Try
                With Globals.ThisAddIn.Application
                    .Range("A1").Select
                    ' A2-less AutoFilter with no arguments toggles the filter on the current
                    ' region around A1. On the freshly added sheet this turns the filter on.
                    .Selection.AutoFilter
                End With
            Catch ex As Exception

            End Try
            Try
                HormoniseColName()
                HormoniseWorksheetName()

            Catch ex As Exception
            End Try


            Try

                ' This catches both the empty-grid branch and a grid whose first row came through
                ' blank. And (not AndAlso) means all five cells are read before the check is
                ' decided.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                    ' The range covers the whole worksheet, so everything written or formatted as
                    ' content is cleared before the notice is placed in A1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                    Globals.ThisAddIn.Application.Selection.ClearContents

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                End If
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()
        End Try

        ' The form is closed only after the sheet is finished; the settings are restored once more
        ' here because this line is also reached through the outer Catch.
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
