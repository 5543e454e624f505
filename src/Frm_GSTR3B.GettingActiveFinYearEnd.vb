' Pulls one company record over ODBC into a scratch Excel sheet, reshapes it, and uses it to set
' the form's financial year end date. An ADO connection and recordset feed an Excel QueryTable,
' which writes the fields across row 1 and 2 of a new sheet. The block is then relabelled,
' transposed into a label column A and a value column B, and formatted. Cell B47 holds the current
' year end; it is read back through the clipboard into EndDate1 and Dtp_EndDate, and the scratch
' sheet is deleted. The progress bar, DisplayAlerts and ScreenUpdating are put back on every exit
' path.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports WINCER_GRD

Partial Public Class Frm_GSTR3B
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Needs an active workbook in the host Excel application. On success its only lasting effects
  ''' are EndDate1 and Dtp_EndDate; the sheet it builds is removed before it returns.
  ''' </summary>
  Private Sub GettingActiveFinYearEnd()

    ' Alerts are off so the rename and the later sheet deletion run without prompts, and screen
    ' updating is off so the scratch sheet is never drawn. The outer Finally turns both back on on
    ' every exit, Exit Sub included.
    Globals.ThisAddIn.Application.DisplayAlerts = False
    Globals.ThisAddIn.Application.ScreenUpdating = False
    Try
      Dim _SQLQuery As String = Nothing
      Dim _DestinationTable As String = Nothing

      ' The order of these 57 fields is load-bearing: field n lands in column n, is relabelled by
      ' the nth header line below, and after transposition sits in row n. This Year End is the
      ' 47th field, which is why B47 is read later.
      _SQLQuery = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
      _DestinationTable = "StatCompanyOperations"

      Dim objectConnection As Object = Nothing
      Dim objectResultSet As Object = Nothing

      Dim intI As Integer
      Dim _QueryTable As Excel.QueryTable

      Try
        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is picked to
        ' match the bitness of the ODBC driver the process can load.
        If IntPtr.Size = 4 Then
          objectConnection = CreateObject("ADODB.Connection")
          objectConnection.Open("DSN=TallyODBC_9000;")
        ElseIf IntPtr.Size = 8 Then
          objectConnection = CreateObject("ADODB.Connection")
          objectConnection.Open("DSN=TallyODBC64_9000;")
        End If
      Catch ex As Exception
        ' Nothing is open yet when the connection fails, so only the progress bar and screen
        ' updating need restoring before leaving.
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Exit Sub
      End Try

      Try
        HttpReplace()
      Catch ex As Exception

      End Try


      intI = 1

      Try
        objectResultSet = CreateObject("ADODB.Recordset")
        ' The value 3 is adUseClient, so the whole result is fetched to the client, where the
        ' QueryTable can read it. In the Open call, 1 and 3 are adOpenKeyset and adLockOptimistic.
        objectResultSet.CursorLocation = 3

        objectResultSet.Open("Select " & _SQLQuery & " from  " & _DestinationTable & " ", objectConnection, 1, 3)

        Try
          HttpReplace()
        Catch ex As Exception

        End Try


      Catch ex As Exception
        ' Any failure to open the recordset is reported as the data source not being open or no
        ' company being selected. The form then closes itself, and the outer Finally still
        ' restores the application flags.
        HttpReplace()
        objectConnection.Close()
        EndProgressBar()
        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT",
                                 MessageBoxButtons.OK, MessageBoxIcon.Information)
        Me.Close()
        Exit Sub

      End Try


      STartProgressBar()

      Try
        HttpReplace()
      Catch ex As Exception

      End Try

      ' Sheets.Add makes the new sheet active, and every later ActiveSheet, Cells and Selection
      ' call relies on it staying active.
      Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
      Try
        ' Renaming throws if a sheet called EndYear already exists. The fallback appends the
        ' current millisecond (0 to 999), for example EndYear_417.
        Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
      Catch ex As Exception
        Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear" & "_" & Now.Millisecond
      End Try
      ' This reference lets the sheet be deleted both on failure and at the end, whatever name it
      ' ended up with.
      Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet


      Try
        Delimiters()
      Catch ex As Exception

      End Try
      ' The QueryTable is bound directly to the open recordset and writes a header row plus the
      ' records starting at A1.
      _QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objectResultSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
      cDs = New DataSet
      Try
        ' If the refresh fails, the half-built sheet is removed and the exception is rethrown to
        ' the outermost handler, which ends the progress bar.
        _QueryTable.Refresh()
      Catch ex As Exception
        objTempSheet.delete()
        Throw
      Finally
        ' After Refresh the data already sits on the sheet, so the recordset and the connection
        ' are closed.
        objectResultSet.Close()
        objectConnection.Close()
        objectConnection = Nothing
      End Try


      ' These variables exist only as a way to reach the XlDirection members through
      ' xlToRight.xlToRight and xlDown.xlDown; their own values are never read.
      Dim xlToRight As Excel.XlDirection
      Dim xlDown As Excel.XlDirection

      Try
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.Cells(1, 1).select

        ' The selection runs from A1 to the last contiguous filled header cell. Any "$" left in
        ' the returned column names is stripped before the labels are overwritten.
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
        'Replace
        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
              SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
              ReplaceFormat:=False)

        ' The fixed labels replace whatever headers the driver returned. Column positions must
        ' stay aligned with the field order in the query.
        Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
        Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
        Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
        Globals.ThisAddIn.Application.Cells(1, 4).value = "Name"
        Globals.ThisAddIn.Application.Cells(1, 5).value = "Company Name"
        Globals.ThisAddIn.Application.Cells(1, 6).value = "Address"
        Globals.ThisAddIn.Application.Cells(1, 7).value = "EMail"
        Globals.ThisAddIn.Application.Cells(1, 8).value = "State Name"
        Globals.ThisAddIn.Application.Cells(1, 9).value = "PIN"
        Globals.ThisAddIn.Application.Cells(1, 10).value = "Phone No"
        Globals.ThisAddIn.Application.Cells(1, 11).value = "Country"
        Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period"
        Globals.ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period"
        Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period"
        Globals.ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period"
        Globals.ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period"
        Globals.ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period"
        Globals.ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period"
        Globals.ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period"

        Globals.ThisAddIn.Application.Cells(1, 20).value = "Service Tax Reg. No."
        Globals.ThisAddIn.Application.Cells(1, 21).value = "Service Tax Assessee Code"
        Globals.ThisAddIn.Application.Cells(1, 22).value = "Service Tax Entity Type"
        Globals.ThisAddIn.Application.Cells(1, 23).value = "Service Tax Major Service"
        Globals.ThisAddIn.Application.Cells(1, 24).value = "Service Tax Division Code"
        Globals.ThisAddIn.Application.Cells(1, 25).value = "Service Tax Division Name"
        Globals.ThisAddIn.Application.Cells(1, 26).value = "Service Tax Range Code"
        Globals.ThisAddIn.Application.Cells(1, 27).value = "Service Tax Range Name"
        Globals.ThisAddIn.Application.Cells(1, 28).value = "Service Tax Commrt. Code"
        Globals.ThisAddIn.Application.Cells(1, 29).value = "Service Tax Commrt. Name"
        Globals.ThisAddIn.Application.Cells(1, 30).value = "Service Tax Premises Code No."
        Globals.ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type"
        Globals.ThisAddIn.Application.Cells(1, 32).value = "Connect Name"
        Globals.ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers"
        Globals.ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally"
        Globals.ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally"

        Globals.ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date"
        Globals.ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date"
        Globals.ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date"
        Globals.ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date"
        Globals.ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date"
        Globals.ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date"
        Globals.ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date"
        Globals.ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date"

        Globals.ThisAddIn.Application.Cells(1, 44).value = "User Account Ids"
        Globals.ThisAddIn.Application.Cells(1, 45).value = "DataBase Name in Tally"
        Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year Begin Date"
        Globals.ThisAddIn.Application.Cells(1, 47).value = "This Year End Date"
        Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year Begin Date"
        Globals.ThisAddIn.Application.Cells(1, 49).value = "Previous Year End Date"
        Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter Begin Date"
        Globals.ThisAddIn.Application.Cells(1, 51).value = "This Quarter End Date"

        Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter Begin Date"
        Globals.ThisAddIn.Application.Cells(1, 53).value = "Previous Quarter End Date"

        Globals.ThisAddIn.Application.Cells(1, 54).value = "Name"

        Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1"
        Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2"
        Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"

        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        ' Bolding row 1 is applied before the reshape, so it travels with the copy only as far as
        ' PasteSpecial with xlPasteAll carries formats.
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

        ' Assuming the used range starts at row 1, i is the first empty row below the data. With
        ' one company record the used range has 2 rows, so i is 3.
        Dim i As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlDown.xlDown)).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & i & "").Select()
        ' Transpose turns the 57-column block into 57 rows. Taking the example, A1:BE2 becomes
        ' A3:B59, with labels in column A and values in column B.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

        ' The original rows are deleted from i-1 up to 1, and each deletion shifts the transposed
        ' block up by one. In the example rows 2 and 1 go, leaving the block at A1:B57, so row n
        ' now holds field n.
        For intI = i - 1 To 1 Step -1
          Globals.ThisAddIn.Application.ActiveSheet.Cells(intI, 1).Entirerow.delete()
        Next

        Try

          ' After the reshape, B1:B3 are the three starting dates. Right-aligning these rows sets
          ' them apart from the left-aligned text values. Errors in this formatting block are
          ' ignored.
          Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

          Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

          Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

          Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

          Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

          ' B33:B44 covers Mobile Numbers through User Account Ids, and B46:B53 the year and
          ' quarter begin and end dates. Row 45, the database name, stays left-aligned.
          Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

          Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
          Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(xlToRight.xlToRight)).Select()
          Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' With one split column and no split row, freezing keeps the label column A visible while
        ' scrolling right.
        With Globals.ThisAddIn.Application.ActiveWindow
          .SplitColumn = 1
          .SplitRow = 0
        End With
        Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

        Try
          ' Errors from these two calls are swallowed so they cannot stop the date extraction
          ' below.
          HormoniseColName()
          HormoniseWorksheetName()
        Catch ex As Exception

        End Try

        Try
          ' B47 holds This Year End Date after the transposition. Setting the number format fixes
          ' the text Excel will place on the clipboard when the cell is copied.
          Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
          Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
          Globals.ThisAddIn.Application.Selection.Copy()
        Catch ex As Exception

        End Try

        Try

          ' Clipboard.GetText returns the cell's displayed text, so EndDate1 receives the
          ' month-name form set above rather than a raw date serial.
          Dim HolderstringFinEnd As String = Clipboard.GetText
          EndDate1 = HolderstringFinEnd
          Try
            HolderstringFinEnd = Format(CDate(HolderstringFinEnd), "dd-MM-yyyy")
          Catch ex As Exception

          End Try
          ' CDate parses that text using the current culture. If parsing fails, or the clipboard
          ' holds no text, Dtp_EndDate keeps its previous value and no error is shown.
          Dtp_EndDate.Value = CDate(EndDate1)
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
          ' The dates have already been captured, so the scratch sheet is no longer needed. With
          ' alerts off the delete runs without a confirmation prompt, and if the lookup by name
          ' fails the held reference is used instead.
          Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete()
        Catch ex As Exception
          objTempSheet.delete()
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True

      Catch ex As Exception
        ' A failure anywhere in the reshaping discards the scratch sheet, so no partial EndYear
        ' sheet is left in the workbook.
        EndProgressBar()
        Try
          objTempSheet.delete()
        Catch
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
      End Try
      EndProgressBar()
    Catch ex As Exception
      ' This handler receives the exception rethrown after a failed refresh, as well as any other
      ' unexpected error.
      EndProgressBar()
    Finally
      ' This runs on every path, including the early Exit Sub calls, so Excel never stays with
      ' alerts or screen updating switched off.
      Globals.ThisAddIn.Application.DisplayAlerts = True
      Globals.ThisAddIn.Application.ScreenUpdating = True
    End Try

  End Sub

End Class
