' Fills a consolidate-ledgers form with the companies open in Tally and, on request, with the
' voucher types Tally reports. On load it reads company names over ODBC into a checked list and
' checks them all, then reads the active financial year start and end. The company list and the
' select-all box drive each other through their change events. Ext_AllLedger sends an XML export
' request through the shared RequestXML field and Response_TallyRequest, cleans the reply and
' parses voucher type names from it. When the reply does not parse, GetNewXMLFile rewrites it to
' disk without UDF lines so it can be parsed from that file.
Imports System.Data.Odbc
Imports System.Xml
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' If Tally cannot be reached, the handler shows a message and returns before AppendSecTblList
    ''' is cleared or the financial year is read.
    ''' </summary>
    Private Sub Frm_ConsolidateLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Daybook - Consolidate Ledgers"

        Try
            Dim lc_VchNode_arlst As New ArrayList
            Dim lc_advBlvchList As New ArrayList

            Cbo_OrderBy.SelectedIndex = 0

            Try
                Dim Report As String = Nothing
                Dim conn As New OdbcConnection
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matches the process bitness. If neither matches, conn keeps no connection
                    ' string, and Open throws into the Tally-not-opened handler.
                    If IntPtr.Size = 4 Then
                        conn = New OdbcConnection("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        conn = New OdbcConnection("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception

                End Try
                conn.Open()
                Dim ListOfCompanies As New OdbcCommand("Select $Name, $CompanyNumber from ListOfCompanies", conn)
                Dim Cmp_READER As OdbcDataReader = ListOfCompanies.ExecuteReader()
                'Setting the List Of Companies.
                Do While Cmp_READER.Read()
                    ' Only column 0, the company name, is added to the list.
                    Me.Clb_ListOfCompanies.Items.Add(Cmp_READER(0))
                Loop
                Cmp_READER.Close()
                conn.Close()
            Catch exw As Exception
                ' Any failure while opening the connection or reading companies is treated as
                ' Tally not running, and progress and Excel screen updating are reset before the
                ' message.
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            ' Checking this box raises its CheckedChanged handler, so every company starts
            ' checked.
            chk_SelectAllCompanies.Checked = True

        Catch ex As Exception
        End Try

        AppendSecTblList.Clear()
        Try
            ' Start and end are read in separate Try blocks, so a failure reading one still lets
            ' the other run.
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub chk_SelectAllCompanies_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SelectAllCompanies.CheckedChanged
        ' Unchecking clears the companies only when all are currently checked. When the box is
        ' cleared because a single company was unchecked, the other checks stay.
        If chk_SelectAllCompanies.Checked Then
            SelectAll(Clb_ListOfCompanies)
        ElseIf Clb_ListOfCompanies.CheckedItems.Count = Clb_ListOfCompanies.Items.Count Then
            UnSelectAll(Clb_ListOfCompanies)
        End If
    End Sub
    Private Sub Clb_ListOfCompanies_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Clb_ListOfCompanies.SelectedIndexChanged
        ' Append and Consolidate are shown only when more than one company is checked, and hidden
        ' for zero or one.
        If Clb_ListOfCompanies.CheckedItems.Count > 1 Then
            Chk_Append.Visible = True
            chk_Consolidate.Visible = True
        Else
            Chk_Append.Visible = False
            chk_Consolidate.Visible = False
        End If
        ' Setting chk_SelectAllCompanies here raises its CheckedChanged, which applies SelectAll,
        ' or UnSelectAll only while every company is still checked.
        If Clb_ListOfCompanies.Items.Count = Clb_ListOfCompanies.CheckedItems.Count Then
            chk_SelectAllCompanies.Checked = True
        Else
            chk_SelectAllCompanies.Checked = False
        End If
    End Sub
    Private Sub Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        ' When all voucher types are chosen, the type list and its select-all box are hidden.
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Ext_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Ext_SelectAll.Visible = True
        End If
    End Sub
    Private Sub Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ext_Select.CheckedChanged
        ' Fires both when the option is selected and when it is cleared, so the type list is
        ' emptied on every toggle before SpecificVchTypeIn_InputTab runs.
        Try
            Chk_Ext_VchType.Items.Clear()
            SpecificVchTypeIn_InputTab()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks Tally for voucher type statistics and, in select mode, fills Chk_Ext_VchType with the
    ''' returned names. An empty reply, or an empty list in select mode, ends it early.
    ''' </summary>
    Private Sub Ext_AllLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try

            Dim value As String = Nothing
            ' Response_TallyRequest sends the shared RequestXML field, so the field must be set
            ' before that call.
            RequestXML = Nothing
            STartProgressBar()
            Try
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>VchType Statistics</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""VchType Statistics"" ISMODIFY=""Yes""></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                value = Nothing
                value = Response_TallyRequest()
                Try
                    ' A Nothing reply throws here and is ignored, and the Nothing check below then
                    ' handles it.
                    value = value.Replace("?", "")

                Catch ex As Exception

                End Try

                Try

                    HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try

                HttpReplace()

            Catch ex As Exception

            End Try
            ' In VB, comparing a String with Nothing is also true for an empty string, so an empty
            ' reply exits here too.
            If value = Nothing Then
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End If

            Try
                Dim myString = value
                ' Strips encoded line breaks and &quot; before parsing, for example "a&#13;&#10;b"
                ' becomes "ab".
                Dim pattern = "&#13;&#10;|&#10;|&#13;|&quot;"
                Dim TrimRegex As New Regex(pattern, RegexOptions.Compiled)
                Dim TrimmedXML As String = TrimRegex.Replace(myString, "")
                value = TrimmedXML

            Catch ex As Exception

            End Try
            Try

                ' ChrW(5) is not a legal XML 1.0 character, so it is replaced with a space before
                ' loading.
                value = value.Replace(ChrW(5), " ")
            Catch ex As Exception

            End Try

            Try
                Dim xdoc As New XmlDocument
                Try
                    ' If the text is not well-formed, it is rewritten to test_Db.XML without UDF
                    ' lines and loaded from there. A second failure falls to the outer Catch
                    ' message.
                    xdoc.Load(New StringReader(value))
                Catch ex As Exception
                    GetNewXMLFile(value)
                    xdoc.Load(pfFolderPath & "\Fabrikam\T_CAAT\test_Db.XML")
                End Try

                Dim nodeList__xmlds As XmlNodeList
                ' Selecting "/ENVELOPE" yields the root only when it is named ENVELOPE, so the
                ' loop runs at most once, and any other root gives no types.
                nodeList__xmlds = xdoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim AUDITSTATNAME As String = Nothing
                Dim Loadtally_arlst As New ArrayList
                Dim ToDate_Load As String = Nothing
                Dim Tally_Version As New ArrayList
                For Each node As XmlNode In nodeList__xmlds
                    Dim i_cnt = 0
                    Dim nodeList As XmlNodeList
                    nodeList = node.SelectNodes("AUDITSTATNAME")
                    For Each tdata2 As XmlNode In nodeList
                        Try
                            AUDITSTATNAME = tdata2.InnerText
                            Loadtally_arlst.Add(AUDITSTATNAME)
                        Catch ex As Exception
                        End Try

                    Next
                    If Rb_Ext_Select.Checked Then
                        ' Names are copied by index from Loadtally_arlst. For example, three
                        ' AUDITSTATNAME nodes give indices 0 to 2.
                        For x As Integer = 0 To nodeList.Count - 1
                            Try
                                Chk_Ext_VchType.Items.Add(Loadtally_arlst(x))
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                Next

                If Rb_Ext_All.Checked Then

                ElseIf Rb_Ext_Select.Checked Then
                    ' In select mode an empty list means Tally returned no voucher types, so the
                    ' user is told and the Excel settings are restored before exit.
                    If Chk_Ext_VchType.Items.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("There are no voucher types for the specified period.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                End If
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            EndProgressBar()
        End Try
    End Sub
    ''' <summary>
    ''' Any error here is swallowed, which leaves the caller's load of test_Db.XML to fail and
    ''' report.
    ''' </summary>
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\Fabrikam\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\Fabrikam\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first so a CR LF pair splits once: "a" & vbCrLf & "b" gives "a" and
            ' "b", with no empty line between.
            Dim arrLine() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Thread.Sleep(3000)
            Try
                Dim objlist As List(Of String) = New List(Of String)(arrLine)
                ' Walking from the last index down lets RemoveAt drop a line without shifting the
                ' indices still to be checked.
                For i As Integer = objlist.Count - 1 To 0 Step -1
                    Dim subsStr As String = "<UDF:"
                    Dim Oth_subsStr As String = "</UDF:"
                    ' The whole line holding a UDF opening or closing tag is dropped, along with
                    ' any other text on that line.
                    If objlist(i).Contains(subsStr) Or objlist(i).Contains(Oth_subsStr) Then
                        objlist.RemoveAt(i)
                    End If
                Next
                System.IO.File.WriteAllLines(pfFolderPath & "\Fabrikam\T_CAAT\test_Db.XML", objlist)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps a two-digit month string to its three-letter English name, for example "07" gives
    ''' "Jul". Anything else, such as "7" or "13", comes back unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            Dim ex_Name As String
            If Num = "01" Then
                ex_Name = "Jan"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "02" Then
                ex_Name = "Feb"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "03" Then
                ex_Name = "Mar"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "04" Then
                ex_Name = "Apr"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "05" Then
                ex_Name = "May"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "06" Then
                ex_Name = "Jun"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "07" Then
                ex_Name = "Jul"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "08" Then
                ex_Name = "Aug"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "09" Then
                ex_Name = "Sep"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "10" Then
                ex_Name = "Oct"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "11" Then
                ex_Name = "Nov"
                getMonthName = ex_Name
                Exit Function
            ElseIf Num = "12" Then
                ex_Name = "Dec"
                getMonthName = ex_Name
                Exit Function
            End If
        Catch ex As Exception
        End Try
        Return Num
    End Function
End Class
