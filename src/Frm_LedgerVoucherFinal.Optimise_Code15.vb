' Reparses the ledger voucher XML held in responseFromTallyServer and fills DGV_LedVch_Summary2
' with entry rows for each ticked voucher type. The text is first flattened to one line and
' patched so that each credit amount is followed by a narration element. The XML is then read into
' one list per element name, and each grid row is built by reading every list at the same index.
' Along the way the raw text is copied to the clipboard, an Excel sheet is added and the active
' sheet deleted through Globals.ThisAddIn, and the cleaned text is written back to
' responseFromTallyServer.
Imports System.Drawing.Printing
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization.Formatters
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Xml
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports T_CAAT.My
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.FileIO

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code15()
        Dim tempStr As String
        tempStr = Nothing
        tempStr = RTxt_XML2.Text
        tempStr = responseFromTallyServer
        ' Clipboard.SetText throws for Nothing or empty text, and this call sits outside any Try,
        ' so an empty response ends the method here.
        Clipboard.SetText(tempStr)
        ' Adds a worksheet positioned after the active sheet of the active workbook, since the
        ' second argument of Worksheets.Add is the After position.
        Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        Try
            ' Carriage returns and line feeds become spaces, so the whole response is one line and
            ' the tag replacements below can match across former line breaks.
            tempStr = tempStr.Replace(vbCr, " ")
        Catch ex As Exception
        End Try
        Try
            tempStr = tempStr.Replace(vbLf, " ")
        Catch ex As Exception
        End Try

        Try
            If tempStr.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                tempStr = tempStr.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            End If

            If tempStr.Contains("</DSPVCHCRAMT>") = True Then
                ' Appends an empty narration after every credit amount, e.g.
                ' "<DSPVCHCRAMT>5</DSPVCHCRAMT>" gains
                ' "<VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>", so entries without a narration
                ' still add one item to LedgerNarration_List.
                tempStr = tempStr.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If
            ' Where a real narration follows after exactly six spaces, the empty one just inserted
            ' is taken out again, so that entry yields a single narration item.
            If tempStr.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                tempStr = tempStr.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            End If
        Catch ex As Exception
        End Try
        responseFromTallyServer = tempStr
        Try
            ' Every double quote character is removed, not only outer ones.
            responseFromTallyServer = responseFromTallyServer.Replace("""", "").Trim
        Catch ex As Exception

        End Try
        Try
            Clipboard.Clear()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' With DisplayAlerts off, Excel deletes the active sheet without a confirmation
            ' prompt; alerts are turned back on afterwards.
            Globals.ThisAddIn.Application.ActiveSheet.Delete
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
        End Try
        ' In VB, comparing a String to Nothing with = is also True for an empty string, so the
        ' regex step is skipped for both.
        If responseFromTallyServer = Nothing Then
        Else
            Try
                Dim input As String = responseFromTallyServer
                ' Removes encoded CRLF, LF and CR sequences and &quot; entities; the CRLF
                ' alternative comes first so a pair is removed in one match.
                Dim replacementRegex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = replacementRegex.Replace(input, "")
                responseFromTallyServer = result
            Catch ex As Exception

            End Try
        End If

        Try
            ' Character 5 is not allowed in XML 1.0 text and would make Load fail, so it becomes a
            ' space.
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
        Catch ex As Exception
        End Try

        Try


            Dim xmlDoc As New XmlDocument()
            Try
                xmlDoc.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                ' If the string does not parse, GetNewXMLFile is given the text, and the document
                ' is then read from test_Db.XML under pfFolderPath instead.
                Call GetNewXMLFile(responseFromTallyServer)
                xmlDoc.Load(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception
            End Try
            ' The absolute path /ENVELOPE matches the document element only when it is named
            ' ENVELOPE; otherwise no nodes are returned and no rows are added.
            Dim xmlNodeList As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim Date1 As String = Nothing
            ' These lists are declared outside the node loop and are later read at the same index
            ' j, so item j of each list is treated as belonging to the same entry.
            Dim Date_List As New ArrayList
            Dim VchLedAccount As String = Nothing
            Dim VchLedAccount_List As New ArrayList
            Dim VchLedType As String = Nothing
            Dim VchLedType_List As New ArrayList
            Dim VchLedVchNumber As String = Nothing
            Dim VchLedVchNumber_List As New ArrayList
            Dim DspVchDRAMT As String = Nothing
            Dim DspVchDRAMT_List As New ArrayList
            Dim DspVchCRAMT As String = Nothing
            Dim DspVchCRAMT_List As New ArrayList
            Dim LedgerNarration As String = Nothing
            Dim LedgerNarration_List As New ArrayList

            For Each node As XmlNode In xmlNodeList
                Dim ij As Integer = 0
                Dim xmlNodeList1 As XmlNodeList = node.SelectNodes("DSPVCHDATE")
                For Each cnode As XmlNode In xmlNodeList1
                    Try
                        Date1 = cnode.InnerText
                        ' The value is stored as text wrapped in CDate('...'), e.g. d becomes
                        ' CDate('d'); it is not converted to a Date here.
                        Date1 = "CDate(" & "'" & Date1 & "'" & ")"
                        Date_List.Add(Date1)
                    Catch ex As Exception
                    End Try
                Next
                Dim xmlNodeList1_2 As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                For Each cnode As XmlNode In xmlNodeList1_2
                    Try
                        VchLedAccount = cnode.InnerText
                        VchLedAccount_List.Add(VchLedAccount)
                    Catch ex As Exception
                    End Try
                Next

                Dim xmlNodeList1_3 As XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                For Each cnode As XmlNode In xmlNodeList1_3
                    Try
                        If cnode.InnerText <> "" Then
                            VchLedType = cnode.InnerText
                        Else
                            ' An empty type is stored as "-" so the list still gets one item per
                            ' node and stays aligned with the others.
                            VchLedType = "-"
                        End If
                        VchLedType_List.Add(VchLedType)
                    Catch ex As Exception
                    End Try
                Next

                Dim xmlNodeList1_4 As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                For Each cnode As XmlNode In xmlNodeList1_4
                    Try
                        If cnode.InnerText <> "" Then
                            VchLedVchNumber = cnode.InnerText
                            ' The first 6 characters and the last one are cut. For example,
                            ' "ABCDEF42)" becomes "42". Text too short for this throws, and "-"
                            ' is added in its place.
                            VchLedVchNumber = VchLedVchNumber.Remove(0, 6)
                            VchLedVchNumber = VchLedVchNumber.Trim.Remove(VchLedVchNumber.Trim.Length - 1)
                        Else
                            VchLedVchNumber = "-"
                        End If
                        VchLedVchNumber_List.Add(VchLedVchNumber)
                    Catch ex As Exception
                        VchLedVchNumber_List.Add("-")
                    End Try
                Next

                Dim xmlNodeList2 As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                For Each cnode As XmlNode In xmlNodeList2
                    Try
                        DspVchDRAMT = cnode.InnerText
                        ' Every minus sign is stripped, so a debit of -1,200.00 is shown as
                        ' 1,200.00.
                        DspVchDRAMT = DspVchDRAMT.Replace("-", "")
                        DspVchDRAMT_List.Add(DspVchDRAMT)
                    Catch ex As Exception

                    End Try

                Next
                Dim xmlNodeList3 As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                For Each cnode As XmlNode In xmlNodeList3
                    Try
                        DspVchCRAMT = cnode.InnerText
                        DspVchCRAMT_List.Add(DspVchCRAMT)
                    Catch ex As Exception

                    End Try
                Next
                ' When this box is unchecked, LedgerNarration_List stays empty, so Item(j) below
                ' throws and column 7 stays blank.
                If Chk_Narration2.Checked = True Then
                    Try
                        Dim xmlNodeList5 As XmlNodeList = node.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each cnode As XmlNode In xmlNodeList5
                            Try
                                If cnode.InnerText <> "" Then
                                    LedgerNarration = cnode.InnerText
                                Else
                                    LedgerNarration = "-"
                                End If
                                LedgerNarration_List.Add(LedgerNarration)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                    End Try
                End If

                ' Rows are added once for each checked type that occurs anywhere in the list, and
                ' each pass adds a row for every date, not only for entries of that type. With 3
                ' dates and two checked types both present, 6 rows are added.
                For i As Integer = 0 To Chk_Ext_VchType2.CheckedItems.Count - 1
                    If VchLedType_List.Contains(Chk_Ext_VchType2.CheckedItems(i).ToString) = True Then


                        ' The row count follows the DSPVCHDATE nodes; if another list is shorter,
                        ' Item(j) throws and that cell is left empty by its Catch.
                        For j As Integer = 0 To xmlNodeList1.Count - 1
                            DGV_LedVch_Summary2.Rows.Add()
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = Date_List.Item(j)
                            Catch ex As Exception

                            End Try
                            Try
                                ' Ledger is a form field, so every row gets the same ledger name,
                                ' and the decoded value is written back to the field.
                                Ledger = Ledger.Replace("&amp;", "&")
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try


                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = VchLedAccount_List.Item(j)
                            Catch ex As Exception

                            End Try

                            Try
                                ' The type cell is filled only when entry j has the type of the
                                ' current pass, so in the example above each entry shows its type
                                ' in just one of its two rows.
                                If VchLedType_List.Item(j) = Chk_Ext_VchType2.CheckedItems(i).ToString Then
                                    DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = VchLedType_List.Item(j)

                                Else
                                    DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = ""
                                End If
                            Catch ex As Exception

                            End Try


                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = VchLedVchNumber_List.Item(j)
                            Catch ex As Exception

                            End Try

                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = DspVchDRAMT_List.Item(j)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = DspVchCRAMT_List.Item(j)
                            Catch ex As Exception

                            End Try
                            Try
                                DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = LedgerNarration_List.Item(j)
                            Catch ex As Exception

                            End Try
                        Next
                    Else


                    End If
                Next
            Next
        Catch ex As Exception
            ' A parse failure or any error outside the inner Try blocks ends the method with the
            ' exception text in a warning box; rows already added stay in the grid.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class
