' Converts an XML voucher response, held in the form's responseFromTallyServer field, into rows of
' the DGV_LedVch_Summary2 grid. The text is first patched so that each credit amount is paired
' with a narration element. Control characters, quotes and encoded line breaks are then removed
' before the text is parsed. Values of each element kind are gathered into parallel lists under
' the root envelope. Row i of the grid takes item i of each list, so the lists must stay aligned
' with the date entries.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_LedgerVoucherFinal
    Inherits Form

    Private Sub Optimise_Code13()
        Dim responseFromTallyServer1 As String = Nothing
        responseFromTallyServer1 = RTxt_XML2.Text

        responseFromTallyServer1 = responseFromTallyServer

        Clipboard.SetText(responseFromTallyServer1)
        ' Adds a worksheet before the active sheet in the active Excel workbook; the new sheet
        ' becomes active and is deleted again further down.
        Dim obj As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Try
            Try
                ' Line breaks become spaces, so the exact six-space gap matched below depends on
                ' this step running first.
                responseFromTallyServer1 = responseFromTallyServer1.Replace(vbCr, " ")
            Catch ex As Exception
            End Try
            Try
                responseFromTallyServer1 = responseFromTallyServer1.Replace(vbLf, " ")
            Catch ex As Exception
            End Try

            ' Empty date elements are dropped so they do not produce grid rows.
            If responseFromTallyServer1.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                responseFromTallyServer1 = responseFromTallyServer1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")

            End If
            If responseFromTallyServer1.Contains("</DSPVCHCRAMT>") Then
                ' Every closing credit tag gets an empty narration element after it, so the
                ' narration list gets one entry per credit amount.
                responseFromTallyServer1 = responseFromTallyServer1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If

            ' Where a real narration already follows the credit tag after exactly six spaces, the
            ' empty narration just inserted is removed again, so that credit keeps only its real
            ' narration.
            If responseFromTallyServer1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                responseFromTallyServer1 = responseFromTallyServer1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")

            End If
        Catch ex As Exception
        End Try
        ' The patched text is written back to the field, and every later step works on the field.
        responseFromTallyServer = responseFromTallyServer1
        Try
            ' Every double-quote character is removed from the text, then the text is trimmed.
            responseFromTallyServer = responseFromTallyServer.Replace(ControlChars.Quote, "").Trim()
        Catch ex As Exception
        End Try

        Try
            Clipboard.Clear()
        Catch ex As Exception

        End Try

        Try
            ' With alerts off, Excel deletes the sheet without asking for confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try

        ' In Visual Basic a string equals Nothing when it is Nothing or empty, so the regex step
        ' is skipped in both cases.
        If responseFromTallyServer = Nothing Then

        Else
            Try
                Dim input As String = responseFromTallyServer
                ' Removes the encoded carriage-return and line-feed entities and the encoded quote
                ' entity as literal text before parsing.
                Dim r As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = r.Replace(input, "")
                responseFromTallyServer = result
            Catch ex As Exception
            End Try
        End If
        Try
            ' ChrW(5) is a control character that XML 1.0 does not allow, so it is turned into a
            ' space before the load.
            responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
        Catch ex As Exception
        End Try

        Try
            Dim doc1 As New XmlDocument()

            Try
                doc1.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                ' If the string cannot be parsed, the response is passed to GetNewXMLFile and the
                ' file at this fixed path is loaded instead.
                GetNewXMLFile(responseFromTallyServer)
                doc1.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            Try
                ' This runs after the document is loaded, so it changes only the field and not the
                ' parsed nodes.
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception
            End Try

            ' An absolute path from the document element matches only the root when it is named
            ' ENVELOPE, so the loop below runs at most once.
            Dim nodes1 As XmlNodeList = doc1.DocumentElement.SelectNodes("/ENVELOPE")
            Dim dsplvchdate As String = Nothing
            Dim lstdsplvchdate As New ArrayList
            Dim dsplvchaccount As String = Nothing
            Dim lstdsplvchaccount As New ArrayList
            Dim dsplvchtype As String = Nothing
            Dim lstdsplvchtype As New ArrayList
            Dim dspvchnumber As String = Nothing
            Dim lstdspvchnumber As New ArrayList
            Dim dsplvchamt_Debit As String = Nothing
            Dim lstdsplvchamt_Debit As New ArrayList
            Dim dsplvchamt_Credit As String = Nothing
            Dim lstdsplvchamt_Credit As New ArrayList
            Dim dsplvchamt_explosion As String = Nothing
            Dim lstdsplvchamt_explosion As New ArrayList


            For Each nde1 As XmlNode In nodes1
                Dim k As Integer = 0
#Region "Dsplvchdate  "
                Dim nodetrans1 As XmlNodeList = nde1.SelectNodes("DSPVCHDATE")

                For Each nodeChild1 As XmlNode In nodetrans1
                    Try
                        dsplvchdate = nodeChild1.InnerText
                        ' The cell gets literal text in the form CDate('…') rather than a date
                        ' value.
                        dsplvchdate = "CDate('" + dsplvchdate + "')"
                        lstdsplvchdate.Add(dsplvchdate)

                    Catch
                    End Try
                Next
#End Region

