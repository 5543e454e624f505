' Queries a license-information function on a server one parameter at a time, gathers the answers
' in a ten-column grid, and writes them to a new worksheet in the active Excel workbook. Every
' query runs the same pipeline. It stages the request XML in the shared RequestXML and calls the
' request function. It then strips question marks, encoded line breaks and quotes, parses
' ENVELOPE/BODY/DATA/RESULT, and stores the text in a fixed cell of the grid's last row. A first
' educational-mode query picks the path: "Yes" gives a one-line notice sheet, and "No" runs the
' full query set. The grid is then pasted through the clipboard, transposed into a label/value
' layout and formatted.
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions

''' <summary>
''' Form whose grid DGV_LicInfo serves as the staging table: each answer goes into one cell of the
''' grid's last row, and the whole grid is later copied to Excel in one paste.
''' </summary>
Public Class Frm_LicInfo
    ''' <summary>
    ''' Holds the answer to the first educational-mode query and decides which branch LicInfo takes.
    ''' It is a field and is only assigned when a RESULT node is read, so a later run that reads no
    ''' RESULT keeps the value from the previous run.
    ''' </summary>
    Dim EduMode As String = Nothing
    ''' <summary>
    ''' Runs the whole export. If the first answer is "Yes", it writes a notice sheet. If it is
    ''' "No", it sends the serial number query and eight further queries in a fixed order, fills
    ''' grid columns 0 to 9, and builds the formatted sheet. Any other value, including Nothing,
    ''' matches neither branch, and the method ends without output.
    ''' </summary>
    Sub LicInfo()
        Try
            ' Starts the progress display. The error exits and empty-response exits below call
            ' EndProgressBar to close it before leaving.
            PRISAREX_PF.processThread.Show("Loading License Info Results...Please Wait")
            Dim Response1 As String = Nothing
            ' RequestXML is shared state. The request function takes no arguments, so each query's
            ' envelope is placed here just before that call.
            RequestXML = Nothing
            Try
                ' Asks $$LicenseInfo for the single parameter IsEducationalMode. Every later query
                ' uses this same envelope and changes only the PARAM text.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                Response1 = Nothing
                ' If the call throws, the empty catch leaves Response1 as Nothing, and the Nothing
                ' check below ends the run with a message.
                Response1 = Response_TallyRequest()
                Try
                    ' Removes every "?" character from the reply before parsing. On a Nothing
                    ' reply the call throws, and the empty catch keeps the value Nothing.
                    Response1 = Response1.Replace("?", "")
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' In Visual Basic, a String compared to Nothing with = is also true for an empty
            ' string, so both a missing reply and a reply of "" stop here.
            If Response1 = Nothing Then
                EndProgressBar()
                MessageBox.Show("Please open Tally", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                Dim value As String = Response1
                ' Deletes encoded CR/LF entities and &quot; so that RESULT text carries no line
                ' breaks or quotes. For example, "Yes&#13;&#10;" becomes "Yes", which the exact
                ' "Yes"/"No" tests below depend on.
                Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = regexBuilder.Replace(value, "")
                Response1 = result
            Catch ex As Exception

            End Try


            Dim xmlrep As XmlDocument
            Dim xmlNode As XmlNodeList
            Dim xmlOuterNode As XmlNodeList

            Try
                xmlrep = New XmlDocument
                ' Text that is not well-formed XML makes Load throw. The catch then shows the
                ' parser message, turns screen updating back on, and exits.
                xmlrep.Load(New StringReader(Response1))
                ' The nested loops visit every DATA node under every BODY node. If several DATA
                ' nodes exist, each one writes the same cell, so the last one wins.
                xmlOuterNode = xmlrep.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                For Each node1 As XmlNode In xmlOuterNode
                    xmlNode = node1.SelectNodes("DATA")
                    For Each node2 As XmlNode In xmlNode
                        Try
                            ' When DATA has no RESULT child, SelectSingleNode returns Nothing and
                            ' InnerText throws. That error is swallowed, so EduMode keeps whatever
                            ' value it held before.
                            EduMode = node2.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception

                        End Try
                        ' Writes into column 3 of the grid's last row. With zero rows, the index
                        ' is -1 and the outer catch shows the error and exits.
                        DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(3).Value = EduMode
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
        Catch ex As Exception

        End Try

        ' The comparison is exact and case-sensitive. Only the texts "Yes" and "No" lead anywhere.
        If EduMode = "Yes" Then
            ' Worksheets.Add makes the new sheet the active one, so every later ActiveSheet
            ' reference in this branch points to it.
            Dim ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = "LicenseInfo"
            Try
                Dim finalname As String = ListOfSheetNames(SheetName)
                ' The sheet is named "Mst" followed by the name that ListOfSheetNames returns. If
                ' the rename fails, the error is swallowed and the sheet keeps Excel's default
                ' name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst" + finalname
            Catch ex As Exception

            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' This text has no leading "=", so Excel stores it as plain text. The doubled
                ' quotes put literal quote marks around Educational Mode.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Tally is in ""Educational Mode"", no License Info exits."
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        ElseIf EduMode = "No" Then
            Try
                ' The full path starts here. Each of the nine queries below runs request, clean-up
                ' and parse in the same order and fills one fixed grid column.
                PRISAREX_PF.processThread.Show("Loading License Info Results...Please Wait")
                Dim Response As String = Nothing
                RequestXML = Nothing
                Try
                    ' The serial number goes into column 0.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>Serial Number</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' Unlike the first query, an empty reply here ends the run with no message, and
                ' this also holds for each later query.
                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                ' Ten columns match the fixed cell indexes used below. They are 0 serial number, 1
                ' licensed mode, 2 Silver/Gold, 3 educational mode, 4 account, 5 site, 6 admin
                ' e-mail, 7 admin flag, 8 server date and 9 server time.
                DGV_LicInfo.ColumnCount = 10

                Dim xmlrep2 As XmlDocument
                Dim xmlNode2 As XmlNodeList
                Dim xmlBody2 As XmlNodeList
                Try
                    xmlrep2 = New XmlDocument
                    xmlrep2.Load(New StringReader(Response))
                    xmlBody2 = xmlrep2.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim Sino As String = Nothing
                    For Each node1 As XmlNode In xmlBody2
                        xmlNode2 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode2
                            Try
                                Sino = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(0).Value = Sino
                        Next
                    Next

                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' Licensed mode goes into column 1.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsLicensedMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try
                Try
                    ' Some queries call HttpReplace through GlobalVariable1 and others call it
                    ' unqualified. The call sits between the request and the Nothing check in
                    ' every case.
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try


                Dim xmlrep3 As XmlDocument
                Dim xmlNode3 As XmlNodeList
                Dim xmlBody3 As XmlNodeList
                Try
                    xmlrep3 = New XmlDocument
                    xmlrep3.Load(New StringReader(Response))
                    xmlBody3 = xmlrep3.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim IsLicensed As String = Nothing
                    For Each node1 As XmlNode In xmlBody3
                        xmlNode3 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode3
                            Try
                                IsLicensed = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(1).Value = IsLicensed
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' The Silver answer is turned into a text value for column 2.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsSilver</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try


                Dim xmlrep4 As XmlDocument
                Dim xmlNode4 As XmlNodeList
                Dim xmlBody4 As XmlNodeList
                ' Unlike the other parse blocks, a failure here is swallowed. The remaining
                ' queries still run, and column 2 stays empty.
                Try
                    xmlrep4 = New XmlDocument
                    xmlrep4.Load(New StringReader(Response))
                    xmlBody4 = xmlrep4.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim IsSilver As String = Nothing
                    For Each node1 As XmlNode In xmlBody4
                        xmlNode4 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode4
                            Try
                                IsSilver = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try


                            ' "Yes" is written as "Silver" and "No" as "Gold". Any other text, or
                            ' a missing RESULT, leaves column 2 as it was.
                            If IsSilver = "Yes" Then
                                DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(2).Value = "Silver"
                            ElseIf IsSilver = "No" Then
                                DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(2).Value = "Gold"
                            End If
                        Next
                    Next
                Catch ex As Exception

                End Try

                Try
                    ' Educational mode is asked again inside this branch, and its answer
                    ' overwrites column 3.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try


                Dim xmlrep5 As XmlDocument
                Dim xmlNode5 As XmlNodeList
                Dim xmlBody5 As XmlNodeList
                Try
                    xmlrep5 = New XmlDocument
                    xmlrep5.Load(New StringReader(Response))
                    xmlBody5 = xmlrep5.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim IsEducationalMode As String = Nothing
                    For Each node1 As XmlNode In xmlBody5
                        xmlNode5 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode5
                            Try
                                IsEducationalMode = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(3).Value = IsEducationalMode
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try


                Try
                    ' Account ID goes into column 4.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>AccountID</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                Dim xmlrep6 As XmlDocument
                Dim xmlNode6 As XmlNodeList
                Dim xmlBody6 As XmlNodeList
                Try
                    xmlrep6 = New XmlDocument
                    xmlrep6.Load(New StringReader(Response))
                    xmlBody6 = xmlrep6.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim AccountID As String = Nothing
                    For Each node1 As XmlNode In xmlBody6
                        xmlNode6 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode6
                            Try
                                AccountID = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(4).Value = AccountID
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' Site ID goes into column 5.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>SiteID</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                Dim xmlrep7 As XmlDocument
                Dim xmlNode7 As XmlNodeList
                Dim xmlBody7 As XmlNodeList
                Try
                    xmlrep7 = New XmlDocument
                    xmlrep7.Load(New StringReader(Response))
                    xmlBody7 = xmlrep7.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim Siteid As String = Nothing
                    For Each node1 As XmlNode In xmlBody7
                        xmlNode7 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode7
                            Try
                                Siteid = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(5).Value = Siteid
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try

                Try
                    ' The admin e-mail goes into column 6.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>AdminEmailID</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try


                Dim xmlrep8 As XmlDocument
                Dim xmlNode8 As XmlNodeList
                Dim xmlBody8 As XmlNodeList
                Try
                    xmlrep8 = New XmlDocument
                    xmlrep8.Load(New StringReader(Response))
                    xmlBody8 = xmlrep8.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim AdminEmailID As String = Nothing
                    For Each node1 As XmlNode In xmlBody8
                        xmlNode8 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode8
                            Try
                                AdminEmailID = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(6).Value = AdminEmailID
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' The admin flag goes into column 7.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsAdmin</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                Dim xmlrep9 As XmlDocument
                Dim xmlNode9 As XmlNodeList
                Dim xmlBody9 As XmlNodeList
                Try
                    xmlrep9 = New XmlDocument
                    xmlrep9.Load(New StringReader(Response))
                    xmlBody9 = xmlrep9.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim IsAdmin As String = Nothing
                    For Each node1 As XmlNode In xmlBody9
                        xmlNode9 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode9
                            Try
                                IsAdmin = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(7).Value = IsAdmin
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' The server date reply is rewritten by four text replacements before parsing,
                    ' so that the value can be read from a RESULT/JD element.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>LicServerDate</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                ' Step one deletes the literal text TYPE="Date" wherever it appears.
                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("TYPE=" + Chr(34) + "Date" + Chr(34) + "", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                ' Step two turns the attribute opening JD=" into the text "><JD>", which opens a
                ' JD element inside RESULT.
                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("JD=" + Chr(34) + "", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "><JD>")
                    Response = result
                Catch ex As Exception

                End Try

                ' Step three closes JD just before every closing RESULT tag. Step four depends on
                ' the text this step adds.
                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("</RESULT>", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "</JD></RESULT>")
                    Response = result
                Catch ex As Exception

                End Try

                ' Step four removes the leftover quote and bracket. Traced through all four steps,
                ' <RESULT TYPE="Date" JD="123"></RESULT> becomes <RESULT  ><JD>123"></RESULT>,
                ' then <RESULT  ><JD>123"></JD></RESULT>, and finally <RESULT
                ' ><JD>123</JD></RESULT>.
                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("" + Chr(34) + "></JD>", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "</JD>")
                    Response = result
                Catch ex As Exception

                End Try

                ' This check comes after the rewrites. A Nothing reply makes each Regex.Replace
                ' throw, each swallowed error keeps Response as Nothing, and the run stops here.
                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                Dim xmlrep10 As XmlDocument
                Dim xmlNode10 As XmlNodeList
                Dim xmlBody10 As XmlNodeList
                Try
                    xmlrep10 = New XmlDocument
                    xmlrep10.Load(New StringReader(Response))
                    xmlBody10 = xmlrep10.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim LicServerDate As String = Nothing
                    For Each node1 As XmlNode In xmlBody10
                        xmlNode10 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode10
                            Try
                                ' The path RESULT/JD only matches if the rewrite above produced a
                                ' JD element. Otherwise the read fails silently and the value from
                                ' the loop's previous pass stays.
                                LicServerDate = node2.SelectSingleNode("RESULT/JD").InnerText
                            Catch ex As Exception

                            End Try


                            ' CDbl reads the JD text as a number and adds one, and the sum is
                            ' turned back into text on assignment. For example, "123" becomes
                            ' "124". Text that is not numeric makes CDbl throw, and the catch
                            ' shows the message and exits.
                            LicServerDate = CDbl(LicServerDate) + 1
                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(8).Value = LicServerDate

                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                Try
                    ' The server time takes only the standard clean-up, with no date rewrite, and
                    ' goes into column 9.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>LicServerTime</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"

                    Response = Nothing
                    Response = Response_TallyRequest()
                    Try
                        Response = Response.Replace("?", "")
                    Catch ex As Exception

                    End Try
                Catch ex As Exception

                End Try

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

                If Response = Nothing Then
                    EndProgressBar()
                    Exit Sub
                End If

                Try
                    Dim value As String = Response
                    Dim regexBuilder As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result As String = regexBuilder.Replace(value, "")
                    Response = result
                Catch ex As Exception

                End Try

                Dim xmlrep11 As XmlDocument
                Dim xmlNode11 As XmlNodeList
                Dim xmlBody11 As XmlNodeList
                Try
                    xmlrep11 = New XmlDocument
                    xmlrep11.Load(New StringReader(Response))
                    xmlBody11 = xmlrep11.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                    Dim LicServerTime As String = Nothing
                    For Each node1 As XmlNode In xmlBody11
                        xmlNode11 = node1.SelectNodes("DATA")
                        For Each node2 As XmlNode In xmlNode11
                            Try
                                LicServerTime = node2.SelectSingleNode("RESULT").InnerText
                            Catch ex As Exception

                            End Try

                            DGV_LicInfo.Rows(DGV_LicInfo.RowCount - 1).Cells(9).Value = LicServerTime
                        Next
                    Next
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try

                ' GFName is used again below as the base name of the output sheet.
                GFName = "LicenseInfo"
                Try
                    GetCompanyName()
                Catch ex As Exception

                End Try

                ALgReActualFuncName = "LicenseInfo"
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                Try
                    ' These names are read before the output sheet is added, so they describe the
                    ' workbook and sheet that are active at this moment.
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

                ' TCAAT_AddTo_Table is called only after every activity-log variable above has
                ' been set.
                TCAAT_AddTo_Table(1)

                ' A grid with no rows ends the run here, before any sheet is added.
                If DGV_LicInfo.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If

                ' Adds the output sheet after the active sheet. Like the notice sheet, it becomes
                ' the active sheet.
                Dim ws1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

                Dim SheetName As String = GFName

                Try
                    Dim finalname As String = ListOfSheetNames(SheetName)
                    ' This path uses the prefix "Mst_" with an underscore, while the notice sheet
                    ' uses "Mst".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" + finalname
                Catch ex As Exception

                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Writes the grid's column headers across row 1, starting at column A, one header
                ' per column.
                For c As Integer = 0 To DGV_LicInfo.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, c + 1) = DGV_LicInfo.Columns(c).HeaderText.ToString
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                Dim R1 As Object
                R1 = xlWorkSheet
                R1.Range("A1", misValue).EntireRow.Font.Bold = True
                Dim line As String
                ' Header text is left out of the clipboard copy because the headers were already
                ' written to row 1. Including them would repeat them in row 2.
                DGV_LicInfo.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LicInfo.SelectAll()
                ' The UnicodeText form of the grid content is tab-separated across columns and
                ' line-separated across rows, which Excel splits into cells when pasting. TryCast
                ' yields Nothing if the data is not a String.
                line = TryCast(DGV_LicInfo.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
                ' Clipboard.SetText rejects null or empty text. Here that would go to the outer
                ' catch, which ends the run with a message.
                Clipboard.SetText(line, TextDataFormat.UnicodeText)
                ' In Visual Basic, + binds tighter than &, so RowCount + 1 is added as numbers
                ' before being joined. With one row, the range ends at row 2 and not at "11".
                R1.Range("A2:" & ConvertToLetter(DGV_LicInfo.ColumnCount) & DGV_LicInfo.RowCount + 1, misValue).Select()
                R1.Paste()
                ' Clears the clipboard after the paste so the grid text does not stay on it.
                Clipboard.Clear()
                R1 = Nothing
                ' Releases only the reference held in xlWorkSheet. The lines below reach the sheet
                ' again through Globals.ThisAddIn.Application.ActiveSheet.
                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' Limits every used column to a width of 80 and turns on wrapping for those
                ' columns. A column autofitted to 120 becomes 80 with wrapped text, while one of
                ' 50 is left as it is.
                For i = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count) - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select()
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select()
                Next
                ' Builds the label/value layout. Headers A1:J1 and one data row give a copy of
                ' A1:J2, which is pasted transposed at A3 into A3:B12. Deleting rows 1 and 2 then
                ' moves this block to A1:B10, with labels in column A and values in column B.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A3").Select()
                    Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll, Operation:=Microsoft.Office.Interop.Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:2").Select()
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.Columns.AutoFit()
                Catch ex As Exception

                End Try

                Try
                    ' By that trace, grid column 8 (the server date) ends up in row 9, so B9 gets
                    ' the long date format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "[$-F800]dddd, mmmm dd,yyyy" 'number formating cell

                Catch ex As Exception

                End Try


                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    ' Deletes any leftover test_Db.XML from the same folder path that
                    ' GetNewXMLFile writes to.
                    If File.Exists(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT" + "\test_Db.XML") Then
                        File.Delete(GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT" + "\test_Db.XML")
                    End If

                Catch ex As Exception

                End Try

                Try
                    ' A1:A10 are the ten labels after the transpose. They are set to left-aligned,
                    ' vertically centred, unwrapped and unmerged.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:A10").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                        .MergeCells = False
                    End With

                    ' B1, the serial number value, gets the same alignment so it is not
                    ' right-aligned like a number.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                        .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Catches anything thrown along the full path that the inner blocks did not catch,
                ' including the clipboard call, and shows its message.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Turns a two-digit month string into its three-letter English abbreviation. For example, "07"
    ''' gives "Jul".
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try

        ' Any other input is returned as it is. For example, "7" without a leading zero returns
        ' "7", and Nothing returns Nothing.
        Return Num
    End Function
    ''' <summary>
    ''' Writes XmlStr to test_Db.XML line by line, leaving out every line that contains a UDF:
    ''' opening or closing tag. Any error is swallowed, and the old file will already have been
    ''' deleted by then.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath + "\PRISAREX\T_CAAT" + "\test_Db.XML") Then
                    File.Delete(pfFolderPath + "\PRISAREX\T_CAAT" + "\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Separators are tried in array order, so the pair vbCrLf is matched first and counts
            ' as one break. Otherwise CR and LF would each split and leave an empty line between
            ' them.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lines1 As New List(Of String)(lines)
            For i = lines1.Count - 1 To 0 Step -1
                If lines1.Item(i).Contains("<UDF:") Or lines1.Item(i).Contains("</UDF:") Then
                    lines1.RemoveAt(i)
                End If
            Next
            ' The whole line is dropped, so any other markup on a removed line is lost. The
            ' remaining lines are written in their original order.
            File.WriteAllLines(pfFolderPath + "\PRISAREX\T_CAAT" + "\test_Db.XML", lines1)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Releases a COM reference and then forces a garbage collection.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so setting it to Nothing clears only this method's copy and not
            ' the caller's variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Finally runs whether or not ReleaseComObject throws, so the collection happens in
            ' both cases.
            GC.Collect()
        End Try
    End Sub
End Class
