' Cleans the XML text held in responseFromTallyServer, parses it, and adds rows to
' DGV_LedVch_Summary2 for each voucher type ticked in Chk_Ext_VchType2. The text is normalised in
' several passes and written back to that field before parsing. If parsing fails, the document is
' loaded from a file instead. Each tag under the ENVELOPE root is read into its own list, and each
' row pairs the j-th item of every list, so the columns line up only while each entry has one of
' each tag.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is never cleared here, so each call adds more rows.
    ''' </summary>
    Private Sub Optimise_Code11()
        Dim xmlText As String = Nothing
        xmlText = RTxt_XML2.Text
        xmlText = responseFromTallyServer
        Clipboard.SetText(xmlText)
        ' Adding a sheet after the active one makes the new sheet active, so the later
        ' ActiveSheet.Delete removes this new sheet.
        Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
        Try
            Try
                ' Line breaks become spaces, which produces the spacing that the narration pattern
                ' below matches.
                xmlText = xmlText.Replace(vbCr, " ")
            Catch ex As Exception
            End Try
            Try
                xmlText = xmlText.Replace(vbLf, " ")
            Catch ex As Exception
            End Try
            ' Empty date elements are dropped because the number of date nodes sets how many rows
            ' are added.
            If xmlText.Contains("<DSPVCHDATE></DSPVCHDATE>") Then xmlText = xmlText.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            ' An empty narration element goes after every credit amount, so an entry without a
            ' narration still yields a node and narrationList stays in step.
            If xmlText.Contains("</DSPVCHCRAMT>") Then xmlText = xmlText.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            ' Where a real narration follows after exactly six spaces, the empty element added
            ' just above is removed again. Any other spacing leaves both nodes.
            If xmlText.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then xmlText = xmlText.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
        Catch ex As Exception
        End Try
        responseFromTallyServer = xmlText
        Try
            responseFromTallyServer = responseFromTallyServer.Replace("""", "").Trim()
        Catch ex As Exception
        End Try
        Try
            Clipboard.Clear()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
        ' In Visual Basic, comparing a String with Nothing is also true for an empty string, so
        ' empty text skips this cleanup.
        If responseFromTallyServer = Nothing Then
        Else
            Try
                Dim inputText As String = responseFromTallyServer
                ' The entities are removed, not converted, so multi-line values are joined with
                ' nothing between them; "A&#13;&#10;B" becomes "AB".
                Dim entityRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cleanedText As String = entityRegex.Replace(inputText, "")
                responseFromTallyServer = cleanedText
            Catch ex As Exception
            End Try
        End If
        Try
            responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
        Catch ex As Exception
        End Try
        Try
            Dim xmlDoc As New XmlDocument()
            Try
                ' On any parse error, the text is passed to GetNewXMLFile and the document is
                ' loaded from test_Db.XML under GlobalVariable1.pfFolderPath.
                xmlDoc.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                GetNewXMLFile(responseFromTallyServer)
                xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception
            End Try
            ' This absolute path matches only a document element named ENVELOPE, so the loop runs
            ' once or not at all. The tag queries inside select direct children only.
            Dim envelopeNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim vchDate As String = Nothing
            Dim dateList As New ArrayList()
            Dim ledAccount As String = Nothing
            Dim ledAccountList As New ArrayList()
            Dim vchType As String = Nothing
            Dim vchTypeList As New ArrayList()
            Dim vchNumber As String = Nothing
            Dim vchNumberList As New ArrayList()
            Dim drAmount As String = Nothing
            Dim drAmountList As New ArrayList()
            Dim crAmount As String = Nothing
            Dim crAmountList As New ArrayList()
            Dim narration As String = Nothing
            Dim narrationList As New ArrayList()
            For Each envelopeNode As XmlNode In envelopeNodes
                Dim dateNodes As XmlNodeList = envelopeNode.SelectNodes("DSPVCHDATE")
                For Each dateNode As XmlNode In dateNodes
                    Try
                        vchDate = dateNode.InnerText
                        ' The value is wrapped as text rather than converted, so X becomes
                        ' CDate('X').
                        vchDate = "CDate('" & vchDate & "')"
                        dateList.Add(vchDate)
                    Catch ex As Exception
                    End Try
                Next
                Dim ledNodes As XmlNodeList = envelopeNode.SelectNodes("DSPVCHLEDACCOUNT")
                For Each ledNode As XmlNode In ledNodes
                    Try
                        ledAccount = ledNode.InnerText
                        ledAccountList.Add(ledAccount)
                    Catch ex As Exception
                    End Try
                Next
                Dim typeNodes As XmlNodeList = envelopeNode.SelectNodes("DSPVCHTYPE")
                For Each typeNode As XmlNode In typeNodes
                    Try
                        If typeNode.InnerText <> "" Then
                            vchType = typeNode.InnerText
                        Else
                            ' "-" fills empty values so the entry still takes its index position.
                            vchType = "-"
                        End If
                        vchTypeList.Add(vchType)
                    Catch ex As Exception
                    End Try
                Next
                Dim numberNodes As XmlNodeList = envelopeNode.SelectNodes("DSPEXPLVCHNUMBER")
                For Each numberNode As XmlNode In numberNodes
                    Try
                        If numberNode.InnerText <> "" Then
                            vchNumber = numberNode.InnerText
                            ' Drops six leading characters, then trims and drops the last one;
                            ' "ABCDEF 123X" gives " 123X", then "123X", then "123". Shorter values
                            ' throw, and nothing is added for that node.
                            vchNumber = vchNumber.Remove(0, 6)
                            vchNumber = vchNumber.Trim().Remove(vchNumber.Trim().Length - 1)
                        Else
                            vchNumber = "-"
                        End If
                        vchNumberList.Add(vchNumber)
                    Catch ex As Exception
                    End Try
                Next
                Dim drNodes As XmlNodeList = envelopeNode.SelectNodes("DSPVCHDRAMT")
                For Each drNode As XmlNode In drNodes
                    Try
                        drAmount = drNode.InnerText
                        ' Minus signs are stripped from debit amounts only.
                        drAmount = drAmount.Replace("-", "")
                        drAmountList.Add(drAmount)
                    Catch ex As Exception
                    End Try
                Next
                Dim crNodes As XmlNodeList = envelopeNode.SelectNodes("DSPVCHCRAMT")
                For Each crNode As XmlNode In crNodes
                    Try
                        crAmount = crNode.InnerText
                        crAmountList.Add(crAmount)
                    Catch ex As Exception
                    End Try
                Next
                ' When Chk_Narration2 is unticked, narrationList stays empty and the column 7
                ' cells are left blank by the caught lookup.
                If Chk_Narration2.Checked Then
                    Try
                        Dim narrNodes As XmlNodeList = envelopeNode.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each narrNode As XmlNode In narrNodes
                            Try
                                If narrNode.InnerText <> "" Then
                                    narration = narrNode.InnerText
                                Else
                                    narration = "-"
                                End If
                                narrationList.Add(narration)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                End If
                ' Each ticked type found anywhere in this envelope adds one row per date node.
                ' With types Sales, Payment, Sales and only Sales ticked, three rows are added and
                ' their type cells read Sales, blank, Sales. Two ticked types that are both
                ' present add the rows twice.
                For i As Integer = 0 To Chk_Ext_VchType2.CheckedItems.Count - 1
                    If vchTypeList.Contains(Chk_Ext_VchType2.CheckedItems(i).ToString()) Then
                        For j As Integer = 0 To dateNodes.Count - 1
                            DGV_LedVch_Summary2.Rows.Add()
                            Try
                                ' Each cell has its own Try, so a lookup past the end of a shorter
                                ' list leaves only that cell empty.
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = dateList(j)
                            Catch ex As Exception
                            End Try
                            Try
                                ' Every row shows the same Ledger value, and the decoded text is
                                ' written back to the field.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = ledAccountList(j)
                            Catch ex As Exception
                            End Try
                            Try
                                ' The type cell is filled only when this entry's type equals the
                                ' ticked type being processed.
                                If vchTypeList(j) = Chk_Ext_VchType2.CheckedItems(i).ToString() Then
                                    DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = vchTypeList(j)
                                Else
                                    DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = ""
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = vchNumberList(j)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = drAmountList(j)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = crAmountList(j)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = narrationList(j)
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
