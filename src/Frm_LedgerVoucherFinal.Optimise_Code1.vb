' Turns a ledger voucher XML response held in responseFromTallyServer into rows of the
' DGV_LedVch_Summary2 grid, with two small helpers for the active Excel sheet and for grid date
' formats. Optimise_Code1 first rewrites the raw text so that it parses and so that each entry
' carries a narration element. It then loads the text into an XmlDocument, collects each child
' element type of the ENVELOPE root into its own list, and writes one grid row per DSPVCHDATE by
' matching list positions. The cleaned text is written back to the shared responseFromTallyServer
' field. Most steps swallow their own exceptions, so a failure leaves a cell or step empty rather
' than stopping the run.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices 'for clipboard.setText bug resolution
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Globalization ''REPLACE STRING
Imports WINCER_GRD.wincerDataGridviewAddin
Imports System.Management
Imports System.Threading.Thread
Imports System.Xml
Imports System.Xml.XPath
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grid whose columns DateSettings formats; Optimise_Code1 fills DGV_LedVch_Summary2 instead.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Deletes each column inside the active sheet's used range that has no non-empty cell,
    ''' counting with CountA over the whole column.
    ''' </summary>
    Private Sub Del_EmpCol()
        Try

            Dim TotalUsedCols As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim FirstUsedCol As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column
            Dim cCount As Long
            ' Walks from the rightmost used column leftwards so a deletion only shifts columns
            ' already checked; for example, a used range starting at column C with 4 columns
            ' checks F, E, D and then C.
            For cCount = TotalUsedCols To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(FirstUsedCol + cCount - 1)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(FirstUsedCol + cCount - 1).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Applies the format string to each grid column whose Tag is "D", leaving the formats of other
    ''' columns untouched.
    ''' </summary>
    Private Sub DateSettings(DateFormat As String)
        For Each col As DataGridViewColumn In DataGridView1.Columns
            If col.Tag = "D" Then
                DataGridView1.Columns(col.Index).DefaultCellStyle.Format = DateFormat
            End If

        Next
    End Sub


    Private Sub Optimise_Code1()
        Dim str As String = Nothing
        str = RTxt_XML2.Text
        str = responseFromTallyServer
        Clipboard.SetText(str)

        ' Adds a sheet after the active one; Excel makes the new sheet active, so the
        ' ActiveSheet.Delete further down removes this same sheet again.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(,
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Try
            Try
                ' Newlines become spaces, so a line break plus indentation between two tags turns
                ' into a run of spaces that the replacements below match literally.
                str = str.Replace(vbCr, " ")
            Catch ex As Exception

            End Try
            Try
                str = str.Replace(vbLf, " ")
            Catch ex As Exception

            End Try

            ' Empty date elements are dropped because the row count below comes from the number of
            ' DSPVCHDATE elements, and an empty one would add a row.
            If str.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                str = str.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
            End If

            ' Each credit-amount closing tag gets an empty narration element after it, so every
            ' entry has a narration and the narration list stays index-aligned with the other
            ' lists.
            If str.Contains("</DSPVCHCRAMT>") Then ''To Find Entries with Narration
                str = str.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
            End If

            ' Where the entry already had its own narration exactly six spaces later, the injected
            ' empty one is removed again, leaving a single narration; any other whitespace between
            ' the tags leaves both in place.
            If str.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then ''To Find Entries with Narration
                str = str.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
            End If

        Catch ex As Exception

        End Try


        responseFromTallyServer = str
        Try
            ' Strips every double quote from the whole text and trims the ends.
            responseFromTallyServer = responseFromTallyServer.Replace(ControlChars.Quote, "").Trim
        Catch ex As Exception

        End Try


        Try
            Clipboard.Clear() 'clear clipboard
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Delete()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try

        ' For strings, = Nothing is also true for an empty string, so an empty response skips the
        ' entity cleanup.
        If responseFromTallyServer = Nothing Then
        Else
            Try
                Dim input As String = responseFromTallyServer
                ' Removes encoded carriage returns, line feeds and quote entities left inside text
                ' content.
                Dim pattern As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                Dim substitution As String = ""
                Dim output As String = pattern.Replace(input, substitution)
                responseFromTallyServer = output
            Catch ex As Exception

            End Try
        End If

        Try
            ' Chr(5) is a control character that XML 1.0 does not allow, so it is replaced before
            ' parsing.
            responseFromTallyServer = responseFromTallyServer.Replace(Chr(5), " ")
        Catch ex As Exception

        End Try

        Try
            Dim xd As XmlDocument = New XmlDocument
            Try
                ' Parses from the string first; on any parse failure, the text is passed to
                ' GetNewXMLFile and the document is loaded from test_Db.XML under pfFolderPath
                ' instead. If that load throws too, the outer Catch ends the method with no rows
                ' added.
                xd.Load(New IO.StringReader(responseFromTallyServer))
            Catch ex As Exception
                GetNewXMLFile(responseFromTallyServer)
                xd.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End Try

            Try
                responseFromTallyServer = responseFromTallyServer.Replace("&amp:", "&")
            Catch ex As Exception

            End Try

            ' The absolute path matches only a root element named ENVELOPE, so the loop runs once
            ' or not at all, and every lookup below selects direct children of that root.
            Dim nodes As XmlNodeList = xd.DocumentElement.SelectNodes("/ENVELOPE")
            Dim DSPVCHDATEStr As String = Nothing
            ' Each list collects one element type in document order, and position i in every list
            ' is taken as belonging to the i-th date.
            Dim DSPVCHDATEStr_List As New ArrayList
            Dim DSPVCHLEDACCOUNTStr As String = Nothing
            Dim DSPVCHLEDACCOUNTStr_List As New ArrayList
            Dim DSPVCHTYPEStr As String = Nothing
            Dim DSPVCHTYPEStr_List As New ArrayList
            Dim DSPEXPLVCHNUMBERStr As String = Nothing
            Dim DSPEXPLVCHNUMBERStr_List As New ArrayList
            Dim DSPVCHDRAMTStr As String = Nothing
            Dim DSPVCHDRAMTStr_List As New ArrayList
            Dim DSPVCHCRAMTStr As String = Nothing
            Dim DSPVCHCRAMTStr_List As New ArrayList
            Dim VCHLEDNARREXPLOSIONStr As String = Nothing
            Dim VCHLEDNARREXPLOSIONStr_List As New ArrayList

            For Each Node As XmlNode In nodes
                Dim RowCount As Integer = 0
                Dim DSPVCHDATE_Nodes As XmlNodeList = Node.SelectNodes("DSPVCHDATE")
                For Each DSPVCHDATE_Node As XmlNode In DSPVCHDATE_Nodes


                    Try
                        DSPVCHDATEStr = DSPVCHDATE_Node.InnerText
                        ' A date text d becomes the literal string CDate('d'), which is what lands
                        ' in the grid cell.
                        DSPVCHDATEStr = "CDate('" + DSPVCHDATEStr + "')"        ''For Date Grouping
                        DSPVCHDATEStr_List.Add(DSPVCHDATEStr)
                    Catch ex As Exception

                    End Try
                Next

                Dim DSPVCHLEDACCOUNT_Nodes As XmlNodeList = Node.SelectNodes("DSPVCHLEDACCOUNT")             ''Ledger Master
                For Each DSPVCHLEDACCOUNT_Node As XmlNode In DSPVCHLEDACCOUNT_Nodes
                    Try
                        DSPVCHLEDACCOUNTStr = DSPVCHLEDACCOUNT_Node.InnerText
                        DSPVCHLEDACCOUNTStr_List.Add(DSPVCHLEDACCOUNTStr)
                    Catch ex As Exception

                    End Try
                Next

                Dim DSPVCHTYPE_Nodes As XmlNodeList = Node.SelectNodes("DSPVCHTYPE")
                For Each DSPVCHTYPE_Node As XmlNode In DSPVCHTYPE_Nodes
                    Try


                        ' Empty voucher types become "-" so the column shows a placeholder rather
                        ' than a blank.
                        If DSPVCHTYPE_Node.InnerText <> "" Then
                            DSPVCHTYPEStr = DSPVCHTYPE_Node.InnerText
                        Else
                            DSPVCHTYPEStr = "-"
                        End If


                        DSPVCHTYPEStr_List.Add(DSPVCHTYPEStr)
                    Catch ex As Exception

                    End Try
                Next

                Dim DSPEXPLVCHNUMBER_Nodes As XmlNodeList = Node.SelectNodes("DSPEXPLVCHNUMBER")
                For Each DSPEXPLVCHNUMBER_Node As XmlNode In DSPEXPLVCHNUMBER_Nodes
                    Try

                        If DSPEXPLVCHNUMBER_Node.InnerText <> "" Then
                            DSPEXPLVCHNUMBERStr = DSPEXPLVCHNUMBER_Node.InnerText
                            ' For example, a 9-character value loses its first 6 characters and
                            ' its last one, leaving the 2 in between. A value shorter than 6
                            ' characters throws and is added to the list as "-".
                            DSPEXPLVCHNUMBERStr = DSPEXPLVCHNUMBERStr.Remove(0, 6)
                            ' After the first six characters go, the rest is trimmed and its last
                            ' character dropped; a remainder that trims to nothing, such as from a
                            ' value of exactly six characters, also throws and becomes "-".
                            DSPEXPLVCHNUMBERStr = DSPEXPLVCHNUMBERStr.Trim.Remove(DSPEXPLVCHNUMBERStr.Trim.Length - 1)  'this for trim the string and remove the last char
                        Else
                            DSPEXPLVCHNUMBERStr = "-"
                        End If


                        DSPEXPLVCHNUMBERStr_List.Add(DSPEXPLVCHNUMBERStr)
                    Catch ex As Exception
                        DSPEXPLVCHNUMBERStr_List.Add("-")

                    End Try
                Next

                Dim DSPVCHDRAMT_Nodes As XmlNodeList = Node.SelectNodes("DSPVCHDRAMT")
                For Each DSPVCHDRAMT_Node As XmlNode In DSPVCHDRAMT_Nodes
                    Try
                        DSPVCHDRAMTStr = DSPVCHDRAMT_Node.InnerText
                        ' Every minus sign is removed, so "-1500.00" becomes "1500.00"; credit
                        ' amounts below keep their text unchanged.
                        DSPVCHDRAMTStr = DSPVCHDRAMTStr.Replace("-", "")
                        DSPVCHDRAMTStr_List.Add(DSPVCHDRAMTStr)
                    Catch ex As Exception

                    End Try
                Next

                Dim DSPVCHCRAMT_Nodes As XmlNodeList = Node.SelectNodes("DSPVCHCRAMT")
                For Each DSPVCHCRAMT_Node As XmlNode In DSPVCHCRAMT_Nodes
                    Try
                        DSPVCHCRAMTStr = DSPVCHCRAMT_Node.InnerText
                        DSPVCHCRAMTStr_List.Add(DSPVCHCRAMTStr)
                    Catch ex As Exception

                    End Try
                Next

                Dim VCHLEDNARREXPLOSION_Nodes As XmlNodeList
                ' When the box is unchecked the narration list stays empty, so reading column 7
                ' throws for every row and that cell stays blank.
                If Chk_Narration2.Checked = True Then
                    Try
                        VCHLEDNARREXPLOSION_Nodes = Node.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each VCHLEDNARREXPLOSION_Node As XmlNode In VCHLEDNARREXPLOSION_Nodes
                            Try
                                If VCHLEDNARREXPLOSION_Node.InnerText <> "" Then
                                    VCHLEDNARREXPLOSIONStr = VCHLEDNARREXPLOSION_Node.InnerText
                                Else
                                    VCHLEDNARREXPLOSIONStr = "-"
                                End If


                                VCHLEDNARREXPLOSIONStr_List.Add(VCHLEDNARREXPLOSIONStr)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                End If

                ' One row per date element; if another list is shorter, indexing past its end
                ' throws, that cell is left empty and the row is still added.
                For i = 0 To DSPVCHDATE_Nodes.Count - 1

                    ' Each value below is written to row RowCount - 1, read right after this Add.
                    DGV_LedVch_Summary2.Rows.Add()
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(0).Value = DSPVCHDATEStr_List(i)
                    Catch ex As Exception

                    End Try
                    Try
                        ' Ledger is the same for every row, with &amp; turned back into &. If
                        ' Ledger is Nothing, the cell stays blank.
                        Ledger = Ledger.Replace("&amp;", "&")
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(1).Value = Ledger
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(2).Value = DSPVCHLEDACCOUNTStr_List(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(3).Value = DSPVCHTYPEStr_List(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(4).Value = DSPEXPLVCHNUMBERStr_List(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(5).Value = DSPVCHDRAMTStr_List(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(6).Value = DSPVCHCRAMTStr_List(i)
                    Catch ex As Exception

                    End Try
                    Try
                        DGV_LedVch_Summary2.Rows(DGV_LedVch_Summary2.RowCount - 1).Cells(7).Value = VCHLEDNARREXPLOSIONStr_List(i)
                    Catch ex As Exception

                    End Try

                Next
            Next
        Catch ex As Exception

        End Try

    End Sub
End Class