#Region "DSPVCHLEDACCOUNT "
                Dim nodetrans2 As XmlNodeList = nde1.SelectNodes("DSPVCHLEDACCOUNT")

                For Each nodeChild2 As XmlNode In nodetrans2
                    Try
                        dsplvchaccount = nodeChild2.InnerText
                        lstdsplvchaccount.Add(dsplvchaccount)

                    Catch
                    End Try
                Next
#End Region

#Region "Dsplvchtype  "
                Dim nodetrans3 As XmlNodeList = nde1.SelectNodes("DSPVCHTYPE")
                For Each nodeChild3 As XmlNode In nodetrans3
                    Try
                        ' An empty voucher type is shown as "-".
                        If nodeChild3.InnerText = "" Then
                            dsplvchtype = "-"
                        Else
                            dsplvchtype = nodeChild3.InnerText
                        End If
                        lstdsplvchtype.Add(dsplvchtype)
                    Catch
                    End Try
                Next
#End Region

#Region "Dsplvchnumber"
                Dim nodetrans4 As XmlNodeList = nde1.SelectNodes("DSPEXPLVCHNUMBER")

                For Each nodeChild4 As XmlNode In nodetrans4
                    Try
                        If nodeChild4.InnerText <> "" Then
                            dspvchnumber = nodeChild4.InnerText
                            ' Drops the first six characters, then trims and drops the last one.
                            ' For example, "ABCDEF 42X" becomes " 42X", then "42X", then "42".
                            ' Text shorter than six characters throws here, the exception is
                            ' caught, and no entry is added for that node.
                            dspvchnumber = dspvchnumber.Remove(0, 6)
                            dspvchnumber = dspvchnumber.Trim().Remove(dspvchnumber.Trim().Length - 1)
                        Else
                            dspvchnumber = "-"
                        End If
                        lstdspvchnumber.Add(dspvchnumber)
                    Catch
                    End Try
                Next
#End Region

#Region "Dsplvchamt Mailing detail2 "
                Dim nodetrans6 As XmlNodeList = nde1.SelectNodes("DSPVCHDRAMT")
                For Each nodeChild6 As XmlNode In nodetrans6
                    Try
                        dsplvchamt_Debit = nodeChild6.InnerText
                        ' Removes every minus sign, so "-1500.00" is stored as "1500.00".
                        dsplvchamt_Debit = dsplvchamt_Debit.Replace("-", "")
                        lstdsplvchamt_Debit.Add(dsplvchamt_Debit)
                    Catch
                    End Try
                Next

                Dim nodetrans7 As XmlNodeList = nde1.SelectNodes("DSPVCHCRAMT")
                For Each nodeChild7 As XmlNode In nodetrans7
                    Try
                        dsplvchamt_Credit = nodeChild7.InnerText
                        lstdsplvchamt_Credit.Add(dsplvchamt_Credit)
                    Catch
                    End Try
                Next

#End Region

#Region "Vchlednarr explosion"
                ' Narrations are collected only when the checkbox is ticked. Otherwise the list
                ' stays empty and column 7 is left blank through the caught index error.
                If Chk_Narration2.Checked = True Then
                    Try
                        Dim nodetrans5 As XmlNodeList = nde1.SelectNodes("VCHLEDNARREXPLOSION")

                        For Each nodeChild5 As XmlNode In nodetrans5
                            Try
                                If nodeChild5.InnerText <> "" Then
                                    dsplvchamt_explosion = nodeChild5.InnerText
                                Else
                                    dsplvchamt_explosion = "-"
                                End If
                                lstdsplvchamt_explosion.Add(dsplvchamt_explosion)
                            Catch
                            End Try
                        Next

                    Catch ex As Exception
                    End Try
                End If

#End Region

                ' One grid row is added per date element. Each column reads item i of its list,
                ' and a list shorter than i leaves that cell empty because the index error is
                ' caught.
                For i = 0 To nodetrans1.Count - 1
                    DGV_LedVch_Summary2.Rows.Add()
#Region " Date "
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = lstdsplvchdate(i)
                    Catch ex As Exception
                    End Try
#End Region
#Region " Voucher "
                    Try
                        ' The same Ledger value, with "&amp;" decoded, goes into column 1 of every
                        ' row.
                        Ledger = Ledger.Replace("&amp;", "&")
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger.ToString()
                    Catch ex As Exception
                    End Try
#End Region
#Region " Ledger "
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = lstdsplvchaccount(i)
                    Catch ex As Exception
                    End Try
#End Region

#Region " Type "
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = lstdsplvchtype(i)
                    Catch ex As Exception
                    End Try
#End Region

#Region " Voucher Number "
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = lstdspvchnumber(i)
                    Catch ex As Exception
                    End Try
#End Region

#Region " Dr Amount "
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = lstdsplvchamt_Debit(i)
                    Catch ex As Exception
                    End Try
#End Region
#Region " Cr Amount "
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = lstdsplvchamt_Credit(i)
                    Catch ex As Exception
                    End Try

#End Region
#Region "Narration"
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = lstdsplvchamt_explosion(i)
                    Catch ex As Exception
                    End Try
#End Region
                Next
            Next
        Catch ex As Exception
        End Try

    End Sub

End Class
