' Reruns the holidays-transaction report: it fetches an XML reply through Response_TallyRequest,
' collects each field of the ENVELOPE root into its own list, and appends one Dgv_Display row per
' DSPVCHDATE element. The filled grid is then copied through the clipboard into a new worksheet
' after the active one, and that sheet is formatted. Some columns are deleted by header text, and
' one sign is stripped. If the grid has no rows, the method stops before any sheet is added. If
' cell A1 is empty at the end, the sheet named by GFName is removed. Most steps swallow their own
' errors, so one failed formatting step does not stop the ones after it.
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Drawing.Printing
Imports System.IO
Imports System.Xml

Partial Public Class Frm_TransHoliday
    Inherits Form

    ''' <summary>
    ''' Needs Dgv_Display to have its columns already defined, because values are written by
    ''' position into cells 0 to 13. Only the reply fetch, the parse-and-fill block and the outer
    ''' wrapper report errors to the user. The other failures are ignored silently.
    ''' </summary>
    Sub Rerun_TransHoliday1()

        Try
            ' Every path that shows a message box calls EndProgressBar first, so the bar is never
            ' left running behind a dialog.
            STartProgressBar()
            Dim collections As String = Nothing
            RequestXML = Nothing
            Dim StartYear As String = Nothing

            StartYear = CType(TransHolStartYear, Double) + 1

            Try
                ' RequestXML is set from gReSecFld before the reply is requested. Any exception
                ' from the request lands in the catch below, which reports it as a connection
                ' error and leaves the method.
                RequestXML = gReSecFld

                collections = Nothing
                collections = Response_TallyRequest()
                Try
                    ' Removes every "?" from the reply before parsing, so "A?B" becomes "AB". On a
                    ' Nothing reply, Replace throws, the exception is ignored, and the Nothing
                    ' check below ends the run.
                    collections = collections.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Restores screen updating before returning, so Excel does not stay frozen after a
                ' failed fetch.
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            'If Response contains INVALID character. Then Exit Sub.
            If collections = Nothing Then
                ' VB's string comparison with Nothing is also true for an empty string, so both a
                ' Nothing reply and an empty reply end here without a message.
                EndProgressBar()
                Exit Sub
            End If

            'Assign Collections received into ArrayLists.
            Try

                Dim doc As New XmlDocument
                Try
                    ' Parses the reply from memory first. Only if that throws is the file path
                    ' below used.
                    doc.Load(New StringReader(collections))
                Catch ex As Exception
                    ' Fallback: GetNewXMLFile receives the raw reply, and the document is then
                    ' loaded from test_Db.XML under pfFolderPath instead of from the string.
                    GetNewXMLFile(collections)
                    doc.Load(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") ' Loads the XML file from the cXML string
                End Try
                ' The path is absolute and an XML document has exactly one root, so the list holds
                ' that root if it is named ENVELOPE and is empty otherwise. With an empty list no
                ' rows are added, and the run ends at the no-records check if the grid was empty.
                Dim nodelist = doc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim Str_VchDate As String = Nothing
                ' Each list gathers one field in document order. Later, the i-th entry of every
                ' list is treated as belonging to the same grid row, so the alignment depends on
                ' every voucher supplying each field in the same order.
                Dim arrDSPVCHDATE As New ArrayList
                Dim Str_HolidayVchDay As String = Nothing
                Dim arrDSPHOLIDAYVCHDAY As New ArrayList
                Dim Str_HolidayVchReason As String = Nothing
                Dim arrDSPHOLIDAYVCHREASON As New ArrayList
                Dim Str_HolidayVchParticulars As String = Nothing
                Dim arrTNETSAHOLIDAYVCHPARTICULARS As New ArrayList
                Dim Str_TNETSAVCHMANUALSAMPLING As String = Nothing
                Dim arrTNETSAVCHMANUALSAMPLING As New ArrayList
                Dim Str_VchType As String = Nothing
                Dim arrDSPVCHTYPE As New ArrayList
                Dim Str_VchNumber As String = Nothing
                Dim arrDSPVCHNUMBER As New ArrayList
                Dim Str_HolidayVchAmount As String = Nothing
                Dim arrTNETSAHOLIDAYVCHAMOUNT As New ArrayList
                Dim Str_VCHAUDITSTATUS As String = Nothing
                Dim arrTNETSAVCHAUDITSTATUS As New ArrayList
                Dim Str_VCHAUDITNOTE As String = Nothing
                Dim arrTNETSAVCHAUDITNOTE As New ArrayList
                Dim Str_VchExplAccount As String = Nothing
                Dim arrDSPVCHEXPLACCOUNT As New ArrayList
                Dim Str_VchExplDrAmt As String = Nothing
                Dim arrDSPVCHEXPLDRAMOUNT As New ArrayList
                Dim Str_VchExplCrAmt As String = Nothing
                Dim arrDSPVCHEXPLCRAMOUNT As New ArrayList

                For Each node As XmlNode In nodelist
                    Dim dt As XmlNodeList
                    Dim dt1 As XmlNodeList
                    Dim dt2 As XmlNodeList
                    Dim dt3 As XmlNodeList
                    Dim dt4 As XmlNodeList
                    Dim dt5 As XmlNodeList
                    Dim dt6 As XmlNodeList
                    Dim dt7 As XmlNodeList
                    Dim dt8 As XmlNodeList
                    Dim dt9 As XmlNodeList
                    Dim dt10 As XmlNodeList
                    Dim dt11 As XmlNodeList
                    Dim dt12 As XmlNodeList

                    ' SelectNodes with a bare name matches only direct children of ENVELOPE.
                    ' InnerText also includes the text of any nested elements.
                    dt = node.SelectNodes("DSPVCHDATE")
                    For Each node1 As XmlNode In dt
                        Try
                            Str_VchDate = node1.InnerText
                            arrDSPVCHDATE.Add(Str_VchDate)
                        Catch ex As Exception
                        End Try
                    Next

                    dt1 = node.SelectNodes("DSPHOLIDAYVCHDAY")
                    For Each node1 As XmlNode In dt1
                        Try
                            Str_HolidayVchDay = node1.InnerText
                            arrDSPHOLIDAYVCHDAY.Add(Str_HolidayVchDay)
                        Catch ex As Exception
                        End Try
                    Next

                    dt2 = node.SelectNodes("DSPHOLIDAYVCHREASON")
                    For Each node1 As XmlNode In dt2
                        Try
                            Str_HolidayVchReason = node1.InnerText
                            arrDSPHOLIDAYVCHREASON.Add(Str_HolidayVchReason)
                        Catch ex As Exception
                        End Try
                    Next

                    dt3 = node.SelectNodes("TNETSAHOLIDAYVCHPARTICULARS")
                    For Each node1 As XmlNode In dt3
                        Try
                            Str_HolidayVchParticulars = node1.InnerText
                            arrTNETSAHOLIDAYVCHPARTICULARS.Add(Str_HolidayVchParticulars)
                        Catch ex As Exception
                        End Try
                    Next

                    dt4 = node.SelectNodes("TNETSAVCHMANUALSAMPLING")
                    For Each node1 As XmlNode In dt4
                        Try
                            Str_TNETSAVCHMANUALSAMPLING = node1.InnerText
                            arrTNETSAVCHMANUALSAMPLING.Add(Str_TNETSAVCHMANUALSAMPLING)
                        Catch ex As Exception
                        End Try
                    Next

                    dt5 = node.SelectNodes("DSPVCHTYPE")
                    For Each node1 As XmlNode In dt5
                        Try
                            Str_VchType = node1.InnerText
                            arrDSPVCHTYPE.Add(Str_VchType)
                        Catch ex As Exception
                        End Try
                    Next

                    dt6 = node.SelectNodes("DSPVCHNUMBER")
                    For Each node1 As XmlNode In dt6
                        Try
                            Str_VchNumber = node1.InnerText
                            arrDSPVCHNUMBER.Add(Str_VchNumber)
                        Catch ex As Exception
                        End Try
                    Next

                    dt7 = node.SelectNodes("TNETSAHOLIDAYVCHAMOUNT")
                    For Each node1 As XmlNode In dt7
                        Try
                            Str_HolidayVchAmount = node1.InnerText
                            arrTNETSAHOLIDAYVCHAMOUNT.Add(Str_HolidayVchAmount)
                        Catch ex As Exception
                        End Try
                    Next

                    dt8 = node.SelectNodes("TNETSAVCHAUDITSTATUS")
                    For Each node1 As XmlNode In dt8
                        Try
                            Str_VCHAUDITSTATUS = node1.InnerText
                            arrTNETSAVCHAUDITSTATUS.Add(Str_VCHAUDITSTATUS)
                        Catch ex As Exception
                        End Try
                    Next

                    dt9 = node.SelectNodes("TNETSAVCHAUDITNOTE")
                    For Each node1 As XmlNode In dt9
                        Try
                            Str_VCHAUDITNOTE = node1.InnerText
                            arrTNETSAVCHAUDITNOTE.Add(Str_VCHAUDITNOTE)
                        Catch ex As Exception
                        End Try
                    Next

                    dt10 = node.SelectNodes("DSPVCHEXPLACCOUNT")
                    For Each node1 As XmlNode In dt10
                        Try
                            Str_VchExplAccount = node1.InnerText
                            arrDSPVCHEXPLACCOUNT.Add(Str_VchExplAccount)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The debit and credit amounts sit one level deeper, under DSPVCHEXPLVALUE, so
                    ' this path selects those grandchildren of ENVELOPE.
                    dt11 = node.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLDRAMTEXCELEXPORT")
                    For Each node1 As XmlNode In dt11
                        Try
                            Str_VchExplDrAmt = node1.InnerText
                            arrDSPVCHEXPLDRAMOUNT.Add(Str_VchExplDrAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    dt12 = node.SelectNodes("DSPVCHEXPLVALUE/DSPVCHEXPLCRAMTEXCELEXPORT")
                    For Each node1 As XmlNode In dt12
                        Try
                            Str_VchExplCrAmt = node1.InnerText
                            arrDSPVCHEXPLCRAMOUNT.Add(Str_VchExplCrAmt)
                        Catch ex As Exception
                        End Try
                    Next

                    ' The number of rows comes only from the count of DSPVCHDATE elements. If
                    ' another list is shorter, the out-of-range read is swallowed and that cell
                    ' stays blank. If it is longer, its extra entries are never shown.
                    For i As Integer = 0 To dt.Count - 1
                        ' Appends to whatever the grid already holds, because nothing here clears
                        ' it. RowCount - 1 then always addresses the row just added.
                        Dgv_Display.Rows.Add()

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(0).Value = arrDSPVCHDATE(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(1).Value = arrDSPHOLIDAYVCHDAY(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(2).Value = arrDSPHOLIDAYVCHREASON(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(3).Value = arrTNETSAHOLIDAYVCHPARTICULARS(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(4).Value = arrTNETSAVCHMANUALSAMPLING(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(5).Value = arrDSPVCHTYPE(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(6).Value = arrDSPVCHNUMBER(i)
                        Catch ex As Exception
                        End Try

                        Try
                            ' A signed amount is split by its text: "-250.00" goes to cell 7,
                            ' while "250.00" goes to cell 8. Contains is resolved at run time on
                            ' the ArrayList item, and a non-string item would throw, which is
                            ' swallowed and leaves both cells blank.
                            If arrTNETSAHOLIDAYVCHAMOUNT(i).Contains("-") Then
                                Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(7).Value = arrTNETSAHOLIDAYVCHAMOUNT(i)
                            Else
                                Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(8).Value = arrTNETSAHOLIDAYVCHAMOUNT(i)
                            End If
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(9).Value = arrTNETSAVCHAUDITSTATUS(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(10).Value = arrTNETSAVCHAUDITNOTE(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(11).Value = arrDSPVCHEXPLACCOUNT(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(12).Value = arrDSPVCHEXPLDRAMOUNT(i)
                        Catch ex As Exception
                        End Try

                        Try
                            Me.Dgv_Display.Rows(Me.Dgv_Display.RowCount - 1).Cells(13).Value = arrDSPVCHEXPLCRAMOUNT(i)
                        Catch ex As Exception
                        End Try
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Transactions on Holidays: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' GFName is the base for the new sheet's name and the name looked up when the empty
            ' sheet is deleted at the end.
            GFName = "Trans_Holiday_Custom"

            ' This check runs before a worksheet is added, so an empty result leaves the workbook
            ' unchanged.
            If Me.Dgv_Display.RowCount = 0 Then
                EndProgressBar()
                MessageBox.Show("Transactions on Holidays: No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' The first argument of Worksheets.Add is Before and the second is After. Passing the
            ' active sheet as After inserts the new sheet right behind it and makes it active, and
            ' all later ActiveSheet calls work on this new sheet.
            Dim xlWS2 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim str_WSName As String = GFName
            Try
                ' ListOfSheetNames turns GFName into the name to use. If that call or the rename
                ' fails, the sheet keeps the name Excel gave it.
                Dim WSNAME = ListOfSheetNames(str_WSName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = WSNAME
            Catch
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            'Copy Colum -Headers from DataGrid into Excel WorkSheet.
            For i As Integer = 0 To Me.Dgv_Display.Columns.Count - 1
                ' Excel cells are 1-based, so grid column i goes to sheet column i + 1, and row 1
                ' holds the headers.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Me.Dgv_Display.Columns(i).HeaderText.ToString
            Next
            'Copy DataGrid Contents into Excel WorkSheet
            Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With xlWorkSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied without headers as Unicode text, which the DataGridView
                ' writes tab-separated, so the paste spreads the values across cells. This
                ' replaces what the user had on the clipboard, and the clipboard is cleared
                ' afterwards.
                Me.Dgv_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                Me.Dgv_Display.SelectAll()
                Dim dataInClipboard As String = TryCast(Me.Dgv_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(dataInClipboard, TextDataFormat.UnicodeText)
                ' The target runs from A2 to the last grid column, ending one row past RowCount
                ' because row 1 already holds the headers. For example, 3 grid rows end the range
                ' on row 4.
                .Range("A2:" & ConvertToLetter(Me.Dgv_Display.ColumnCount) & CStr(Me.Dgv_Display.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            ' Releases the local worksheet reference once the paste is done. Later steps reach the
            ' sheet again through ActiveSheet.
            releaseObject1(xlWorkSheet)

            'Set the Sheet Tab Colour.
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes freezes everything above it, so the header row
            ' stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            ' Autofits again after the header row has been bolded, so header widths reflect the
            ' bold font.
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            '
            ' Loop through each Column
            ' to find the maximum width
            ' and make this the width of
            ' the Column
            '
            Dim Index As Object
            ' Each used column is visited after autofit. Any column wider than 80 is cut back to
            ' 80 and set to wrap text, and narrower columns keep their autofit width.
            For Index = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Index + 1).entirecolumn.select()

                ' Check that the width of the Column is not > 80
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Index + 1).entirecolumn.WrapText = True
                End If

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Index + 1).select()
                '
                ' Loop to the next Column
                '
            Next Index

            'Repositioning the Alignment of the Columns.

            Try
                ' These letters refer to the column positions as pasted. The deletions further
                ' down have not happened yet, so every letter here still matches the grid's order.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:F2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("I2:K2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.Range("L2:M2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The scan runs from column 50 down to 1, so a deleted column only shifts columns
                ' that were already checked to its right. Headers beyond column 50 are never
                ' examined.
                For j As Integer = 50 To 1 Step -1
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Sampling") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Account") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Dr Export") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Cr Export") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        Globals.ThisAddIn.Application.Selection.Delete()
                    End If

                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Transaction Value") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                        ' Columns headed "Transaction Value" are not removed; they only get
                        ' Excel's Comma number style.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Next
            Catch ex1 As Exception
            End Try

            Try
                ' This runs after the deletions, so G is whatever column has shifted into that
                ' place. Every "-" in it is removed as a partial match, so "-250.00" becomes
                ' "250.00".
                Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
                Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Catch ex As Exception
            End Try

            Try
                ' Right-aligns G and H as they stand after the deletions, overriding the earlier
                ' alignments made on the original positions.
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select()
                Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Catch ex As Exception
            End Try

            Try
                ' Both calls share one Try block. If HormoniseColName throws,
                ' HormoniseWorksheetName is skipped and the error is swallowed.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception
            End Try


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            ' Alerts are turned off so that deleting a sheet below does not ask the user for
            ' confirmation.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' An empty A1 means no header was left after the column work. The sheet named
                ' GFName is deleted, and if no sheet has that name, the lookup error is ignored.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = VariantType.Empty Then
                    Globals.ThisAddIn.Application.Worksheets(GFName).Delete
                    EndProgressBar()
                    MessageBox.Show("Transactions on Holidays: No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.None)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End If
            Catch ex As Exception

            End Try

            ' Alerts and screen updating are restored here whether or not the sheet was deleted.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
            ' Catches anything the inner blocks did not handle. It shows the message and turns
            ' screen updating back on so Excel is usable again.
            EndProgressBar()
            MessageBox.Show("Transactions on Holidays: " + ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            EndProgressBar()
        End Try
    End Sub

End Class
