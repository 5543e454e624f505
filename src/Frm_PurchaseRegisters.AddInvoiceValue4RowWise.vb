' Fills the Taxable_Value column of the sales columnar sheet with an amount taken from the GSTR2
' sales sheet. Rows flagged TRUE in column H of the GSTR2 sheet are copied to a new sheet and
' reduced to the two key columns plus a computed difference column. Each row of the columnar sheet
' is then matched against them by voucher number and party name. Nearly every read and write goes
' through ActiveSheet, so the sheet selects before each access are required and their order
' matters. The GSTR2 sheet and the extract sheet are deleted at the end, including after a failure
' inside the matching loop.
Imports Newtonsoft
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports System.Net.Mail
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub AddInvoiceValue4RowWise()
        Globals.ThisAddIn.Application.Sheets(GSTR2_SalesSht).Select()
        Dim rowcount As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)

        ' Keeps only rows whose column H holds TRUE; the copy below takes visible cells only, so
        ' this filter decides which rows reach the extract sheet.
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & rowcount & "").AutoFilter(Field:=8, Criteria1:="TRUE")

        Try
            GlobalVariable1.GFName = "Sales_Columnar"
            GlobalVariable1.LoadGlobalVariables()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.specialcells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeVisible).Copy()
            Dim newname As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
            Dim stidstr As String = newname.Replace("$", "")
            stidstr = stidstr + "_EC"
            ' Excel limits sheet names to 31 characters, so a derived name that is too long falls
            ' back to a fixed one.
            If stidstr.Length > 31 Then
                stidstr = "ExtractVisibleCells"
            End If

            stidstr = GlobalVariable1.ListOfSheetNames(stidstr)

            ' The added sheet follows the current one and becomes active, so the paste, rename and
            ' formatting below apply to it.
            Globals.ThisAddIn.Application.Sheets.Add(, Globals.ThisAddIn.Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
            Globals.ThisAddIn.Application.ActiveSheet.Paste
            Globals.ThisAddIn.Application.ActiveSheet.name = stidstr
            Globals.ThisAddIn.Application.CutCopyMode = CType(False,  _
            XlCutCopyMode)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

        Catch ex As Exception
        End Try

        ' Failures in the extraction are swallowed, so from here on the code works on whatever
        ' sheet is active, normally the new extract sheet.
        Dim rowcount1 As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select()
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "DRCR"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' In R1C1 form, G becomes column F minus column E for the same row; for example, E = 200
        ' and F = 1200 give 1000.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-1]-RC[-2]"

        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        Try
            ' Errors from the fill are ignored, so column G may be left with only G2 filled.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rowcount1))
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rowcount1 & "").Select()
        ' The formulas are replaced by their values before E:F are deleted; otherwise their
        ' references would be lost along with the source columns.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False _
                                , Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False


        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()
        ' After this delete the extract sheet has the party name in column C, the voucher number
        ' in D and the difference in E, which is the layout the matching loop reads.
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.AutoFit()

        Dim sheetname As String

        Dim wstcs As String
        Dim wsnonb As String
        Dim WSTaxableValue As String


        sheetname = CStr(Globals.ThisAddIn.Application.ActiveSheet.Name)
        ' This row count bounds the inner scan over the extract sheet.
        Dim rowC0unt As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
        Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
        wstcs = "" : wsnonb = ""
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            ' Finds the VchType header in row 1 of the columnar sheet; its column fixes where the
            ' loop reads its keys.
            Globals.ThisAddIn.Application.Selection.Find(What:="VchType", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
                XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
            Dim addresss As String = CStr(Globals.ThisAddIn.Application.Selection.Address)
            addresss = GlobalVariable1.REMOVEALPHA(addresss)
            ' Only headers in columns A to F set wstcs. If the header is elsewhere, or missing so
            ' that Select on Nothing throws, wstcs stays empty, no key cells are read and the keys
            ' remain empty strings.
            If addresss = "A" Then
                wstcs = "1" : wsnonb = "2"
            ElseIf addresss = "B" Then
                wstcs = "2" : wsnonb = "3"
            ElseIf addresss = "C" Then
                wstcs = "3" : wsnonb = "4"
            ElseIf addresss = "D" Then
                wstcs = "4" : wsnonb = "5"
            ElseIf addresss = "E" Then
                wstcs = "5" : wsnonb = "6"
            ElseIf addresss = "F" Then
                wstcs = "6" : wsnonb = "7"
            End If
        Catch ex As Exception
        End Try
        WSTaxableValue = Nothing
        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
        ' Unlike the VchType lookup, this one is outside a Try. A missing Taxable_Value header
        ' raises an exception that leaves the method before either sheet is deleted.
        Globals.ThisAddIn.Application.Selection.Find(What:="Taxable_Value", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
            XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:= _
            XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
        WSTaxableValue = CStr(Globals.ThisAddIn.Application.Selection.Address)
        WSTaxableValue = GlobalVariable1.REMOVEALPHA(WSTaxableValue)

        Try

            Dim rowCount_sc As Integer = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count)
            For rownum1 As Integer = 2 To rowCount_sc
                WINCER_PF.processThread.Show("Arranging the data in the row of " & CStr(rownum1) & " out of " & CStr(rowCount_sc) & " in to coumnar format...Please Wait")
                Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                Dim vchno_Sc As String = ""
                Dim actpartyname_sc As String = ""
                Dim invno_sc As String = ""
                ' Keys are read relative to the VchType column k: party from k, voucher from k+1,
                ' invoice from k+5. For example, VchType in C gives party from C, voucher from D
                ' and invoice from H.
                If wstcs = "1" Then
                    vchno_Sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 2).Value
                    actpartyname_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 1).Value
                    invno_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 6).Value
                ElseIf wstcs = "2" Then
                    vchno_Sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 3).Value
                    actpartyname_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 2).Value
                    invno_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 7).Value
                ElseIf wstcs = "3" Then
                    vchno_Sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 4).Value
                    actpartyname_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 3).Value
                    invno_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 8).Value
                ElseIf wstcs = "4" Then
                    vchno_Sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 5).Value
                    actpartyname_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 4).Value
                    invno_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 9).Value
                ElseIf wstcs = "5" Then
                    vchno_Sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 6).Value
                    actpartyname_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 5).Value
                    invno_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 10).Value
                ElseIf wstcs = "6" Then
                    vchno_Sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 7).Value
                    actpartyname_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 6).Value
                    invno_sc = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownum1, 11).Value
                End If

                ' Every extract row is scanned for each columnar row, so the work grows with the
                ' product of the two row counts, and each step reselects a sheet.
                For rownumac As Integer = 2 To rowC0unt
                    Globals.ThisAddIn.Application.Sheets(sheetname).Select()
                    Dim vchno_sheet As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumac, 4).Value
                    Dim partyname_sheet As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumac, 3).Value

                    ' Voucher and party must both match as strings; if several extract rows match,
                    ' the last one written wins.
                    If vchno_Sc = vchno_sheet Then
                        If actpartyname_sc = partyname_sheet Then
                            Dim value As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumac, 5).Value
                            ' Removing the minus sign stores the magnitude, so -1500 becomes 1500.
                            If value.Contains("-") Then
                                value = value.Replace("-", "")
                            End If
                            Globals.ThisAddIn.Application.Sheets(SalesColumnarOrgSht).Select()
                            ' The Taxable_Value column letter plus the current row gives the
                            ' target, for example column K and row 5 give K5.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(WSTaxableValue & rownum1 & "").Value = value
                        End If
                    End If
                Next
                ' The progress window is closed after each row and shown again with the next row's
                ' count.
                WINCER_PF.processThread.Close()
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' Alerts are turned off so the sheet deletions do not stop for a confirmation prompt.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(sheetname).Delete()
            Globals.ThisAddIn.Application.Sheets(GSTR2_SalesSht).Delete()

        Catch ex As Exception
            ' After reporting the error, the same two sheets are still deleted, so a failed run
            ' does not leave the extract or GSTR2 sheet behind.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets(sheetname).Delete()
            Globals.ThisAddIn.Application.Sheets(GSTR2_SalesSht).Delete()
        Finally
            ' Alerts are restored whether the loop finished or failed.
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try


    End Sub

End Class
