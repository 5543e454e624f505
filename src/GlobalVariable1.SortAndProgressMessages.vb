' Collects shared helpers for an Excel add-in: making sheet and field names unique, styling a form
' and setting its tab order, finding a column's data category from an OLE DB schema query, turning
' a column number into letters, and showing captions in a shared progress window. Both naming
' helpers restart their scan after every rename, so the name they return matches no entry in the
' list they check. Most progress methods call EndPrb before Show, so the old window is closed
' before the new caption appears. The methods without a Start prefix only show, and their Start
' wrappers add the close. Errors in Stylize and in every progress method are caught and ignored.
Imports Excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Returns a sheet name that no worksheet in the active workbook uses. It edits the candidate
    ''' and checks again until nothing matches. For example, with sheets "Data" and "Data1", "Data"
    ''' becomes "Data1" and then "Data2".
    ''' </summary>
    Public Shared Function ListOfSheetNames(NewSheetName As String) As String
        Dim activeWB As Excel.Workbook = Globals.ThisAddIn.Application.ActiveWorkbook
        ' i is only appended while the name ends in a non-digit. i.ToString always ends in a
        ' digit, so every later clash takes the increment branch.
        Dim i As Integer = 1
        NewSheetName = NewSheetName
ReCheck:
        ' sh is late-bound, so sh.name is resolved at run time against each worksheet in the
        ' collection.
        For Each sh In activeWB.Worksheets
            If sh.name = NewSheetName Then
                ' Only the last character is tested. "Sheet12" becomes "Sheet13", and "Sheet9"
                ' becomes "Sheet" plus 10, which is "Sheet10".
                Dim LastCharAfterLoop As String = NewSheetName.Substring(NewSheetName.Length - 1)
                If IsNumeric(LastCharAfterLoop) Then
                    NewSheetName = NewSheetName.Substring(0, NewSheetName.Length - 1)
                    NewSheetName &= CInt(LastCharAfterLoop) + 1
                Else
                    ' The first clash on a name with no trailing digit appends i, which is still 1
                    ' at that point, so "Report" becomes "Report1".
                    NewSheetName &= i.ToString
                End If
                i += 1
                ' Jumping back restarts the For Each from the first sheet. The changed name is
                ' then compared against every sheet, including ones already checked.
                GoTo ReCheck
            End If
        Next
        ' This is reached only after a full pass with no match.
        Return NewSheetName
    End Function

    ''' <summary>
    ''' Works the same way as ListOfSheetNames, but checks against the shared gCFOrderFields list by
    ''' each entry's ToString. "Qty" with "Qty" and "Qty1" in the list returns "Qty2".
    ''' </summary>
    Public Shared Function CheckListOfFieldName(FieldName As String) As String
        Dim iCtr As Integer
        Dim i As Integer = 1
ReCheck:
        For iCtr = 0 To gCFOrderFields.Count - 1
            ' Matching uses the = operator on strings, and the loop restarts after each rename
            ' because the GoTo resets iCtr to 0.
            If (gCFOrderFields(iCtr).ToString = FieldName) Then
                Dim LastCharAfterLoop As String = FieldName.Substring(FieldName.Length - 1)
                If IsNumeric(LastCharAfterLoop) Then
                    FieldName = FieldName.Substring(0, FieldName.Length - 1)
                    FieldName &= CInt(LastCharAfterLoop) + 1
                Else
                    FieldName &= i.ToString
                End If
                i += 1
                GoTo ReCheck
            End If
        Next
        Return FieldName
    End Function

    ''' <summary>
    ''' frm is untyped, so the property sets and the TabOrderManager call are late-bound. The
    ''' function always returns 0, and any error in the outer block is ignored.
    ''' </summary>
    Public Shared Function Stylize(frm)
        Try
            ' Border style, double buffering and smoothing are applied only to Form instances. Tab
            ' ordering below still runs for any other object passed in.
            If TypeOf frm Is Form Then
                frm.formborderstyle = BorderStyle.FixedSingle
                Try
                    ' If SetDoubleBuffered or the Graphics access throws, the inner Catch stops it
                    ' here, so tab ordering still runs.
                    ExtensionMethods.ExtensionMethods.SetDoubleBuffered(frm)
                    frm.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Catch ex As Exception
                    'Ignore faulty form
                End Try
            End If
            ' doCall is True at this point, so the AcrossFirst branch is the one taken.
            Dim doCall As Boolean = True
            Dim scheme As TabOrderManager.TabScheme
            If doCall Then
                scheme = TabOrderManager.TabScheme.AcrossFirst
            Else
                scheme = TabOrderManager.TabScheme.DownFirst
            End If
            ' TabOrderManager receives the same object passed to Stylize. SetTabOrder applies the
            ' chosen scheme to it.
            Dim tom As New TabOrderManager(frm)
            tom.SetTabOrder(scheme)

        Catch
        End Try

        Return 0
    End Function


    ''' <summary>
    ''' Returns the category string ("text", "Number", "Date" or "Currency") of the column named by
    ''' SelCol. It gets this by reading the schema tables and columns of the data source. It returns
    ''' Nothing when the name is not found or the column's type code is in none of the lists below.
    ''' </summary>
    Public Shared Function CompPriFlds(SelCol As String) As String
        Dim IType As New ArrayList
        Dim ColNames As New ArrayList

        Dim SelectSql As String = Nothing
        Dim SltType As String = Nothing
        Dim cnn

        ' The gREeCAATDemo flag selects a fixed Access database file. Otherwise the source is the
        ' workbook path held in s, opened through the ACE provider as Excel with a header row.
        If gREeCAATDemo = True Then
            cnn = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & "C:\ProgramData\WINCER\T_CAAT\Wincer.mdb" & ";Jet OLEDB:Database Password=;")
        Else
            cnn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
        End If

        cnn.Open()
        Dim i As Integer
        ' Table lists every table in the source. Column lists columns restricted by tabname in the
        ' third restriction slot, which is the table name.
        Dim Table As DataTable = cnn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing})
        Dim Column As DataTable = cnn.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, tabname, Nothing})
        For j = 0 To Column.Rows.Count - 1
            ' i is declared outside this loop. When no table name matches, the For finishes with i
            ' equal to Table.Rows.Count, which the test below relies on.
            For i = 0 To Table.Rows.Count - 1
                If Table.Rows(i).Item("TABLE_NAME").ToString = Column.Rows(j).Item("TABLE_NAME").ToString Then Exit For
            Next
            ' Columns whose table is missing from Table, or whose TABLE_TYPE is anything other
            ' than "TABLE", are skipped before classification.
            If (i >= Table.Rows.Count OrElse Table.Rows(i).Item("TABLE_TYPE").ToString <> "TABLE") Then
                Continue For
            End If
            ' cs holds the numeric DATA_TYPE code. The If/ElseIf chain sorts it into one category,
            ' and only the first matching branch is used.
            Dim cs = Column.Rows(j).Item("DATA_TYPE")

            ' Incase field type specified as Character
            If (cs = 130 _
                    OrElse cs = 201 _
                    OrElse cs = 129 _
                    OrElse cs = 202 _
                ) Then
                ColNames.Add(Column.Rows(j).Item("COLUMN_NAME").ToString)
                IType.Add("text")
                'Incase field type specified as Number
            ElseIf (cs = 3 _
                    OrElse cs = 4 _
                    OrElse cs = 2 _
                    OrElse cs = 14 _
                    OrElse cs = 5 _
                    OrElse cs = 131 _
                    OrElse cs = 16 _
                    OrElse cs = 21 _
                    OrElse cs = 19 _
                    OrElse cs = 18 _
                    OrElse cs = 17 _
                    OrElse cs = 20 _
                ) Then
                ' ColNames and IType are filled in step, so index J in one list lines up with
                ' index J in the other during the lookup below.
                ColNames.Add(Column.Rows(j).Item("COLUMN_NAME").ToString)
                IType.Add("Number")
                'Incase field type specified as Date
            ElseIf (cs = 7 _
                    OrElse cs = 133 _
                    OrElse cs = 135 _
                    OrElse cs = 131 _
                ) Then
                ' Code 131 is also in the Number list above, so a column with that code is
                ' recorded as "Number" and never reaches this branch.
                ColNames.Add(Column.Rows(j).Item("COLUMN_NAME").ToString)
                IType.Add("Date")
            ElseIf (cs = 6) Then '6 = OleDbType.Currency
                ColNames.Add(Column.Rows(j).Item("COLUMN_NAME").ToString)
                IType.Add("Currency")
            End If
        Next
        ' The connection is closed before the lookup; everything after this point works on the two
        ' in-memory lists.
        cnn.Close()
        For J = 0 To ColNames.Count - 1
            ' Square brackets are removed before comparing, so "[Amount]" matches a column named
            ' "Amount". Matching is exact and case-sensitive, as ColNames(J) = SelCol compares two
            ' strings with the = operator.
            SelCol = SelCol.Replace("[", "")
            SelCol = SelCol.Replace("]", "")
            ' The first column with that name wins. If two tables share a column name, the earlier
            ' row in the schema table decides the type.
            If ColNames(J) = SelCol Then
                SelectSql = ColNames(J)
                SltType = IType(J)
                Exit For
            End If
        Next

        Return SltType
    End Function

    ''' <summary>
    ''' Maps 1 to 52 onto sheet column letters, so 1 gives "A", 26 gives "Z" and 28 gives "AB". Any
    ''' other value, such as 53 or 0, is returned as its own number in text form, for example "53".
    ''' </summary>
    Public Shared Function SortColumn(ByVal ColNum As Integer) As String
        Select Case ColNum
            Case 1
                Return "A"
            Case 2
                Return "B"
            Case 3
                Return "C"
            Case 4
                Return "D"
            Case 5
                Return "E"
            Case 6
                Return "F"
            Case 7
                Return "G"
            Case 8
                Return "H"
            Case 9
                Return "I"
            Case 10
                Return "J"
            Case 11
                Return "K"
            Case 12
                Return "L"
            Case 13
                Return "M"
            Case 14
                Return "N"
            Case 15
                Return "O"
            Case 16
                Return "P"
            Case 17
                Return "Q"
            Case 18
                Return "R"
            Case 19
                Return "S"
            Case 20
                Return "T"
            Case 21
                Return "U"
            Case 22
                Return "V"
            Case 23
                Return "W"
            Case 24
                Return "X"
            Case 25
                Return "Y"
            Case 26
                Return "Z"
            Case 27
                Return "AA"
            Case 28
                Return "AB"
            Case 29
                Return "AC"
            Case 30
                Return "AD"
            Case 31
                Return "AE"
            Case 32
                Return "AF"
            Case 33
                Return "AG"
            Case 34
                Return "AH"
            Case 35
                Return "AI"
            Case 36
                Return "AJ"
            Case 37
                Return "AK"
            Case 38
                Return "AL"
            Case 39
                Return "AM"
            Case 40
                Return "AN"
            Case 41
                Return "AO"
            Case 42
                Return "AP"
            Case 43
                Return "AQ"
            Case 44
                Return "AR"
            Case 45
                Return "AS"
            Case 46
                Return "AT"
            Case 47
                Return "AU"
            Case 48
                Return "AV"
            Case 49
                Return "AW"
            Case 50
                Return "AX"
            Case 51
                Return "AY"
            Case 52
                Return "AZ"
            Case Else
                Return ColNum
        End Select
    End Function

    ''' <summary>
    ''' Each Prog_ method closes the current progress window and shows a caption naming one result
    ''' view. A doubled quote inside the literal prints a single quote mark, so this one shows
    ''' Loading Results..."Fully Matched".
    ''' </summary>
    Public Shared Sub Prog_Full()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Fully Matched""")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Primary()
        Try
            EndPrb()
            ' The GSTR2_PrimaryFile value is read when the method runs, so the caption shows
            ' whatever name is stored at that moment.
            WINCER_PF.processThread.Show("Loading Results...""Only In " & GSTR2_PrimaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Secondary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Only In " & GSTR2_SecondaryFile & """")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The caption for this Primary variant names GSTR2_SecondaryFile. Prog_Avl_Secondary names
    ''' GSTR2_PrimaryFile.
    ''' </summary>
    Public Shared Sub Prog_Avl_Primary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""NFM In " & GSTR2_SecondaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Avl_Secondary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""NFM In " & GSTR2_PrimaryFile & """")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Prog_Part_Primary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Partial In " & GSTR2_PrimaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Part_Secondary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Partial In " & GSTR2_SecondaryFile & """")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Prog_ColWise()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...Column-Wise Matching")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Prog_Null_Primary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""GSTIN Null In " & GSTR2_PrimaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Null_Secondary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""GSTIN Null In " & GSTR2_SecondaryFile & """")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Prog_PartialMatching()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...Partial Matching")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_ColWise_3Cond()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...With 3 Conditions")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_ColWise_2Cond()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...With 2 Conditions")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_ColWise_1Cond()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...With 1 Conditions")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Prog_Consolidate()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Consolidated""")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Prog_Sum_Primary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Summarized on " & GSTR2_PrimaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Sum_Secondary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Summarized on " & GSTR2_SecondaryFile & """")
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Closes the progress window, then shows the playback caption through RedAloud.
    ''' </summary>
    Public Shared Sub StartRedAloud()
        Try
            EndPrb()
            RedAloud()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the caption without closing first, so callers that need a fresh window go through
    ''' StartRedAloud.
    ''' </summary>
    Public Shared Sub RedAloud()
        Try
            WINCER_PF.processThread.Show("Playing... To stop minimize the workbook")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub Download_Msg()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Downloading... Please wait...")
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' The caption joins both file names, with the primary first, for example Loading
    ''' Results..."Increase In A/Decrease In B".
    ''' </summary>
    Public Shared Sub Prog_Inc_Primary_Desc_Secondary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Increase In " & GSTR2_PrimaryFile & "/Decrease In " & GSTR2_SecondaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub Prog_Inc_Seconday_Desc_Primary()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Results...""Increase In " & GSTR2_SecondaryFile & "/Decrease In " & GSTR2_PrimaryFile & """")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Closes the window, then shows the generic caption through StartPrB.
    ''' </summary>
    Public Shared Sub STartProgressBar()
        Try
            EndPrb()
            StartPrB()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The StartProb_ methods differ only in the period named in the caption. Each closes the
    ''' window before showing.
    ''' </summary>
    Public Shared Sub StartProb_Day()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Day Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProb_DayOfWeek()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Day of Week Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProb_Month()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Month Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProb_Quarter()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Quarter Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProb_Year()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Year Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProb_DayOfMonth()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Day of Month Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProb_WeekOfYear()
        Try
            EndPrb()
            WINCER_PF.processThread.Show("Loading Week of Year Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows the generic caption without closing first. STartProgressBar is the variant that closes
    ''' first.
    ''' </summary>
    Public Shared Sub StartPrB()
        Try
            WINCER_PF.processThread.Show("Loading Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Every close in this file goes through here. Any exception from Close is ignored, so it can
    ''' be called even when no window is open.
    ''' </summary>
    Public Shared Sub EndPrb()
        Try
            WINCER_PF.processThread.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' EndProgressBar has no Try block of its own and relies on the one in EndPrb.
    ''' </summary>
    Public Shared Sub EndProgressBar()
        EndPrb()
    End Sub
    ''' <summary>
    ''' Closes the window and then shows the StartPrB1 caption. StartProgressBar2 pairs with
    ''' StartPrB2 in the same way.
    ''' </summary>
    Public Shared Sub StartProgressBar1()
        Try
            EndPrb()
            StartPrB1()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartPrB1()
        Try
            WINCER_PF.processThread.Show("Getting Data from Tally...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartProgressBar2()
        Try
            EndPrb()
            StartPrB2()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartPrB2()
        Try
            WINCER_PF.processThread.Show("Loading Data with Ledger Name from Tally...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' MTBMsg1, MTB_Append and MTB_Consolidate only show a caption. Their Start counterparts call
    ''' EndPrb first.
    ''' </summary>
    Public Shared Sub MTBMsg1()
        Try
            WINCER_PF.processThread.Show("Importing Trial Balances of Selected Companies...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartMTBMsg1()
        Try
            EndPrb()
            MTBMsg1()
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub MTB_Append()
        Try
            WINCER_PF.processThread.Show("Files are being Appended...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartMTB_Append()
        Try
            EndPrb()
            MTB_Append()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub MTB_Consolidate()
        Try
            WINCER_PF.processThread.Show("Files are being Consolidated...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartMTB_Consolidate()
        Try
            EndPrb()
            MTB_Consolidate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the April caption without closing first. StartAprProgress is the variant that closes
    ''' the window before showing it.
    ''' </summary>
    Public Shared Sub StartApr()
        Try
            WINCER_PF.processThread.Show("Loading April Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartAprProgress()
        Try
            EndPrb()
            StartApr()
        Catch ex As Exception

        End Try
    End Sub
End Class
