' Fetches a Statistics report through the request helpers, passes the reply through a scratch
' Excel worksheet and the clipboard, parses it as XML, and records a count per STATNAME in
' statsdt. BeforeImportStats is called once with BeforeImportIsTrue set to add the baseline rows.
' A later call without it fills in the after count and the difference, but only for names already
' present. GetNewXMLFile is the fallback when the reply will not parse: it writes a copy without
' UDF lines to a per-user file, which BeforeImportStats loads and later deletes. The other members
' handle form controls, COM release and OleDb parameter binding.
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Partial Public Class Frm_ImportIntegratedVouchers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a Statistics export request, sends it and turns the reply into statsdt rows; Custom
    ''' adds a date range built from MinYear and MaxYear to the request.
    ''' </summary>
    Protected Sub BeforeImportStats(BeforeImportIsTrue As Boolean, Custom As Boolean)
        Try
            ' Every exit path below stops this progress bar, and the Finally block turns screen
            ' updating and alerts back on.
            STartProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            Dim LedgerName As String = Nothing
            RequestXML = Nothing

            Try
                ' Without Custom the request carries no period variables at all.
                If Custom = False Then
                    RequestXML = "<ENVELOPE>" + _
                    "<HEADER>" + _
                        "<VERSION>1</VERSION>" + _
                        "<TALLYREQUEST>Export</TALLYREQUEST>" + _
                        "<TYPE>Data</TYPE>" + _
                        "<ID>Statistics</ID>" + _
                    "</HEADER>" + _
                    "<BODY>" + _
                        "<DESC>" + _
                            "<STATICVARIABLES>" + _
                            "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + _
                            "</STATICVARIABLES>" + _
                            "<TDL><TDLMESSAGE>" + _
                                "<REPORT NAME=""Statistics"" ISMODIFY=""Yes"">" + _
                                "</REPORT>" + _
                            "</TDLMESSAGE></TDL>" + _
                        "</DESC>" + _
                    "</BODY>" + _
                    "</ENVELOPE>"
                Else

                    If Custom = True Then
                        ' The range runs from 01/04 of MinYear to 31/03 of MaxYear, written day
                        ' first.
                        RequestXML = "<ENVELOPE>" + _
                        "<HEADER>" + _
                            "<VERSION>1</VERSION>" + _
                            "<TALLYREQUEST>Export</TALLYREQUEST>" + _
                            "<TYPE>Data</TYPE>" + _
                            "<ID>Statistics</ID>" + _
                        "</HEADER>" + _
                        "<BODY>" + _
                            "<DESC>" + _
                                "<STATICVARIABLES>" + _
                                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" + _
                                "<SVFROMDATE TYPE=""Date"">01/04/" & MinYear & "</SVFROMDATE>" + _
                                "<SVTODATE TYPE=""Date"">31/03/" & MaxYear & "</SVTODATE>" + _
                                "</STATICVARIABLES>" + _
                                "<TDL><TDLMESSAGE>" + _
                                    "<REPORT NAME=""Statistics"" ISMODIFY=""Yes"">" + _
                                    "</REPORT>" + _
                                "</TDLMESSAGE></TDL>" + _
                            "</DESC>" + _
                        "</BODY>" + _
                        "</ENVELOPE>"
                    End If

                End If

                Try
                    ' The request goes into the shared field gReSecFld before
                    ' Response_TallyRequest, which takes no arguments, is called; its reply
                    ' becomes LedgerName.
                    gReSecFld = RequestXML
                Catch ex As Exception

                End Try

                LedgerName = Nothing
                LedgerName = Response_TallyRequest()
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' Exit Sub here still runs the outer Finally, which also turns alerts back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(Me, "Error in Tally Connection: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim Xmlstr As String = Nothing
            Xmlstr = RTxt_XML.Text
            Xmlstr = LedgerName

            Clipboard.SetText(Xmlstr)

            Dim walletws As Object
            ' Adds a scratch sheet after the active sheet; the new sheet becomes active, which is
            ' why the writes, copy and delete below all address ActiveSheet.
            walletws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name()))
            Dim ci As Integer
            Dim ri As Integer
            ci = 1
            ri = 1
            Dim clipText As String = Clipboard.GetText()
            ' Splits the reply on carriage returns into lines and each line on tabs into cells, so
            ' the third line's second field lands in row 3, column 2.
            Dim columns As String() = clipText.Split(ChrW(13))
            For Each col As String In columns
                ci = 1
                Dim rows As String() = col.Split(vbTab)
                For Each row As String In rows
                    Try
                        ' Wrapping each STATNAME in its own STAT element is what lets
                        ' SelectNodes("STAT") find the names during parsing, while the STATVALUE
                        ' elements stay outside those wrappers.
                        If row.Contains("<STATNAME>") = True Then
                            row = row.Replace("<STATNAME>", "<STAT><STATNAME>")
                        End If
                        If row.Contains("</STATNAME>") = True Then
                            row = row.Replace("</STATNAME>", "</STATNAME></STAT>")
                        End If

                        ' A cell that cannot be written is logged and left empty, but ci still
                        ' advances.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(ri, ci).Value = row
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try
                    ci = ci + 1
                Next
                ri = ri + 1
            Next
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Columns.WrapText = False
                Globals.ThisAddIn.Application.ActiveSheet.rows.autofit
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Catch ex As Exception

            End Try

            Try
                ' Only column A is copied, so just the first tab field of each line comes back in
                ' the clipboard text read next.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                Globals.ThisAddIn.Application.Selection.Copy

            Catch ex As Exception

            End Try

            LedgerName = Clipboard.GetText

            Try
                ' Strips double quotes from the copied text and trims it.
                LedgerName = LedgerName.Replace("""", "").Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                ' Alerts are off, so deleting the scratch sheet shows no confirmation prompt.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
            Catch ex As Exception

            End Try

            ' In VB a String equals Nothing when it is empty, so an empty copy also ends the
            ' method with nothing recorded.
            If LedgerName = Nothing Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                ' Removes encoded carriage returns and line feeds before parsing: paired ones
                ' first, then any single ones left.
                LedgerName = LedgerName.Replace("&#13;&#10;", "")
            Catch ex As Exception

            End Try
            Try
                LedgerName = LedgerName.Replace("&#13;", "")
            Catch ex As Exception

            End Try
            Try
                LedgerName = LedgerName.Replace("&#10;", "")
            Catch ex As Exception

            End Try

            Dim root As XmlNode
            Try
                Dim doc As New XmlDocument()
                Try
                    ' If the text does not parse, the UDF-free file is loaded instead; if that
                    ' also fails, the outer handler shows the message.
                    doc.Load(New StringReader(LedgerName))
                Catch ex As Exception
                    GetNewXMLFile(LedgerName)
                    doc.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End Try

                root = doc.DocumentElement
                ' The absolute path /ENVELOPE matches only a root ENVELOPE element, so this loop
                ' runs at most once.
                Dim Cust As XmlNodeList = root.SelectNodes("/ENVELOPE")
                Dim leac As String = ""
                For Each T As XmlNode In Cust
                    Dim i As Integer = 0
                    ' i counts STAT elements and K counts STATVALUE elements, and the i = K test
                    ' pairs them by position: the third STAT (i = 2) takes its count from the
                    ' third STATVALUE (K = 2).
                    For Each leacparent As XmlNode In T.SelectNodes("STAT")
                        Try
                            ' If STATNAME is missing, leac keeps the previous statistic's name.
                            leac = leacparent.SelectSingleNode("STATNAME").InnerText
                        Catch ex As Exception

                        End Try
                        Dim j As Integer = 0
                        Dim K As Integer = 0
                        Try
                            For Each leacparentValue As XmlNode In T.SelectNodes("STATVALUE")
                                If i = K Then
                                    Dim StatDirect As String = Nothing
                                    Dim StatCancelled As String = Nothing
                                    Try
                                        StatDirect = leacparentValue.SelectSingleNode("STATDIRECT").InnerText
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        StatCancelled = leacparentValue.SelectSingleNode("STATCANCELLED").InnerText
                                    Catch ex As Exception

                                    End Try

                                    ' The baseline pass appends one row per statistic, with the
                                    ' name in column 0 and the count in column 1.
                                    If BeforeImportIsTrue = True Then
                                        Try
                                            statsdt.Rows.Add()
                                            statsdt.Rows(statsdt.Rows.Count - 1)(0) = leac
                                            statsdt.Rows(statsdt.Rows.Count - 1)(1) = StatDirect
                                        Catch ex As Exception

                                        End Try
                                    Else

                                        ' Finds the first row whose column 0 matches the name. A
                                        ' name missing from the baseline leaves RowCont at -1, so
                                        ' the write below throws and that statistic is skipped.
                                        Dim RowCont As Integer = -1
                                        For rowlop As Integer = 0 To statsdt.Rows.Count - 1
                                            If RowCont > -1 Then
                                                Exit For
                                            End If
                                            If statsdt.Rows(rowlop)(0).ToString() = leac Then
                                                RowCont = rowlop
                                            End If
                                        Next

                                        Try
                                            statsdt.Rows(RowCont)(2) = StatDirect
                                            ' Column 3 is the after count minus the before count,
                                            ' using late-bound conversion: 120 before and 150
                                            ' after give 30.
                                            statsdt.Rows(RowCont)(3) = statsdt.Rows(RowCont)(2) - statsdt.Rows(RowCont)(1)
                                        Catch ex As Exception

                                        End Try

                                    End If
                                End If

                                K = K + 1
                            Next
                        Catch ex As Exception

                        End Try
                        i = i + 1
                    Next
                Next
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            EndProgressBar()
            Try
                ' Removes the fallback file if the fallback parse created it; the error exits
                ' above skip this step.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(Me, ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Runs on every exit, including each Exit Sub, so Excel is left with updating and
            ' alerts on.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub

    ''' <summary>
    ''' Releases the COM wrapper and forces a collection either way; setting obj to Nothing clears
    ''' only this ByVal parameter, not the caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes any earlier fallback file, then writes the reply with UDF tag lines removed. Errors
    ''' are swallowed here, so a failed write shows up when the caller loads the file.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try

            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' CR LF is listed first so that a Windows line ending splits once and leaves no empty
            ' entry.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(lines)
            ' Walks backwards so RemoveAt does not shift the lines still to be checked.
            For i As Integer = list.Count - 1 To 0 Step -1
                ' A line goes if it holds either tag, along with anything else on that line.
                If list(i).Contains("<UDF:") = True Or list(i).Contains("</UDF:") = True Then
                    list.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & Environment.UserName & "\test_Db.XML", list)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chk_Attendance_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Attendance.CheckedChanged
        ' Checking clears the accounting, inventory, bill-wise and cost-centre choices and
        ' disables both group boxes; unchecking restores only rb_Accounting and re-enables the
        ' boxes.
        If chk_Attendance.Checked = True Then
            rb_Accounting.Checked = False
            rb_Inventories.Checked = False
            chk_BillWise.Checked = False
            chk_CostCentres.Checked = False

            GroupBox1.Enabled = False
            GroupBox4.Enabled = False
        Else
            rb_Accounting.Checked = True
            GroupBox1.Enabled = True
            GroupBox4.Enabled = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Shown modally, so this form waits until the tip form closes.
        Dim Frm As New Frm_TCAAT_TipOftheDay
        Frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Adds the parameters in array order, which is the order OleDb binds positional placeholders;
    ''' a Nothing array leaves cmd unchanged.
    ''' </summary>
    Private Shared Sub AssignParameters(cmd As OleDbCommand, cmdParameters As OleDbParameter())
        If cmdParameters Is Nothing Then
        Else
            For Each parm As OleDbParameter In cmdParameters
                cmd.Parameters.Add(parm)
            Next
        End If
    End Sub
End Class
