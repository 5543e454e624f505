' Checks an Excel sheet's date column and queries an external application over XML for whether it
' is running in educational mode. ValidateDateForEducationalMode reads column B of the active
' sheet below a "Date" header. It marks in yellow every date whose day of month is not 1, 2 or 31,
' then filters the sheet down to those cells. In "Validate" mode it works on a renamed copy of the
' sheet rather than the original. checkIfTallyInEduMode sends a request through GlobalVariable1,
' parses the reply and returns True only when the reply reports "Yes". Every error in both
' routines is caught rather than raised.
Imports System.Data
Imports System.Data.OleDb
Imports T_CAAT.Custom_Utility
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml
Imports System.IO
Imports System.Text.Encoding
Imports System.Data.Linq
Imports System.Linq
Imports System.ComponentModel.Design
Imports System.Runtime.Remoting.Contexts
Imports WINCERGRD

Partial Public Class Frm_ImportIntegratedVouchers
    Inherits Form


    ''' <summary>
    ''' Flags dates that fall outside days 1, 2 and 31. Any exception ends the scan silently,
    ''' including a cell in column B whose value cannot be converted to Date.
    ''' </summary>
    Protected Sub ValidateDateForEducationalMode()

        Try
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim validateSheetName As String = Nothing

            ' In "Import" mode nothing is copied, so the active sheet itself gets highlighted and
            ' filtered.
            If GlobalVariable1.ValidateOrImport = "Import" Then
            ElseIf GlobalVariable1.ValidateOrImport = "Validate" Then
                Dim OrigSheetName As String = Nothing
                OrigSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Copying with After makes the new copy the active sheet, so every later
                ' ActiveSheet call edits the copy and leaves the original untouched.
                Globals.ThisAddIn.Application.Worksheets(OrigSheetName).Copy(After:=Globals.ThisAddIn.Application.ActiveSheet)

                Dim dateNA As String = OrigSheetName & "_DateNA"
                Try
                    ' A sheet-specific name is looked up first. If that key lookup throws, the
                    ' generic "DateNA" entry is used instead.
                    validateSheetName = GlobalVariable1.ListOfSheetNames(dateNA)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = validateSheetName
                Catch ex As Exception
                    validateSheetName = GlobalVariable1.ListOfSheetNames("DateNA")
                    Globals.ThisAddIn.Application.ActiveSheet.Name = validateSheetName
                End Try

                ' 255 is pure red in Excel's colour encoding, which marks the validation copy.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.Color = 255
            End If

            ' Assumes the used range starts at row 1, so the row count equals the last data row.
            Dim count As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Dim dateTime1 As Date = Nothing

            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "Date" Then

                For i = 2 To count

                    ' An empty cell yields Nothing, which becomes the default Date with Day 1, so
                    ' blank rows pass as valid.
                    dateTime1 = Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Value

                    If dateTime1.Day = "1" Or dateTime1.Day = "2" Or dateTime1.Day = "31" Then
                        'This is valid date Don't do anything
                    Else
                        ' errorCnt is only incremented here, never reset, so it keeps any value it
                        ' held before this call.
                        errorCnt = errorCnt + 1

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 2).Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.XlPattern.xlPatternSolid
                            .PatternColorIndex = Excel.XlPattern.xlPatternAutomatic
                            ' 65535 equals RGB(255, 255, 0), the same yellow the cell-colour
                            ' filter below matches.
                            .Color = 65535
                            .TintAndShade = 0
                            .PatternTintAndShade = 0
                        End With
                    End If
                Next

                If errorCnt > 0 Then
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Filters column B on the yellow fill so that only the flagged rows stay
                    ' visible.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.AutoFilter(Field:=2, Criteria1:=RGB(255, 255, 0), Operator:=Excel.XlAutoFilterOperator.xlFilterCellColor)
                Else
                    If GlobalVariable1.ValidateOrImport = "Validate" Then
                        ' With no flagged dates, the red copy is removed and only the original
                        ' sheet remains.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(validateSheetName).Delete()
                    End If
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Returns False on every path except an XML reply whose last DATA/RESULT text is exactly
    ''' "Yes".
    ''' </summary>
    Protected Function checkIfTallyInEduMode() As Boolean
        Dim tallyGUID2 As String = Nothing
        checkIfTallyInEduMode = False
        Try
            Dim LicenseInfo As String = Nothing
            GlobalVariable1.RequestXML = Nothing
            Try
                GlobalVariable1.RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Function</TYPE><ID>$$LicenseInfo</ID></HEADER><BODY><DESC><FUNCPARAMLIST><PARAM>IsEducationalMode</PARAM></FUNCPARAMLIST></DESC></BODY></ENVELOPE>"
                LicenseInfo = Nothing
                LicenseInfo = GlobalVariable1.Response_TallyRequest
            Catch ex As Exception

            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            ' In VB an empty string also equals Nothing, so a blank reply counts as no response
            ' and the function returns False.
            If LicenseInfo = Nothing Then
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(Me, "Please open Tally", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If
            Try
                ' Removes encoded carriage-return/line-feed pairs before the reply is parsed as
                ' XML.
                LicenseInfo = LicenseInfo.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try
            Try
                Dim pdocXml As New XmlDocument()
                ' Clearing the resolver stops the parser from fetching any external DTDs or
                ' entities the reply references.
                pdocXml.XmlResolver = Nothing
                pdocXml.Load(New IO.StringReader(LicenseInfo))
                Dim Body_nodelist As XmlNodeList
                Body_nodelist = pdocXml.DocumentElement.SelectNodes("/ENVELOPE/BODY")
                Dim body As XmlNode
                For Each body In Body_nodelist
                    Dim bodyLoop_NodeList As XmlNodeList
                    Dim bodyLoop As XmlNode
                    Dim bodyColln As XmlNode
                    bodyLoop_NodeList = body.SelectNodes("DATA")
                    For Each bodyLoop In bodyLoop_NodeList
                        Try
                            ' Each DATA node overwrites tallyGUID2, so when there are several, the
                            ' last RESULT decides the outcome.
                            tallyGUID2 = bodyLoop.SelectSingleNode("RESULT").InnerText
                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' A malformed reply is reported to the user, screen updating is turned back on,
                ' and the function returns False.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Function
            End Try
        Catch ex As Exception

        End Try
        If tallyGUID2 = "Yes" Then
            checkIfTallyInEduMode = True
        End If


    End Function

End Class
