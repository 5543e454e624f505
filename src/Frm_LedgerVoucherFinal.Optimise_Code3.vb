' Cleans the voucher XML held in responseFromTallyServer with string and regex replacements, then
' parses it into an XmlDocument, falling back to a file written by GetNewXMLFile when parsing the
' text fails. The values under each ENVELOPE are gathered into parallel ArrayLists that are read
' back by the same index. Each index becomes one row of DGV_LedVch_Summary2, and rows are added
' only for checked voucher types that occur in the data. The cleaning must finish before the load,
' because the parser sees only the final text. Along the way it overwrites responseFromTallyServer
' and Ledger and adds and deletes an Excel sheet.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code3()
        Dim str As String = Nothing
        str = RTxt_XML2.Text
        str = responseFromTallyServer
        ' Copies the uncleaned response to the clipboard; it is cleared again further down.
        Clipboard.SetText(str)
        ' The first argument (Before) is omitted, so the new sheet goes after the sheet named like
        ' the active one; Excel makes an added sheet the active one.
        Dim excelBook1 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Try
            Try
                ' Carriage returns and line feeds become spaces, so the exact-text matches below
                ' see space-separated tags.
                str = str.Replace(vbCr, " ")
            Catch ex As Exception
            End Try
            Try
                str = str.Replace(vbLf, " ")
            Catch ex As Exception
            End Try
            If str.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                ' Empty date elements are dropped so they add no entry to CALDATE and no pass of
                ' the row loop.
                str = str.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            End If
            If str.Contains("</DSPVCHCRAMT>") = True Then
                ' An empty narration element is placed after every credit amount, so each voucher
                ' yields a VCHLEDNARREXPLOSION node and NarrArr stays aligned by index.
                str = str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If
            If str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                ' Where a real narration follows after exactly six spaces, the inserted empty one
                ' is removed, leaving one narration per credit amount.
                str = str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            End If
        Catch ex As Exception
        End Try
        responseFromTallyServer = str
        Try
            ' Strips every double quote and trims the ends.
            responseFromTallyServer = responseFromTallyServer.Replace("" & Chr(34) & "", "").Trim
        Catch ex As Exception
        End Try
        Try
            Clipboard.Clear()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' DisplayAlerts is off only around the delete, so Excel does not ask for confirmation.
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
        ' In Visual Basic, comparing a String to Nothing is also true for an empty string, so the
        ' regex step runs only on non-empty text.
        If responseFromTallyServer = Nothing Then
        Else
            Try
                Dim inputText As String = responseFromTallyServer
                ' Removes encoded CR/LF sequences in any order and the &quot; entity.
                Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim objRegex As New Regex(pattern, RegexOptions.Compiled)
                Dim outputText As String = objRegex.Replace(inputText, "")
                responseFromTallyServer = outputText
            Catch ex As Exception
            End Try
        End If
        Try
            ' Chr(5) is a control character that XML 1.0 does not allow, so Load would throw on
            ' it.
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
        Catch ex As Exception
        End Try


        Try
            Dim xmlDoc As New XmlDocument()
            Try
                xmlDoc.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                ' When the in-memory text cannot be parsed, GetNewXMLFile receives it and the
                ' document is loaded from test_Db.XML under pfFolderPath instead.
                GetNewXMLFile(responseFromTallyServer)
                xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
            End Try

            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception
            End Try

            ' The absolute path selects the root element only when it is ENVELOPE, so this list
            ' holds at most one node.
            Dim prodColorNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")


            Dim strdate As String = Nothing
            ' These lists are declared outside the envelope loop, so entries from every envelope
            ' share one index sequence.
            Dim CALDATE As New ArrayList
            Dim straccname As String = Nothing
            Dim EACCName As New ArrayList
            Dim strvchtype As String = Nothing
            Dim EVchTypeName As New ArrayList
            Dim strvchno As String = Nothing
            Dim EVchNo As New ArrayList
            Dim strvchdramt As String = Nothing
            Dim EVchDrAmt As New ArrayList
            Dim strvchcramt As String = Nothing
            Dim EVchCrAmt As New ArrayList
            Dim strNarr As String = Nothing
            Dim NarrArr As New ArrayList

            For Each nodee1 As XmlNode In prodColorNodes
                Dim bcheckerror1 As Integer = 0

                For Each node1 As XmlNode In nodee1.SelectNodes("DSPVCHDATE")
                    Try
                        strdate = node1.InnerText
                        ' The date is kept as the literal text CDate('...'); it is not converted
                        ' to a Date.
                        strdate = "CDate('" & strdate & "')"
                        CALDATE.Add(strdate)
                    Catch ex As Exception
                    End Try
                Next
                For Each node2 As XmlNode In nodee1.SelectNodes("DSPVCHLEDACCOUNT")
                    Try
                        straccname = node2.InnerText
                        EACCName.Add(straccname)
                    Catch ex As Exception
                    End Try
                Next
                For Each node3 As XmlNode In nodee1.SelectNodes("DSPVCHTYPE")
                    Try
                        If node3.InnerText <> "" Then
                            strvchtype = node3.InnerText
                        Else
                            ' An empty voucher type is stored as "-" so that the list still gains
                            ' an entry at this index.
                            strvchtype = "-"
                        End If
                        EVchTypeName.Add(strvchtype)
                    Catch ex As Exception
                    End Try
                Next
                For Each node4 As XmlNode In nodee1.SelectNodes("DSPEXPLVCHNUMBER")
                    Try
                        If node4.InnerText <> "" Then
                            strvchno = node4.InnerText
                            ' Drops the first six characters, then the last character after
                            ' trimming. For example, "123456789Z" becomes "789". Text shorter than
                            ' six characters throws, and no entry is added for that node.
                            strvchno = strvchno.Remove(0, 6)
                            strvchno = strvchno.Trim().Remove(strvchno.Trim().Length - 1)
                        Else
                            strvchno = "-"
                        End If

                        EVchNo.Add(strvchno)
                    Catch ex As Exception
                    End Try
                Next
                For Each node5 As XmlNode In nodee1.SelectNodes("DSPVCHDRAMT")
                    Try
                        strvchdramt = node5.InnerText
                        ' Minus signs are stripped from debit amounts only; credit amounts are
                        ' kept as given.
                        strvchdramt = strvchdramt.Replace("-", "")
                        EVchDrAmt.Add(strvchdramt)
                    Catch ex As Exception
                    End Try
                Next
                For Each node6 As XmlNode In nodee1.SelectNodes("DSPVCHCRAMT")
                    Try
                        strvchcramt = node6.InnerText
                        EVchCrAmt.Add(strvchcramt)
                    Catch ex As Exception
                    End Try
                Next

                ' With the box unchecked, NarrArr stays empty and each narration cell is left
                ' blank by the caught index error.
                If Chk_Narration2.Checked = True Then
                    Try
                        For Each node7 As XmlNode In nodee1.SelectNodes("VCHLEDNARREXPLOSION")
                            Try
                                If node7.InnerText <> "" Then
                                    strNarr = node7.InnerText
                                Else
                                    strNarr = "-"
                                End If
                                NarrArr.Add(strNarr)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                End If

                ' A checked type adds a full set of rows if it appears anywhere in EVchTypeName.
                ' For example, two checked types that are both present add two rows per date. In
                ' each set, column 3 is filled only where the row's own type matches.
                For i = 0 To Chk_Ext_VchType2.CheckedItems.Count - 1
                    If EVchTypeName.Contains(Chk_Ext_VchType2.CheckedItems(i).ToString) Then
                        ' The row count comes from this envelope's date nodes, while p_count
                        ' indexes the lists built from all envelopes.
                        For p_count = 0 To nodee1.SelectNodes("DSPVCHDATE").Count - 1
                            DGV_LedVch_Summary2.Rows.Add()
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = CALDATE(p_count)
                            Catch ex As Exception
                            End Try
                            Try
                                ' Ledger itself is overwritten with &amp; decoded to & on every
                                ' row.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = EACCName(p_count)
                            Catch ex As Exception
                            End Try
                            Try
                                ' Rows for other types stay in the set with column 3 blank.
                                If EVchTypeName(p_count) = Chk_Ext_VchType2.CheckedItems(i).ToString Then
                                    DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = EVchTypeName(p_count)
                                Else
                                    DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = ""
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = EVchNo(p_count)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = EVchDrAmt(p_count)
                            Catch ex As Exception
                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = EVchCrAmt(p_count)
                            Catch ex As Exception
                            End Try
                            Try
                                ' A missing narration at this index throws, which is caught, so
                                ' the cell stays empty.
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = NarrArr(p_count)
                            Catch ex As Exception
                            End Try
                        Next

                    Else
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub


End Class
