' Builds a trial-balance export in one of two modes, chosen by radio buttons on the form. In the
' first mode it sends an XML export request for a ledger-wise trial balance between two picked
' dates and saves the reply text as an .xml file. In the second mode it reads such a file back,
' patches and cleans the raw text, and loads it with XmlDocument. It then gathers each field into
' position-aligned lists that fill the DataGridView row by row. The grid is pasted into a new
' Excel worksheet through the clipboard, formatted, pruned of unchecked columns and sorted, with
' form controls, GlobalVariable1 and the Excel application object carrying the shared state.
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_TranwithOption
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs only the branch whose radio button is checked; with neither checked, nothing happens.
    ''' The export branch leaves the form open. The Excel branch ends with Me.Close, unless it exits
    ''' early on a read failure, empty text, a parse failure or an empty grid.
    ''' </summary>
    Private Sub XML2XLSCode()

        ' This branch only saves the server's reply to disk and never touches the grid or Excel.
        If Rb_ExportInXML.Checked = True Then

            'Ensure Input Start Date is not greater than End Date
            If Input_StrDate_XML.Value.Date > Input_EndDate_XML.Value.Date Then MessageBox.Show("Check the Start and End Period Dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub

            ' The progress bar starts only after the date check passes, so the early Exit Sub
            ' above leaves nothing running.
            STartProgressBar()

            Dim TD As String = Nothing, FullFilePath As String
            ' RequestXML is a shared field; it is cleared and then filled with the new request
            ' before Response_TallyRequest runs.
            GlobalVariable1.RequestXML = Nothing
            Try

                ' Asks for the Trial Balance report as XML data, with opening, closing,
                ' transaction and percentage values on and net and all-account display off. Dates
                ' are day/month/year with no zero padding and sit inside literal quotes, so day 5
                ' of month 4 is sent as "5/4/" plus the year. The embedded definitions add two
                ' fields at the start of each ledger line, emitting the ledger's parent under a
                ' Parent tag and its primary group under a PrimaryGroup tag. They also set the
                ' report to ledger-wise.
                GlobalVariable1.RequestXML = "<ENVELOPE>" & _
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
                                                    "<SVFROMDATE TYPE=""Date"">""" & Input_StrDate_XML.Value.Day & "/" & Input_StrDate_XML.Value.Month & "/" & (Input_StrDate_XML.Value.Year) & """</SVFROMDATE>" & _
                                                "<SVTODATE TYPE=""Date"">""" & Input_EndDate_XML.Value.Day & "/" & Input_EndDate_XML.Value.Month & "/" & (Input_EndDate_XML.Value.Year) & """</SVTODATE>" & _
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
                                                    "<OPTIONS>" & _
                                                    "Additional_LineF:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName" & _
                                                    "</OPTIONS>" & _
                                                    "</LINE>" & _
                                                    "<LINE NAME=""Additional_LineF"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                                                    "<ADD>" & _
                                                    "Field:At Beginning:TypEField" & _
                                                    "</ADD>" & _
                                                    "</LINE>" & _
                                                    "<FIELD NAME=""TypEField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                                                    "<USE>Name Field</USE>" & _
                                                    "<SET>$Parent:Ledger:#DSPDispName</SET>" & _
                                                    "<XMLTAG>Parent</XMLTAG>" & _
                                                    "</FIELD>" & _
                                                    "<LINE NAME=""DSP AccLine"" ISMODIFY=""Yes"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                                                    "<OPTIONS>" & _
                                                    "Additional_LineG:$$ContextKeyword=""Trial Balance"" and $$IsLedger:#DSPDispName" & _
                                                    "</OPTIONS>" & _
                                                    "</LINE>" & _
                                                    "<LINE NAME=""Additional_LineG"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""Yes"" ISINTERNAL=""No"">" & _
                                                    "<ADD>" & _
                                                    "Field:At Beginning:TypFField" & _
                                                    "</ADD>" & _
                                                    "</LINE>" & _
                                                    "<FIELD NAME=""TypFField"" ISMODIFY=""No"" ISFIXED=""No"" ISINITIALIZE=""No"" ISOPTION=""No"" ISINTERNAL=""No"">" & _
                                                    "<USE>Name Field</USE>" & _
                                                    "<SET>$_PrimaryGroup:Ledger:#DSPDispName</SET>" & _
                                                    "<XMLTAG>PrimaryGroup</XMLTAG>" & _
                                                    "</FIELD>" & _
                                                    "<REPORT NAME=""Trial Balance"" ISMODIFY=""Yes"">" & _
                                                    "<ADD>" & _
                                                    "SET: IsLedgerWise :""Yes""" & _
                                                    "</ADD>" & _
                                                    "</REPORT>" & _
                                                    "</TDLMESSAGE>" & _
                                                    "</TDL>" & _
                                                    "</DESC>" & _
                                                    "</BODY>" & _
                                                "</ENVELOPE>"

                TD = Nothing
                ' TD takes whatever Response_TallyRequest returns; if that call throws, the catch
                ' below exits before anything is written.
                TD = Response_TallyRequest()

                ' A failure inside HttpReplace is swallowed so it cannot turn a received response
                ' into a connection error.
                Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                ' The catch covers both building the request and the call. It reports the
                ' exception text, restores Excel screen updating and leaves the form open.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub

            End Try
            ' The path joins the folder text box, a backslash, the name text box and ".xml", so
            ' folder Out and name TB give Out\TB.xml.
            FullFilePath = Txt_ExistingLocation.Text + "\" + Txt_TempName.Text + ".xml"


            Try
                ' A file already at that path is kept as it is: the reply is not written and no
                ' message says so. WriteAllText throws when the folder does not exist, and the
                ' catch below reports that.
                If System.IO.File.Exists(FullFilePath) = False Then
                    System.IO.File.WriteAllText(FullFilePath, TD)
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        ElseIf Rb_ExportXMLToExcel.Checked = True Then

            Try

                ' The grid is emptied first so rows from an earlier import do not mix with this
                ' one; everything later treats the grid as the full result.
                DGV_Display.Rows.Clear()

                STartProgressBar()


                Dim TD As String = Nothing, ComComplieString As String
                GlobalVariable1.RequestXML = Nothing

                Try
                    'Reading Tally data from XML file if imported
                    TD = My.Computer.FileSystem.ReadAllText(tbxml.Text)
                    Try
                        ' Every question mark in the text is removed wherever it appears,
                        ' including inside ledger names and amounts.
                        TD = TD.Replace("?", "")
                    Catch ex As Exception
                    End Try
                    ' HttpReplace failures are ignored here and again just after this block, so
                    ' neither call can stop the import.
                    Try : HttpReplace() : Catch ex As Exception : End Try
                Catch ex As Exception
                    ' A file that cannot be read ends the import with a message; the form stays
                    ' open because Me.Close at the end is skipped.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try : HttpReplace() : Catch ex As Exception : End Try

                ' If TD is Nothing, Regex.Replace throws here, and the empty catch lets execution
                ' reach the emptiness check further down.
                Try
                    ComComplieString = Nothing
                    ComComplieString = TD
                    ' CR/LF pairs are stripped only from this copy. The check below therefore
                    ' matches tags on consecutive lines with one space of indentation, as in
                    ' "<ENVELOPE>", a line break, then " <DSPACCNAME>".
                    ComComplieString = Regex.Replace(ComComplieString, vbCrLf, "")
                    Dim StrG As String = "<ENVELOPE> <DSPACCNAME>"
                    ' When the first account follows the root tag directly, empty PRIMARYGROUP and
                    ' PARENT elements are placed right after <ENVELOPE>, giving that account blank
                    ' group and parent slots. The replacement is made on TD itself, not on the
                    ' stripped copy, so TD keeps its line breaks at this step.
                    If ComComplieString.Contains(StrG) = True Then
                        Try
                            Dim str = TD
                            Dim rgx As Regex = New Regex("<ENVELOPE>", RegexOptions.Compiled)
                            Dim SegReplace As String = rgx.Replace(str, "<ENVELOPE><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT>")
                            TD = SegReplace
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try

                Try
                    ComComplieString = Nothing
                    ComComplieString = TD
                    ComComplieString = Regex.Replace(ComComplieString, vbCrLf, "")
                    ' Repeats the repair for every later account: each "</DSPACCINFO>
                    ' <DSPACCNAME>" boundary gets the two empty elements in between, one pair per
                    ' account when the file had none. Here the result comes from the stripped
                    ' copy, so TD also loses its CR/LF pairs whenever this pattern is found.
                    Dim StrG As String = "</DSPACCINFO> <DSPACCNAME>"
                    If ComComplieString.Contains(StrG) = True Then
                        Try
                            Dim str = ComComplieString
                            Dim rgx As Regex = New Regex("</DSPACCINFO> <DSPACCNAME>", RegexOptions.Compiled)
                            Dim SegReplace As String = rgx.Replace(str, "</DSPACCINFO><PRIMARYGROUP></PRIMARYGROUP><PARENT></PARENT><DSPACCNAME>")
                            TD = SegReplace
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try


                ' In Visual Basic a String compared with = Nothing is also true for an empty
                ' string. Both a null and a zero-length text therefore end the import here,
                ' silently, with the form left open.
                If TD = Nothing Then
                    EndProgressBar()
                    Exit Sub
                Else


                End If

                Try
                    Dim str As String = TD
                    ' Encoded CR/LF pairs and &quot; entities are removed from the raw text, so
                    ' line breaks and double quotes inside values vanish. The longer alternative
                    ' comes first so that a CR+LF pair is removed as one match.
                    Dim rgx1 As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim SegReplace As String = rgx1.Replace(str, "")
                    TD = SegReplace
                Catch ex As Exception

                End Try
                Try
                    ' Character code 5 is not allowed in XML 1.0 text, so it becomes a space
                    ' before loading; left in, it would make the parse below fail.
                    TD = TD.Replace(ChrW(5), " ")
                Catch ex As Exception
                End Try

                'Responsible for splitting Array data when export began
                Try
                    ' The text is parsed from memory first. If that throws, GetNewXMLFile(TD) runs
                    ' and the document is loaded from the test_Db.XML file under pfFolderPath
                    ' instead. A failure there reaches the outer catch, which shows the message
                    ' and exits.
                    Dim doc As New System.Xml.XmlDocument
                    Try
                        doc.Load(New IO.StringReader(TD))
                    Catch ex As Exception
                        GetNewXMLFile(TD)
                        doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                    End Try
                    ' Each list collects one field in document order, and the grid later pairs the
                    ' lists by index alone: the nth entry of every list is taken to belong to the
                    ' nth account name. Position is the only link between an amount and its
                    ' account.
                    Dim StrComNameDummyArrA As New ArrayList()
                    Dim strcomNAMEA As String = Nothing
                    Dim StrParentDummyArrB As New ArrayList()
                    Dim strcomNAMEB As String = Nothing
                    Dim StrPriGrpDummyArr5 As New ArrayList()
                    Dim strcomNAME5 As String = Nothing
                    Dim StrOpDumArr7 As New ArrayList()
                    Dim strOp7 As String = Nothing
                    Dim StrOpDumArr7A As New ArrayList()
                    Dim strOp7A As String = Nothing
                    Dim StrCLDumArr8 As New ArrayList()
                    Dim strCL8 As String = Nothing
                    Dim StrCLDumArr8A As New ArrayList()
                    Dim strCL8A As String = Nothing
                    Dim StrTDumArr9 As New ArrayList()
                    Dim strTr9 As String = Nothing
                    Dim StrTDumArr9A As New ArrayList()
                    Dim strTr9A As String = Nothing
                    ' On a document with a single root, this absolute path matches at most one
                    ' node. The loop runs once when the root is ENVELOPE and not at all otherwise,
                    ' which leaves the grid empty.
                    Dim pfldList As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")


                    For Each pNODE As Xml.XmlNode In pfldList


                        ''Trial Balance Ledgers With Group

                        Dim StrDate As XmlNodeList = pNODE.SelectNodes("DSPACCNAME/DSPDISPNAME")
                        ' Account names come from DSPACCNAME/DSPDISPNAME; their count later
                        ' decides how many grid rows are created.
                        For Each StrD As Xml.XmlNode In StrDate
                            Try
                                strcomNAMEA = CType(StrD.InnerText, String)
                                If strcomNAMEA = "" Then
                                    StrComNameDummyArrA.Add("")
                                Else
                                    StrComNameDummyArrA.Add(strcomNAMEA)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        Dim IntA, IntB As Integer
                        IntA = 0
                        IntB = 0

                        ' PARENT and PRIMARYGROUP are read as direct children of ENVELOPE, the
                        ' level where both the export definitions and the text repairs above put
                        ' them.
                        Dim StrDate1 As XmlNodeList = pNODE.SelectNodes("PARENT")
                        For Each StrD As Xml.XmlNode In StrDate1
                            Try


                                strcomNAMEB = CType(StrD.InnerText, String)
                                If strcomNAMEB = "" Then
                                    StrParentDummyArrB.Add("")
                                Else
                                    StrParentDummyArrB.Add(strcomNAMEB)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        Dim StrDate9 As XmlNodeList = pNODE.SelectNodes("PRIMARYGROUP")
                        For Each StrD9 As Xml.XmlNode In StrDate9
                            Try
                                strcomNAME5 = CType(StrD9.InnerText, String)
                                If strcomNAME5 = "" Then
                                    StrPriGrpDummyArr5.Add("")
                                Else
                                    StrPriGrpDummyArr5.Add(strcomNAME5)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' Opening amounts keep their minus sign because the grid uses it to choose
                        ' a column; the transaction amounts below have it stripped as they are
                        ' collected.
                        Dim strD11 As XmlNodeList = pNODE.SelectNodes("DSPACCINFO/DSPOPAMT/DSPOPAMTA")
                        For Each strD11A As Xml.XmlNode In strD11
                            Try
                                strOp7 = CType(strD11A.InnerText, String)
                                If strOp7 = "" Then
                                    StrOpDumArr7.Add("")
                                Else
                                    StrOpDumArr7.Add(strOp7)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' Every hyphen is removed, so -250.00 is stored as 250.00; whether the
                        ' value sits under DSPDRAMT or DSPCRAMT decides its column.
                        Dim strD22 As XmlNodeList = pNODE.SelectNodes("DSPACCINFO/DSPDRAMT/DSPDRAMTA")
                        For Each strD22A As Xml.XmlNode In strD22
                            Try
                                strTr9 = CType(strD22A.InnerText, String)
                                If strTr9 = "" Then
                                    StrTDumArr9.Add("")
                                Else
                                    strTr9 = strTr9.Replace("-", "")
                                    StrTDumArr9.Add(strTr9)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' Percentages sit beside each amount inside DSPDRAMT and DSPCRAMT and are
                        ' kept exactly as read, sign included.
                        Dim strD44 As XmlNodeList = pNODE.SelectNodes("DSPACCINFO/DSPDRAMT/DSPPERC")
                        For Each strD44A As Xml.XmlNode In strD44
                            Try
                                strCL8 = CType(strD44A.InnerText, String)
                                If strCL8 = "" Then
                                    StrCLDumArr8.Add("")
                                Else
                                    StrCLDumArr8.Add(strCL8)
                                End If
                            Catch ex As Exception
                            End Try
                        Next


                        ' Amounts under DSPCRAMT lose every hyphen in the same way.
                        Dim strD55 As XmlNodeList = pNODE.SelectNodes("DSPACCINFO/DSPCRAMT/DSPCRAMTA")
                        For Each strD55A As Xml.XmlNode In strD55
                            Try
                                strTr9A = CType(strD55A.InnerText, String)
                                If strTr9A = "" Then
                                    StrTDumArr9A.Add("")
                                Else
                                    strTr9A = strTr9A.Replace("-", "")
                                    StrTDumArr9A.Add(strTr9A)
                                End If
                            Catch ex As Exception
                            End Try
                        Next


                        Dim strD66 As XmlNodeList = pNODE.SelectNodes("DSPACCINFO/DSPCRAMT/DSPPERC")
                        For Each strD66A As Xml.XmlNode In strD66
                            Try
                                strCL8A = CType(strD66A.InnerText, String)
                                If strCL8A = "" Then
                                    StrCLDumArr8A.Add("")
                                Else
                                    StrCLDumArr8A.Add(strCL8A)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' Closing amounts, like opening ones, keep their sign for the column
                        ' choice made per row.
                        Dim strD77 As XmlNodeList = pNODE.SelectNodes("DSPACCINFO/DSPCLAMT/DSPCLAMTA")
                        For Each strD77A As Xml.XmlNode In strD77
                            Try
                                strOp7A = CType(strD77A.InnerText, String)
                                If strOp7A = "" Then
                                    StrOpDumArr7A.Add("")
                                Else
                                    StrOpDumArr7A.Add(strOp7A)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                        ' The row count follows the name list only. When another list is shorter,
                        ' its Item call throws for the missing index and the per-cell Try leaves
                        ' that cell empty. Entries past the last name are never shown.
                        Dim DelrowCntA As Integer : DelrowCntA = (StrDate.Count) - 1

                        For R1 As Integer = 0 To DelrowCntA

                            ' The new row is always the last one, so RowCount - 1 addresses it for
                            ' every cell set below.
                            DGV_Display.Rows.Add()
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = StrComNameDummyArrA.Item(R1) : Catch ex As Exception : End Try
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = StrParentDummyArrB.Item(R1) : Catch ex As Exception : End Try
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = StrPriGrpDummyArr5.Item(R1) : Catch ex As Exception : End Try

                            Try

                                ' A value containing a minus goes to column 3 with every hyphen
                                ' dropped; any other value goes to column 4. So -1500.00 becomes
                                ' 1500.00 in column 3, while 2000.00 goes to column 4 unchanged. A
                                ' missing entry throws and leaves both cells empty.
                                If StrOpDumArr7.Item(R1).Contains("-") Then

                                    Dim StrO As String = Nothing
                                    StrO = CType(StrOpDumArr7.Item(R1), String)
                                    StrO = StrO.Replace("-", "")
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(3).Value = StrO

                                Else

                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(4).Value = StrOpDumArr7.Item(R1)

                                End If

                            Catch ex As Exception
                            End Try

                            ' The DSPDRAMT amount and percentage go into columns 5 and 6, and the
                            ' DSPCRAMT ones into 7 and 8, as collected.
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(5).Value = StrTDumArr9.Item(R1) : Catch ex As Exception : End Try
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(6).Value = StrCLDumArr8.Item(R1) : Catch ex As Exception : End Try
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(7).Value = StrTDumArr9A.Item(R1) : Catch ex As Exception : End Try
                            Try : DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = StrCLDumArr8A.Item(R1) : Catch ex As Exception : End Try
                            Try
                                ' With the closing-balance option on, a row whose closing entry is
                                ' empty or Nothing has all eleven cells set to empty, and Continue
                                ' For moves to the next account. The row stays in the grid, so it
                                ' still counts toward RowCount and is pasted as a blank line.
                                If Chk_ClosingBalanceGreaterZero.Checked = True Then
                                    Dim StrCls As String = StrOpDumArr7A.Item(R1)
                                    If StrCls = Nothing Then
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(0).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(1).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(2).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(3).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(4).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(5).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(6).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(7).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(8).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = ""
                                        DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(10).Value = ""
                                        Continue For
                                    End If
                                End If
                                ' Closing amounts are split by sign as opening ones are, into
                                ' column 9 when negative and column 10 otherwise.
                                If StrOpDumArr7A.Item(R1).Contains("-") Then
                                    Dim StrC As String = Nothing
                                    StrC = CType(StrOpDumArr7A.Item(R1), String)
                                    StrC = StrC.Replace("-", "")

                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(9).Value = StrC

                                Else
                                    DGV_Display.Rows.Item(DGV_Display.RowCount - 1).Cells(10).Value = StrOpDumArr7A.Item(R1)
                                End If
                            Catch ex As Exception
                            End Try
                        Next

                    Next
                Catch ex As Exception
                    ' A parse or load failure stops the import with the exception text and leaves
                    ' the form open.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try

                ' A second pass keeps only digits and dots in columns 4 and 5, so "1,234.50 Dr"
                ' becomes "1234.50". Replace drops every copy of a character at once, while For
                ' Each keeps walking the original string. The other columns keep their text.
                Try
                    Dim intR As Integer : intR = DGV_Display.Rows.Count - 1
                    For R1 As Integer = 0 To intR
                        If DGV_Display.Rows(R1).Cells(4).Value IsNot Nothing Then
                            DGV_Display.Rows(R1).Cells(4).Value = DGV_Display.Rows(R1).Cells(4).Value.ToString.Replace("-", "")
                            Dim StrO As String = DGV_Display.Rows(R1).Cells(4).Value


                            If Not StrO = Nothing Then

                                For Each ch As Char In StrO
                                    Select Case ch
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            'allowed
                                        Case Else
                                            StrO = StrO.Replace(ch, String.Empty)
                                    End Select
                                Next

                            End If
                            DGV_Display.Rows(R1).Cells(4).Value = StrO

                        End If

                        If DGV_Display.Rows(R1).Cells(5).Value IsNot Nothing Then


                            Dim StrO As String = DGV_Display.Rows(R1).Cells(5).Value

                            If Not StrO = Nothing Then

                                For Each ch As Char In StrO
                                    Select Case ch
                                        Case "."c, "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                                            'allowed
                                        Case Else
                                            StrO = StrO.Replace(ch, String.Empty)
                                    End Select
                                Next

                            End If
                            DGV_Display.Rows(R1).Cells(5).Value = StrO
                        End If

                    Next

                Catch ex As Exception
                End Try
                ' This alignment affects only the form's display; the sheet gets its own alignment
                ' later.
                DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                ' The activity-log values are stored in GlobalVariable1 before
                ' TCAAT_AddTo_Table(1) runs. Each Excel read sits in its own Try, so with no
                ' active workbook the earlier value stays.
                GFName = "Trans_Ledger"
                Try : GetCompanyName() : Catch ex As Exception : End Try
                GlobalVariable1.ALgReActualFuncName = GFName
                GlobalVariable1.ALgReFirstFld = GlobalVariable1.gReFirstFld : GlobalVariable1.ALgReSecFld = GlobalVariable1.gReSecFld
                Try : GlobalVariable1.ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name : Catch ex As Exception : End Try
                Try : GlobalVariable1.ActivityLogWrkShtName = (Globals.ThisAddIn.Application.ActiveSheet).Name : Catch ex As Exception : End Try
                Try : GlobalVariable1.ActivityLogFilePath = (Globals.ThisAddIn.Application.ActiveWorkbook.FullName) : Catch ex As Exception : End Try
                GlobalVariable1.ALgReintFld = "Ledgers with Groups"

                TCAAT_AddTo_Table(1)

                ' Rows blanked by the closing-balance option still count toward RowCount here.
                If DGV_Display.RowCount = 0 Then
                    EndProgressBar()
                    MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                Else

                    Dim NewSheetCount As Object
                    ' Worksheets.Add with the active sheet as its After argument places the new
                    ' sheet right after that sheet and makes it active. Everything below relies on
                    ' this, because it addresses ActiveSheet.
                    NewSheetCount = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                    Dim SetName As String = "TB_LedgerWithGroups"
                    Try
                        ' If ListOfSheetNames or the rename throws, the sheet keeps the name Excel
                        ' gave it and the export goes on.
                        Dim GetNewName As String = ListOfSheetNames(SetName)
                        Globals.ThisAddIn.Application.ActiveSheet.Name = GetNewName
                    Catch
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    'Copy and paste from DGV to Excel Worksheet
                    '******************************************

                    Dim intR As Integer : intR = DGV_Display.Columns.Count - 1
                    For R1 As Integer = 0 To intR
                        ' Row 1 takes the grid's header texts, one per grid column, in grid order.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, R1 + 1) = DGV_Display.Columns.Item(R1).HeaderText.ToString
                    Next


                    Dim oSheet = Globals.ThisAddIn.Application.ActiveSheet
                    Dim misValue As Object = System.Reflection.Missing.Value

                    With oSheet
                        .Range("A1", misValue).EntireRow.Font.Bold = True

                        ' The data moves through the clipboard. Copying without header text and
                        ' selecting every cell yields tab-separated rows as Unicode text, which
                        ' Paste spreads over the selected block. Whatever was on the clipboard
                        ' before is replaced and then cleared.
                        DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                        DGV_Display.SelectAll()
                        Dim strCopy As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                        Clipboard.SetText(strCopy, TextDataFormat.UnicodeText)

                        ' The target block starts at A2, under the headers, and ends at row
                        ' RowCount + 1, so 40 grid rows fill rows 2 to 41. Its last column is
                        ' whatever ConvertToLetter returns for ColumnCount.
                        .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()

                        .Paste()
                        Clipboard.Clear()
                    End With
                    releaseObject1(oSheet)


                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes fixes the split above it, keeping
                    ' the header row in view while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter


                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Dim ColA As Object
                    ' Autofit can make long text columns very wide, so any column over 80 is
                    ' capped at 80 and set to wrap instead.
                    For ColA = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColA + 1).entirecolumn.select
                        If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                            Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColA + 1).entirecolumn.WrapText = True
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, ColA + 1).select
                    Next


                    ' Number styles are tied to grid positions: grid column n lands in sheet
                    ' column n+1, so amount columns 3, 4, 5, 7, 9 and 10 become D, E, F, H, J and
                    ' K. These styles are applied before optional columns are deleted, and
                    ' whole-column deletion carries each format along with its column.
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
                        ' Columns G and I, grid columns 6 and 8, get a percent format, which
                        ' displays the stored value times 100, so 0.1234 shows as 12.34%.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:I").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "0.00%"
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Try

                        ' Columns 4 to 11, D through K, are right-aligned, overriding the left
                        ' alignment set on the used range above; Application.Cells refers to the
                        ' active sheet.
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

                        Globals.ThisAddIn.Application.Cells(1, 1).select
                    Catch ex As Exception
                    End Try

                    FreezeHeaderRow()


                    ' Each option below keeps its columns when checked. When an option is
                    ' unchecked, its headers are looked up in row 1 and their whole columns
                    ' deleted, so later column letters depend on which boxes are ticked.
                    If Chk_ShowOpBal.Checked = True Then

                    Else

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                            ' Screen updating is switched off here and turned back on only at the
                            ' end of the branch, or in its catch.
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            ' The scan runs from column 50 down to 1 so that a deletion shifts
                            ' only columns already checked. Going left to right, the column after
                            ' a deleted one would slide into the checked position and be missed.
                            ' Headers beyond column 50 are never examined.
                            For i As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Op_Debit" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Op_Credit" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                            Next

                        Catch ex As Exception
                        End Try

                    End If

                    If Chk_ShowClBal.Checked = True Then

                    Else
                        ' The closing-balance columns are removed with the same right-to-left scan
                        ' when their box is unchecked.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For i As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cls_Debit" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cls_Credit" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                            Next
                        Catch ex As Exception
                        End Try
                    End If

                    If Chk_ShowTrans.Checked = True Then

                    Else
                        ' The transaction amount columns follow the same pattern.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For i As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Trans_Debit" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Trans_Credit" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                            Next

                        Catch ex As Exception
                        End Try
                    End If

                    If Chk_Percentage.Checked = True Then

                    Else


                        ' The two percentage columns follow the same pattern.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For i As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Trans_Dr_Perc" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Trans_Cr_Perc" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                            Next


                        Catch ex As Exception
                        End Try


                    End If

                    If Chk_Parent.Checked = True Then

                    Else


                        ' The Parent column is removed unless its box is checked; the sort below
                        ' tests the same box to find the primary group's letter.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For i As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Parent" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()

                                End If

                            Next

                        Catch ex As Exception
                        End Try


                    End If


                    If Chk_PriGroup.Checked = True Then

                    Else

                        ' When this column is removed, the sort below also skips its primary-group
                        ' key, because it checks this same box.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            For i As Integer = 50 To 1 Step -1
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Primary_Group" Then

                                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()

                                    Globals.ThisAddIn.Application.Selection.Delete()
                                End If

                            Next

                        Catch ex As Exception
                        End Try
                    End If
                    Globals.ThisAddIn.Application.Cells(1, 1).select


                    EndProgressBar()


                    Try
                        ' The fallback file used after a failed in-memory parse is removed once
                        ' the sheet is built; a failed delete is ignored.
                        If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") = True Then _
                            System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                    Catch ex As Exception
                    End Try


                    Try
                        ' On the new sheet this call switches the filter on from A1. It has to run
                        ' before sorting, because the sort goes through the worksheet's
                        ' AutoFilter.Sort. With no filter that property is Nothing, the sort block
                        ' throws and its catch leaves the rows unsorted.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try


                    '******************************************
                    Try
                        ' Failures in these helpers are ignored; the sort below addresses columns
                        ' by letter, not by header, so renamed headers do not affect it.
                        HormoniseColName() : HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Try
                        EmptyRows()
                    Catch ex As Exception
                    End Try

                    Try

                        ' The used range is taken to start at A1, so its row count is also the
                        ' last row; 41 used rows give keys spanning rows 2 to 41. The $ signs are
                        ' stripped from the address before it is selected.
                        Dim activeSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Dim rngstring As String = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address
                        Dim CountRows As Integer : CountRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        rngstring = rngstring.Replace("$", "")
                        Globals.ThisAddIn.Application.ActiveSheet.Range(rngstring).Select()
                        ' Old sort fields are cleared first so keys from an earlier sort cannot
                        ' stay ahead of the new ones.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(activeSheet).AutoFilter.Sort.SortFields.Clear()

                        Try
                            If Chk_PriGroup.Checked = True Then


                                ' Sort fields take effect in the order they are added, so rows are
                                ' ordered by primary group, then parent, then column A. The
                                ' primary group sits in column B when the parent column was
                                ' deleted, and in column C otherwise.
                                Dim PriCol As String = If(Chk_Parent.Checked = True, "C", "B")
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(activeSheet).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(PriCol & "2:" & PriCol & CountRows), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:= _
                                Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            ' When Parent survives it is column B, right after column A. Because
                            ' it is added after the primary-group key, it only orders rows within
                            ' each group.
                            If Chk_Parent.Checked = True Then

                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(activeSheet).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:B" & CountRows), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:= _
                                Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

                            End If
                        Catch ex As Exception
                        End Try

                        ' Column A is always the last key and orders rows that share group and
                        ' parent.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(activeSheet).AutoFilter.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & CountRows), SortOn:=Microsoft.Office.Interop.Excel.XlSortOn.xlSortOnValues, Order:= _
                        Microsoft.Office.Interop.Excel.XlSortOrder.xlAscending, DataOption:=Microsoft.Office.Interop.Excel.XlSortDataOption.xlSortNormal)

                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(activeSheet).AutoFilter.Sort
                            ' Header xlYes keeps row 1 out of the sort and MatchCase False ignores
                            ' letter case; Apply runs the sort with the keys added above.
                            .Header = Microsoft.Office.Interop.Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                            .SortMethod = Microsoft.Office.Interop.Excel.XlSortMethod.xlPinYin
                            .Apply()
                        End With


                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                    ' Alerts and screen updating are restored before control returns to the user.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True

                End If

            Catch ex As Exception
                ' Any error not handled inside the branch lands here. Alerts and screen updating
                ' are restored and the message shown, then execution falls through to Me.Close.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            ' The form closes both after success and after the catch above; the earlier Exit Sub
            ' paths skip this line and leave it open.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If

    End Sub
End Class
