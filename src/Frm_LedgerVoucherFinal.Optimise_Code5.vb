' Reads the ledger voucher XML held in responseFromTallyServer, cleans it as text, parses it, and
' appends one row per voucher date to DGV_LedVch_Summary2. Before parsing, line breaks, empty date
' elements, double quotes and character 5 are removed. Each credit amount is also made to be
' followed by exactly one narration element. Each tag under ENVELOPE is gathered into its own
' ArrayList, and row i takes item i from every list. Nearly every step swallows its exceptions, so
' a failure shows up only as missing rows or blank cells.
Imports System
Imports System.IO
Imports System.Xml
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads and overwrites the shared field responseFromTallyServer, reads Ledger and
    ''' Chk_Narration2, and only appends to the grid, so rows from earlier calls stay in place.
    ''' </summary>
    Private Sub Optimise_Code5()
        Dim MyString As String = Nothing
        MyString = RTxt_XML2.Text
        MyString = responseFromTallyServer
        ' The response goes on the clipboard only when it is non-empty, and the clipboard is
        ' cleared again further down.
        If Not String.IsNullOrEmpty(MyString) Then Clipboard.SetText(MyString)

        ' Worksheets.Add with the active sheet as its After argument puts a new sheet after it,
        ' and the new sheet becomes active. That is the sheet the ActiveSheet.Delete call below
        ' removes.
        Dim pastedSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))

        Try
            Try
                ' Turning CR and LF into spaces makes the text one line, so the tag patterns below
                ' match across what were line breaks.
                MyString = MyString.Replace(vbCr, " ")
            Catch ex As Exception

            End Try

            Try
                MyString = MyString.Replace(vbLf, " ")
            Catch ex As Exception

            End Try

            ''Code changed on 2/5/2023 to Fix data Display Issue
            If MyString.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                ' Removing empty date elements means those entries give no grid row, because the
                ' row loop counts date nodes only.
                MyString = MyString.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            End If

            If MyString.Contains("</DSPVCHCRAMT>") = True Then
                ' An empty narration is appended after every credit amount. For example,
                ' "</DSPVCHCRAMT><DSPVCHDATE>" becomes
                ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION><DSPVCHDATE>", which
                ' keeps the narration list aligned by index with the other lists.
                MyString = MyString.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If

            ' Where a real narration already follows the credit amount, the inserted empty pair is
            ' taken out again. The pattern needs exactly six spaces between the tags, so a
            ' different whitespace run leaves both narrations in place.
            If MyString.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                MyString = MyString.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            End If

            '========================================================================================================
        Catch ex As Exception

        End Try
        ' The cleaned text replaces the shared field, and every later step works on that field
        ' rather than on MyString.
        responseFromTallyServer = MyString

        Try
            ' Every double quote is stripped from the whole response, including quotes inside
            ' element text, before it is trimmed.
            responseFromTallyServer = responseFromTallyServer.Replace("""", "").Trim
        Catch ex As Exception

        End Try
        Try
            Clipboard.Clear()
        Catch ex As Exception

        End Try
        Try
            ' DisplayAlerts is turned off so the delete does not prompt. If Delete throws, the
            ' reset below is skipped and alerts stay off.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try

        If responseFromTallyServer = vbNullString Then
        Else
            '===XML Conversion Start==
        End If

        '*New code for replacing the comon issue
        Try
            ' Character 5 is not allowed in XML 1.0, so XmlDocument.Load would reject the text
            ' while it is present.
            responseFromTallyServer = responseFromTallyServer.Replace(ChrW(5), " ")
        Catch ex As Exception

        End Try
        Try
            Dim xmlDoc As New XmlDocument
            Try
                ' If the text does not parse, GetNewXMLFile is called with it and the document is
                ' loaded from test_Db.XML under pfFolderPath instead. If that load fails too, the
                ' outer Catch ends the method with no rows added.
                xmlDoc.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                GetNewXMLFile(responseFromTallyServer)
                xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

            End Try
            Try
                ' This runs after the document is loaded, so it changes only the string and not
                ' the parsed nodes.
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception

            End Try

            ' An absolute path from the document element gives one node when the root is ENVELOPE
            ' and none otherwise, so the outer loop runs at most once.
            Dim root As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")

            Dim DSPVCHDATE As String = Nothing
            Dim DSPVCHDATE_ArList As New ArrayList

            Dim DSPVCHLEDACCOUNT As String = Nothing
            Dim DSPVCHLEDACCOUNT_ArList As New ArrayList

            Dim DSPVCHTYPE As String = Nothing
            Dim DSPVCHTYPE_ArList As New ArrayList

            Dim DSPEXPLVCHNUMBER As String = Nothing
            Dim DSPEXPLVCHNUMBER_ArList As New ArrayList

            Dim DSPVCHDRAMT As String = Nothing
            Dim DSPVCHDRAMT_ArList As New ArrayList

            Dim DSPVCHCRAMT As String = Nothing
            Dim DSPVCHCRAMT_ArList As New ArrayList

            Dim VCHLEDNARREXPLOSION As String = Nothing
            Dim VCHLEDNARREXPLOSION_ArrList As New ArrayList

            Try
                ' The fields are flat siblings under ENVELOPE. Each tag name is collected in
                ' document order into its own list, and the lists are paired by position.
                For Each xn As XmlNode In root
                    Dim MyCount As Integer = 0
                    Dim DSPVCHDATENODE As XmlNodeList = xn.SelectNodes("DSPVCHDATE")
                    For Each DSPVCHDATEDATA As XmlNode In DSPVCHDATENODE
                        Try
                            DSPVCHDATE = DSPVCHDATEDATA.InnerText
                            ' The date is stored as literal text around the value. For example,
                            ' "1-Apr-2023" becomes "CDate('1-Apr-2023')", and that string is what
                            ' column 0 shows.
                            DSPVCHDATE = "CDate('" & DSPVCHDATE & "')"
                            DSPVCHDATE_ArList.Add(DSPVCHDATE)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPVCHLEDACCOUNTNODE As XmlNodeList = xn.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each DSPVCHLEDACCOUNTDATA As XmlNode In DSPVCHLEDACCOUNTNODE
                        Try
                            DSPVCHLEDACCOUNT = DSPVCHLEDACCOUNTDATA.InnerText
                            DSPVCHLEDACCOUNT_ArList.Add(DSPVCHLEDACCOUNT)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim DSPVCHTYPENODE As XmlNodeList = xn.SelectNodes("DSPVCHTYPE")
                    For Each DSPVCHTYPEDATA As XmlNode In DSPVCHTYPENODE
                        Try
                            If DSPVCHTYPEDATA.InnerText <> "" Then
                                DSPVCHTYPE = DSPVCHTYPEDATA.InnerText
                            Else
                                ' An empty voucher type is shown as "-" so the list still gets one
                                ' item for that position.
                                DSPVCHTYPE = "-"
                            End If
                            DSPVCHTYPE_ArList.Add(DSPVCHTYPE)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim DSPEXPLVCHNUMBERNODE As XmlNodeList = xn.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each DSPEXPLVCHNUMBERDATA As XmlNode In DSPEXPLVCHNUMBERNODE
                        Try
                            If DSPEXPLVCHNUMBERDATA.InnerText <> "" Then
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBERDATA.InnerText
                                ' The first six characters are removed, the rest is trimmed, and
                                ' the last character is dropped. For example, "abcdefXYZw" becomes
                                ' "XYZ". A non-empty value under six characters throws here, and
                                ' "-" is added in its place.
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(0, 6)
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Trim
                                DSPEXPLVCHNUMBER = DSPEXPLVCHNUMBER.Remove(DSPEXPLVCHNUMBER.Length - 1)
                            Else
                                DSPEXPLVCHNUMBER = "-"
                            End If
                            DSPEXPLVCHNUMBER_ArList.Add(DSPEXPLVCHNUMBER)
                        Catch ex As Exception
                            DSPEXPLVCHNUMBER_ArList.Add("-")
                        End Try
                    Next


                    Dim DSPVCHDRAMTNODE As XmlNodeList = xn.SelectNodes("DSPVCHDRAMT")
                    For Each DSPVCHDRAMTDATA As XmlNode In DSPVCHDRAMTNODE
                        Try
                            DSPVCHDRAMT = DSPVCHDRAMTDATA.InnerText
                            ' Every hyphen is removed from the debit amount. For example,
                            ' "-1500.00" becomes "1500.00". Credit amounts below are kept as
                            ' given.
                            DSPVCHDRAMT = DSPVCHDRAMT.Replace("-", "")
                            DSPVCHDRAMT_ArList.Add(DSPVCHDRAMT)
                        Catch ex As Exception

                        End Try
                    Next


                    Dim DSPVCHCRAMTNODE As XmlNodeList = xn.SelectNodes("DSPVCHCRAMT")
                    For Each DSPVCHCRAMTDATA As XmlNode In DSPVCHCRAMTNODE
                        Try
                            DSPVCHCRAMT = DSPVCHCRAMTDATA.InnerText
                            DSPVCHCRAMT_ArList.Add(DSPVCHCRAMT)
                        Catch ex As Exception

                        End Try
                    Next

                    ' Narrations are gathered only when the box is ticked. Otherwise the list
                    ' stays empty, the lookup for column 7 throws for every row, and that column
                    ' is left blank.
                    If Chk_Narration2.Checked = True Then
                        Try
                            Dim VCHLEDNARREXPLOSIONNODE As XmlNodeList = xn.SelectNodes("VCHLEDNARREXPLOSION")
                            For Each VCHLEDNARREXPLOSIONDATA As XmlNode In VCHLEDNARREXPLOSIONNODE
                                Try
                                    If VCHLEDNARREXPLOSIONDATA.InnerText <> "" Then
                                        VCHLEDNARREXPLOSION = VCHLEDNARREXPLOSIONDATA.InnerText
                                    Else
                                        VCHLEDNARREXPLOSION = "-"
                                    End If
                                    VCHLEDNARREXPLOSION_ArrList.Add(VCHLEDNARREXPLOSION)
                                Catch ex As Exception

                                End Try
                            Next
                        Catch ex As Exception

                        End Try
                    End If

                    ' Row count follows the date nodes. Any list with fewer items throws on
                    ' Item(i), which leaves only that cell blank, and the loop goes on.
                    For i As Integer = 0 To DSPVCHDATENODE.Count - 1
                        DGV_LedVch_Summary2.Rows.Add()
                        Try
                            ' Columns 0 to 7 take date, ledger, account, type, voucher number,
                            ' debit, credit and narration, in that order.
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = DSPVCHDATE_ArList.Item(i)
                        Catch ex As Exception
                        End Try


                        Try
                            ' The ledger name is decoded from &amp; to & for display. A Nothing
                            ' ledger throws here and leaves column 1 blank.
                            Ledger = Ledger.Replace("&amp;", "&")
                            ' The same Ledger value is written to every row, since it does not
                            ' depend on i.
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNT_ArList.Item(i)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = DSPVCHTYPE_ArList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBER_ArList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = DSPVCHDRAMT_ArList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = DSPVCHCRAMT_ArList.Item(i)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = VCHLEDNARREXPLOSION_ArrList.Item(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

    End Sub
End Class
