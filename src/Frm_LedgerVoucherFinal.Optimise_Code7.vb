' Turns the XML voucher response held in responseFromTallyServer into rows of the
' DGV_LedVch_Summary2 grid. The text is first cleaned of line breaks, double quotes, encoded
' line-break and quote entities and Chr(5) characters, and patched so a credit-amount element is
' followed by a narration element. The cleaned text is written back to responseFromTallyServer. It
' is then parsed as XML, with a file written by GetNewXMLFile used when the string will not load.
' Each voucher field goes into its own ArrayList, and rows are built by reading all the lists at
' the same index, once for each checked voucher type in Chk_Ext_VchType2 that appears in the data.
' Along the way it adds a worksheet to the active Excel workbook, later deletes the active sheet,
' and sets then clears the clipboard.
Imports System.Data.OleDb
Imports System.Xml
Imports System.IO
Imports System.Net.Http
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Management
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Web
Imports Mixpanel
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Nearly every step sits in its own Try with an empty Catch, so a failing step is skipped and
    ''' the next one works on whatever the text holds at that point; the steps before the first Try
    ''' run unguarded.
    ''' </summary>
    Private Sub Optimise_Code7()
        Dim m1 As String = Nothing
        m1 = RTxt_XML2.Text
        m1 = responseFromTallyServer


        Clipboard.SetText(m1)

        ' Only the After argument is passed, so the new sheet is placed after the sheet that is
        ' active when the call is made.
        Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        Try
            Try
                m1 = m1.Replace(vbCr, " ")
            Catch ex As Exception

            End Try
            Try
                m1 = m1.Replace(vbLf, " ")
            Catch ex As Exception

            End Try

            If m1.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                ' Removing empty date elements means they yield no DSPVCHDATE node, and the number
                ' of date nodes sets how many rows are written per pass below.
                m1 = m1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")  ''* For GSTR-9
            End If
            If m1.Contains("</DSPVCHCRAMT>") Then
                ' Gives every credit amount an empty narration after it, so an entry with no
                ' narration still adds one item to the narration list and later entries keep their
                ' index.
                m1 = m1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>") ''* For GSTR-9
            End If

            ' Undoes the insert where a real narration already follows. For example
            ' "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>x" first became
            ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
            ' <VCHLEDNARREXPLOSION>x" and is restored here, leaving one narration for that entry.
            If m1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                m1 = m1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>") ''* For GSTR-9
            End If
        Catch ex As Exception

        End Try

        responseFromTallyServer = m1
        Try
            ' Removes every double quote, including any inside element text, and trims surrounding
            ' spaces.
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(34), "").Trim
        Catch ex As Exception

        End Try

        Try
            Clipboard.Clear()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' With alerts off, Excel deletes the sheet without asking for confirmation; alerts are
            ' switched back on straight after.
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try

        ' In Visual Basic a string compared with = Nothing is also true for "", so the regex is
        ' skipped for both null and empty text.
        If responseFromTallyServer = Nothing Then
        Else
            Try
                Dim input As String = responseFromTallyServer
                ' Strips encoded CR/LF character references and &quot; entities before parsing.
                Dim rgx As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim result As String = rgx.Replace(input, "")
                responseFromTallyServer = result
            Catch ex As Exception
            End Try
        End If

        Try
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
        Catch ex As Exception

        End Try

        Try
            Dim xdom As New XmlDocument

            Try
                ' The cleaned string is parsed directly; only if that throws is the fallback file
                ' written and loaded instead.
                xdom.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                GetNewXMLFile(responseFromTallyServer)
                xdom.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

            End Try

            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&") '* &amp:
            Catch ex As Exception
            End Try

            ' The path is absolute, so it matches only the document element and only when that
            ' element is named ENVELOPE; the outer loop therefore runs at most once, and the lists
            ' below are filled from that element's direct children.
            Dim xList1 As XmlNodeList = xdom.DocumentElement.SelectNodes("/ENVELOPE")
            Dim xnode1 As XmlNode

            Dim VchDate As String = Nothing
            Dim VchDateArrList As New ArrayList

            Dim VchLedgerAcc As String = Nothing
            Dim VchLedgerAccArrList As New ArrayList

            Dim VchType As String = Nothing
            Dim VchTypeArrList As New ArrayList

            Dim VchNumber As String = Nothing
            Dim VchNumberArrList As New ArrayList

            Dim VchDrAmt As String = Nothing
            Dim VchDrAmtArrList As New ArrayList

            Dim VchCrAmt As String = Nothing
            Dim VchCrAmtArrList As New ArrayList

            Dim Var_VchNarration As String = Nothing
            Dim VarArrListNarration As New ArrayList

            For Each xnode1 In xList1

                Dim Index1 As Integer = 0

                Dim xList As XmlNodeList = xnode1.SelectNodes("DSPVCHDATE")
                Dim xnode As XmlNode

                For Each xnode In xList

                    Try
                        VchDate = xnode.InnerText
                        ' The date is kept as text wrapped in a CDate call, so "X" is stored as
                        ' "CDate('X')"; no date conversion happens here.
                        VchDate = "CDate('" & VchDate & "')"
                        VchDateArrList.Add(VchDate)
                    Catch ex As Exception

                    End Try
                Next

                Dim xList2 As XmlNodeList = xnode1.SelectNodes("DSPVCHLEDACCOUNT")
                Dim xnode2 As XmlNode

                For Each xnode2 In xList2
                    Try
                        VchLedgerAcc = xnode2.InnerText
                        VchLedgerAccArrList.Add(VchLedgerAcc)
                    Catch ex As Exception

                    End Try
                Next

                Dim xList3 As XmlNodeList = xnode1.SelectNodes("DSPVCHTYPE")
                Dim xnode3 As XmlNode

                For Each xnode3 In xList3
                    Try
                        If xnode3.InnerText <> "" Then
                            VchType = xnode3.InnerText
                        Else
                            ' A placeholder "-" is stored for an empty type so the type list keeps
                            ' one item per entry.
                            VchType = "-"
                        End If

                        VchTypeArrList.Add(VchType)
                    Catch ex As Exception

                    End Try
                Next

                Dim xList4 As XmlNodeList = xnode1.SelectNodes("DSPEXPLVCHNUMBER")
                Dim xnode4 As XmlNode

                For Each xnode4 In xList4
                    Try
                        If xnode4.InnerText <> "" Then
                            VchNumber = xnode4.InnerText
                            ' Drops the first six characters, then trims and drops the last one.
                            ' For example, "abcdef12X" becomes "12". The cut position uses the
                            ' trimmed length. Text shorter than six characters throws, and "-"
                            ' is added in its place.
                            VchNumber = VchNumber.Remove(0, 6)
                            VchNumber = VchNumber.Trim.Remove(VchNumber.Trim.Length - 1)
                        Else
                            VchNumber = "-"
                        End If
                        VchNumberArrList.Add(VchNumber)
                    Catch ex As Exception
                        VchNumberArrList.Add("-")
                    End Try
                Next

                Dim xList6 As XmlNodeList = xnode1.SelectNodes("DSPVCHDRAMT")
                Dim xnode6 As XmlNode

                For Each xnode6 In xList6
                    Try
                        VchDrAmt = xnode6.InnerText
                        ' Every minus sign is removed, so a debit of "-500.00" is stored as
                        ' "500.00"; credit amounts below are kept as they are.
                        VchDrAmt = VchDrAmt.Replace("-", "")
                        VchDrAmtArrList.Add(VchDrAmt)
                    Catch ex As Exception

                    End Try
                Next

                Dim xList5 As XmlNodeList = xnode1.SelectNodes("DSPVCHCRAMT")
                Dim xnode5 As XmlNode

                For Each xnode5 In xList5
                    Try
                        VchCrAmt = xnode5.InnerText
                        VchCrAmtArrList.Add(VchCrAmt)
                    Catch ex As Exception

                    End Try
                Next

                ' When narration is not wanted, the narration list stays empty, every column 7
                ' lookup below throws and is caught, and that column is left blank.
                If Chk_Narration2.Checked = True Then
                    Try
                        Dim xList7 As XmlNodeList = xnode1.SelectNodes("VCHLEDNARREXPLOSION")
                        Dim xnode7 As XmlNode

                        For Each xnode7 In xList7
                            Try
                                If xnode7.InnerText <> "" Then
                                    Var_VchNarration = xnode7.InnerText
                                Else
                                    Var_VchNarration = "-"
                                End If

                                VarArrListNarration.Add(Var_VchNarration)
                            Catch ex As Exception

                            End Try
                        Next

                    Catch ex As Exception

                    End Try
                End If

                ' Each checked type that occurs anywhere in the data adds a full set of rows. With
                ' entry types Sales and Payment and both types checked, four rows are added: on
                ' the Sales pass the rows show Sales and blank in column 3, and on the Payment
                ' pass they show blank and Payment.
                For j As Integer = 0 To Chk_Ext_VchType2.CheckedItems.Count - 1
                    If VchTypeArrList.Contains(Chk_Ext_VchType2.CheckedItems(j).ToString) = True Then


                        ' The row count comes from the date nodes, and index i is read from every
                        ' list. If a list is shorter, that lookup throws and is caught, so the
                        ' cell stays blank while the rest of the row is still filled.
                        For i As Integer = 0 To xList.Count - 1

                            Me.DGV_LedVch_Summary2.Rows.Add()



                            Try
                                ' Columns 0 to 7 hold date, ledger, ledger account, voucher type,
                                ' voucher number, debit, credit and narration.
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = VchDateArrList(i)
                            Catch ex As Exception

                            End Try
                            Try
                                ' Only &amp; is decoded in the ledger name; it is written to
                                ' column 1 of every row.
                                Ledger = Ledger.Replace("&amp;", "&")
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger
                            Catch ex As Exception

                            End Try
                            Try
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = VchLedgerAccArrList(i)
                            Catch ex As Exception

                            End Try
                            Try
                                ' The type is shown only on the pass for its own checked type, so
                                ' a row can be told apart from its copies made on the other
                                ' passes.
                                If VchTypeArrList(i) = Chk_Ext_VchType2.CheckedItems(j).ToString Then
                                    Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = VchTypeArrList(i)
                                Else
                                    Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = ""
                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = VchNumberArrList(i)
                            Catch ex As Exception

                            End Try
                            Try
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = (VchDrAmtArrList(i))
                            Catch ex As Exception

                            End Try
                            Try
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = (VchCrAmtArrList(i))
                            Catch ex As Exception

                            End Try
                            Try
                                Me.DGV_LedVch_Summary2.Rows(Me.DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = (VarArrListNarration(i))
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
