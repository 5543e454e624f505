' Reads the XML text in responseFromTallyServer, cleans it up as a string, parses it, and adds one
' row per voucher date to the DGV_LedVch_Summary2 grid. The cleanup removes line breaks, quotes
' and encoded entities, and rewrites tags so that each credit amount is followed by a narration
' element. The cleaned text is then written back to responseFromTallyServer. Child elements of the
' ENVELOPE root are collected into parallel ArrayLists, one per element kind, and grid row N takes
' item N from each list. Most steps swallow their own errors, so only failures outside those inner
' handlers reach the warning box at the end.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code9()

        Dim Strings As String
        Strings = Me.RTxt_XML2.Text

        Strings = responseFromTallyServer

        ' responseFromTallyServer must be non-empty here: Clipboard.SetText rejects null or empty
        ' text, and this call is not inside any Try.
        Clipboard.SetText(Strings)
        ' Worksheets.Add puts the new sheet after the active one and makes it active, so the
        ' ActiveSheet.Delete further down removes this same sheet.
        Dim newSheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(System.Reflection.Missing.Value, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
        Try
            Try

                Strings = Strings.Replace(vbCr, " ")
            Catch ex As Exception

            End Try
            Try

                Strings = Strings.Replace(vbLf, " ")
            Catch ex As Exception

            End Try
            ' Each CR and LF has already become a space, so the tag patterns below are matched
            ' against single-line text.
            If Strings.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                Strings = Strings.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            End If
            If Strings.Contains("</DSPVCHCRAMT>") = True Then
                ' Adds an empty narration element after every credit amount, so a voucher with no
                ' narration still yields one VCHLEDNARREXPLOSION entry and the narration list
                ' stays in step with the other lists.
                Strings = Strings.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If
            ' Where a real narration element follows the credit amount after exactly six spaces,
            ' the empty one just inserted is dropped again. With any other spacing, both elements
            ' remain.
            If Strings.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                Strings = Strings.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            End If
        Catch ex As Exception

        End Try
        responseFromTallyServer = Strings

        Try
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(34), "").Trim()
        Catch ex As Exception

        End Try
        Try
            Clipboard.Clear()
        Catch ex As Exception

        End Try
        Try
            ' Alerts are turned off so that Delete does not stop for a confirmation prompt, and
            ' they are turned back on afterwards.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try

        ' In Visual Basic a String compared with Nothing is also equal when it is empty, so the
        ' entity cleanup is skipped for both null and "".
        If responseFromTallyServer = Nothing Then
        Else
            Try
                Dim input As String = responseFromTallyServer
                ' The paired CR LF entity is listed first, so it is removed as a single match
                ' before the single-entity alternatives are tried.
                Dim regexExpr As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim cleanInput As String = regexExpr.Replace(input, "")
                responseFromTallyServer = cleanInput
            Catch ex As Exception

            End Try
        End If

        Try
            ' Every character with code 5 becomes a space before parsing.
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
        Catch ex As Exception

        End Try

        Try


            Dim xmlDoc As New XmlDocument()
            ' With no resolver, external DTDs and entities referenced by the text are not fetched
            ' during Load.
            xmlDoc.XmlResolver = Nothing
            Try
                xmlDoc.Load(New StringReader(responseFromTallyServer))
            Catch ex As Exception
                ' If the text does not parse, it is passed to GetNewXMLFile and the document is
                ' loaded from test_Db.XML under pfFolderPath instead. If that load also fails, the
                ' outer handler shows the error.
                GetNewXMLFile(responseFromTallyServer)

                xmlDoc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db" & ".XML")
            End Try
            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception

            End Try

            ' An absolute path matches only the document root, and only if it is named ENVELOPE,
            ' so the loop below runs once or not at all. The SelectNodes calls inside it see only
            ' direct children of the root.
            Dim listOfdate As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
            Dim DateA As String = Nothing
            Dim array_dat As New ArrayList
            Dim LedName As String = Nothing
            Dim array_LedName As New ArrayList
            Dim VcType As String = Nothing
            Dim array_VcType As New ArrayList
            Dim Vno As String = Nothing
            Dim array_Vno As New ArrayList
            Dim Dramt As String = Nothing
            Dim array_Dramt As New ArrayList
            Dim Cramt As String = Nothing
            Dim array_Cramt As New ArrayList
            Dim narration As String = Nothing
            Dim array_Narration As New ArrayList


            For Each chldnode As XmlNode In listOfdate
                Dim i As Integer = 0


                Dim LedNam As XmlNodeList = chldnode.SelectNodes("DSPVCHDATE")
                For Each name As XmlNode In LedNam
                    Try
                        DateA = name.InnerText
                        ' The date is stored as text wrapped in a CDate call rather than parsed,
                        ' so "X" becomes "CDate('X')".
                        DateA = ("CDate('" & DateA & "')")

                        array_dat.Add(DateA)
                    Catch ex As Exception

                    End Try
                Next

                Dim LeG As XmlNodeList = chldnode.SelectNodes("DSPVCHLEDACCOUNT")
                For Each NA As XmlNode In LeG
                    Try
                        LedName = NA.InnerText
                        array_LedName.Add(LedName)
                    Catch ex As Exception

                    End Try
                Next

                Dim Vch As XmlNodeList = chldnode.SelectNodes("DSPVCHTYPE")
                For Each ve As XmlNode In Vch
                    Try
                        If ve.InnerText <> "" Then
                            VcType = ve.InnerText
                        Else
                            VcType = "-"
                        End If
                        array_VcType.Add(VcType)
                    Catch ex As Exception

                    End Try
                Next

                Dim Vc As XmlNodeList = chldnode.SelectNodes("DSPEXPLVCHNUMBER")
                ' Voucher numbers are trimmed in two stages. For example, "ABCDEF 123X" loses
                ' "ABCDEF", is trimmed to "123X", then loses its last character, leaving "123".
                For Each vch_no As XmlNode In Vc
                    Try
                        If vch_no.InnerText <> "" Then
                            Vno = vch_no.InnerText
                            ' Removes the first six characters, then trims and drops the last one.
                            ' Text shorter than six characters throws, and "-" is added in its
                            ' place.
                            Vno = Vno.Remove(0, 6).Trim()
                            If Vno.Length > 0 Then Vno = Vno.Remove(Vno.Length - 1)
                        Else
                            Vno = "-"
                        End If
                        array_Vno.Add(Vno)
                    Catch ex As Exception
                        array_Vno.Add("-")
                    End Try
                Next

                Dim Dr As XmlNodeList = chldnode.SelectNodes("DSPVCHDRAMT")
                For Each DrAmtNode As XmlNode In Dr
                    Try
                        Dramt = DrAmtNode.InnerText
                        ' Every minus sign is removed, so "-1500.00" becomes "1500.00". Credit
                        ' amounts below are kept exactly as read.
                        Dramt = Dramt.Replace("-", "")
                        array_Dramt.Add(Dramt)
                    Catch ex As Exception

                    End Try
                Next

                Dim CR As XmlNodeList = chldnode.SelectNodes("DSPVCHCRAMT")
                For Each CrAmtNode As XmlNode In CR
                    Try
                        Cramt = CrAmtNode.InnerText
                        array_Cramt.Add(Cramt)
                    Catch ex As Exception

                    End Try
                Next

                ' When the box is unchecked, array_Narration stays empty. Each column 7 lookup
                ' then throws, the error is swallowed, and the cell is left blank.
                If Chk_Narration2.Checked = True Then
                    Try

                        Dim Nar As XmlNodeList = chldnode.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each NARR As XmlNode In Nar
                            Try
                                If NARR.InnerText <> "" Then
                                    narration = NARR.InnerText
                                Else
                                    narration = "-"
                                End If
                                array_Narration.Add(narration)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                End If

                ' The number of rows equals the number of DSPVCHDATE nodes, and every list is read
                ' at the same index. With 3 dates but 2 credit amounts, the third row's column 6
                ' lookup throws, the error is swallowed, and that cell stays empty.
                For item As Integer = 0 To LedNam.Count - 1
                    Me.DGV_LedVch_Summary2.Rows.Add()
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value =
                        array_dat.Item(item)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Column 1 gets the same Ledger value on every row. After the first pass
                        ' the replace changes nothing more.
                        Ledger = Ledger.Replace("&amp;", "&")
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value =
                        Ledger
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value =
                       array_LedName.Item(item)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value =
                        array_VcType.Item(item)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value =
                        array_Vno.Item(item)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value =
                        array_Dramt.Item(item)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value =
                        array_Cramt.Item(item)
                    Catch ex As Exception

                    End Try

                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value =
                        array_Narration.Item(item)
                    Catch ex As Exception

                    End Try

                Next
            Next
        Catch ex As Exception
            ' Errors not caught by the inner handlers, such as both loads failing or a document
            ' with no root, end the whole fill and are shown as a warning titled "T-CAAT".
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try

    End Sub

End Class
