' Builds SQL SELECT statements as text from shared state, for a table whose rows carry a
' validation status in the [gReSecFld] column. Both public functions read the same inputs: the
' display columns in gRESelFld_ToDis, up to three lists of filter values (AryVerifyPattern,
' AryVerifyPattern1, AryVerifyPattern2), the mode strings gRePeriodType, TANValidation,
' TanSpecific and GSTINStateCode, and the column and table names held in the gRe* fields and
' tabname. Each function first turns the lists into comma-separated IN-list literals, then picks
' one statement shape through nested string comparisons, returns it and copies tabname into
' DrilFileName. Nothing is executed here, so a caller must set every shared value first and then
' run the returned text itself. Empty Catch blocks absorb errors, so a failure shows up only as a
' missing fragment or a Nothing result.
Imports System.Data.OleDb

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Picks the statement shape by gRePeriodType first (valid only, invalid only or both), then by
    ''' TANValidation (True, False or All), then by TanSpecific and GSTINStateCode. When a compared
    ''' value matches no branch at some level, nothing is assigned to the function name and it
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function VerifyPattern() As String

        Dim strPattern As String
        Dim strPattern1 As String
        Dim strPattern2 As String
        Dim Drilvp As String
        Try
            ' Builds the bracketed select list from gRESelFld_ToDis, so Name and GSTIN become
            ' [Name],[GSTIN]. Starting from Nothing works because & treats Nothing as an empty
            ' string. With an empty list the loop never runs and TrimEnd throws on Nothing; the
            ' empty Catch then leaves strLogData as Nothing.
            Dim strLogData As String
            strLogData = Nothing
            Try
                For j As Integer = 0 To gRESelFld_ToDis.Count - 1
                    strLogData = strLogData & "[" & gRESelFld_ToDis.Item(j).ToString & "]" & ","
                Next
                strLogData = strLogData.TrimEnd(",")
            Catch ex As Exception
            End Try
            Try
                ' Each TANValidation mode fills only the lists its statements use: True needs
                ' Drilvp, False adds strPattern1, and All adds both strPattern1 and strPattern2.
                ' In False and All mode each list has its own Try, so one list that throws leaves
                ' the others as built.
                If TANValidation = "True" Then
                    For j As Integer = 0 To AryVerifyPattern.Count - 1
                        ' Wraps every value in double quotes and doubles any quote inside it, so
                        ' values 27 and AB"C join as "27","AB""C". In this mode numbers stay
                        ' quoted text, unlike the All mode below.
                        Drilvp = Drilvp & """" & AryVerifyPattern.Item(j).ToString.Replace("""", """""") & """" & ","
                    Next
                    Drilvp = Drilvp.TrimEnd(",")
                ElseIf TANValidation = "False" Then
                    Try
                        For j As Integer = 0 To AryVerifyPattern.Count - 1
                            Drilvp = Drilvp & """" & AryVerifyPattern.Item(j).ToString.Replace("""", """""") & """" & ","
                        Next
                        Drilvp = Drilvp.TrimEnd(",")
                    Catch ex As Exception
                    End Try
                    ' strPattern1 feeds the [gReMaxVal1] filters that TanSpecific codes 3 and 4
                    ' use in False mode.
                    Try
                        For j As Integer = 0 To AryVerifyPattern1.Count - 1
                            strPattern1 = strPattern1 & """" & AryVerifyPattern1.Item(j).ToString.Replace("""", """""") & """" & ","
                        Next
                        strPattern1 = strPattern1.TrimEnd(",")
                    Catch ex As Exception
                    End Try
                ElseIf TANValidation = "All" Then
                    Try
                        For j As Integer = 0 To AryVerifyPattern.Count - 1
                            ' Here SqlInValue decides for each value. For values 27 and AB"C this
                            ' builds 27,"AB""C", so numeric entries appear as bare numbers while
                            ' every other entry stays a quoted literal.
                            Drilvp = Drilvp & SqlInValue(AryVerifyPattern.Item(j).ToString) & ","
                        Next
                        Drilvp = Drilvp.TrimEnd(",")
                    Catch ex As Exception
                    End Try
                    Try
                        For j As Integer = 0 To AryVerifyPattern1.Count - 1
                            strPattern1 = strPattern1 & """" & AryVerifyPattern1.Item(j).ToString.Replace("""", """""") & """" & ","
                        Next
                        strPattern1 = strPattern1.TrimEnd(",")
                    Catch ex As Exception
                    End Try
                    ' strPattern2 is built only in All mode, where TanSpecific No filters
                    ' [gReMinVal] against it.
                    Try
                        For j As Integer = 0 To AryVerifyPattern2.Count - 1
                            strPattern2 = strPattern2 & """" & AryVerifyPattern2.Item(j).ToString.Replace("""", """""") & """" & ","
                        Next
                        strPattern2 = strPattern2.TrimEnd(",")
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
            ' Valid mode: every shape requires [gReSecFld] to equal the literal Valid, and the IN
            ' filters here allow no IS NULL, so a row with a null in a filtered column is left
            ' out.
            If gRePeriodType = "Show Valid Pattern" Then
                If TANValidation = "True" Then
                    ' True mode adds [gReMaxVal] and [gReMinVal] to the select list and filters on
                    ' [gReMaxVal] alone, against Drilvp.
                    VerifyPattern = "select " & strLogData & ",[" & gReMaxVal & "],[" & gReMinVal & "],[" & gReSecFld & "] from [" & tabname & "] " & _
         "where [" & gReSecFld & "]= ""Valid"" And " & _
         "([" & gReMaxVal & "] IN (" & Drilvp & "))"
                ElseIf TANValidation = "All" Then
                    ' In All mode both GSTINStateCode values give the same filters; Yes only adds
                    ' [gReintFld] to the select list. TanSpecific No adds a third filter,
                    ' [gReMinVal] against strPattern2, to the two filters that Yes applies.
                    If TanSpecific = "Yes" Then
                        If GSTINStateCode = "Yes" Then
                            VerifyPattern = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "] from [" & tabname & "] " & _
                      "where [" & gReSecFld & "]= ""Valid"" And " & _
                      "[" & gReMaxVal & "] In (" & Drilvp & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")"
                        ElseIf GSTINStateCode = "No" Then
                            VerifyPattern = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                      "where [" & gReSecFld & "]= ""Valid"" And " & _
                      "[" & gReMaxVal & "] In (" & Drilvp & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")"
                        End If
                    ElseIf TanSpecific = "No" Then
                        If GSTINStateCode = "Yes" Then
                            VerifyPattern = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "] from [" & tabname & "] " & _
                      "where [" & gReSecFld & "]= ""Valid"" And " & _
                      "[" & gReMaxVal & "] In (" & Drilvp & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ") And [" & gReMinVal & "] IN (" & strPattern2 & ")"
                        ElseIf GSTINStateCode = "No" Then
                            VerifyPattern = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                      "where [" & gReSecFld & "]= ""Valid"" And " & _
                      "[" & gReMaxVal & "] In (" & Drilvp & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ") And [" & gReMinVal & "] IN (" & strPattern2 & ")"
                        End If
                    End If
                    ' Trim with a one-character string removes that character from both ends of
                    ' the statement, one character per call. If no inner branch assigned a
                    ' statement, the call on Nothing throws, the Catch absorbs it, and the
                    ' function returns Nothing.
                    Try
                        VerifyPattern = VerifyPattern.Trim("d")
                        VerifyPattern = VerifyPattern.Trim("n")
                        VerifyPattern = VerifyPattern.Trim("A")
                    Catch ex As Exception
                    End Try
                ElseIf TANValidation = "False" Then
                    ' In False mode TanSpecific chooses the filter columns: 2 filters [gReMaxVal]
                    ' by Drilvp, 3 filters [gReMaxVal1] by strPattern1, and 4 applies both. These
                    ' shapes select only the display columns and [gReSecFld].
                    If TanSpecific = "2" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                         "where [" & gReSecFld & "]= ""Valid"" And " & _
                         "([" & gReMaxVal & "] IN (" & Drilvp & "))"
                    ElseIf TanSpecific = "3" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                          "where [" & gReSecFld & "]= ""Valid"" And " & _
                          "([" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    ElseIf TanSpecific = "4" Then
                        ' Code 4 joins the two conditions with And, so a row needs both a listed
                        ' [gReMaxVal] and a listed [gReMaxVal1].
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                             "where [" & gReSecFld & "]= ""Valid"" And " & _
                             "([" & gReMaxVal & "] IN (" & Drilvp & ")) And " & _
                             "([" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    Else
                        ' Any code other than 2, 3 or 4 keeps only the status condition and so
                        ' returns every Valid row of the table.
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                         "where [" & gReSecFld & "]= ""Valid"""
                    End If
                    Try
                        VerifyPattern = VerifyPattern.Trim("d")
                        VerifyPattern = VerifyPattern.Trim("n")
                        VerifyPattern = VerifyPattern.Trim("A")
                    Catch ex As Exception
                    End Try
                End If
            ElseIf gRePeriodType = "Show Invalid Pattern" Then
                ' Invalid mode: the True and False shapes match the single literal Invalid, while
                ' the All shapes match any of four invalid-reason values in [gReSecFld].
                If TANValidation = "True" Then
                    VerifyPattern = "Select " & strLogData & ",[" & gReMaxVal & "],[" & gReMinVal & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                        "where  [" & gReSecFld & "] = ""Invalid"" And " & _
                        "([" & gReMaxVal & "] IN (" & Drilvp & "))"
                ElseIf TANValidation = "All" Then
                    ' With TanSpecific Yes the only value filter is [gReMaxVal] against Drilvp;
                    ' unlike Valid mode, [gReMaxVal1] is not filtered here.
                    If TanSpecific = "Yes" Then
                        If GSTINStateCode = "Yes" Then
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "] from [" & tabname & "] " & _
                          "where  [" & gReSecFld & "] IN (""Invalid Format"", ""Invalid Length"", ""Invalid State Code"", ""Invalid Check Digit"") And [" & gReMaxVal & "] IN (" & Drilvp & ")"
                        ElseIf GSTINStateCode = "No" Then
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                           "where  [" & gReSecFld & "] IN (""Invalid Format"", ""Invalid Length"", ""Invalid State Code"", ""Invalid Check Digit"") And [" & gReMaxVal & "] IN (" & Drilvp & ")"
                        End If
                    ElseIf TanSpecific = "No" Then
                        If GSTINStateCode = "Yes" Then
                            ' TanSpecific No also keeps rows whose [gReMinVal] is null, so such a
                            ' row still appears when its status is one of the four invalid
                            ' reasons.
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "] from [" & tabname & "] " & _
                        "where  [" & gReSecFld & "] IN (""Invalid Format"", ""Invalid Length"", ""Invalid State Code"", ""Invalid Check Digit"") And [" & gReMaxVal & "] IN (" & Drilvp & ") And ([" & gReMinVal & "] IS NULL Or [" & gReMinVal & "] IN (" & strPattern2 & "))"
                        ElseIf GSTINStateCode = "No" Then
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                     "where  [" & gReSecFld & "] IN (""Invalid Format"", ""Invalid Length"", ""Invalid State Code"", ""Invalid Check Digit"") And [" & gReMaxVal & "] IN (" & Drilvp & ") And ([" & gReMinVal & "] IS NULL Or [" & gReMinVal & "] IN (" & strPattern2 & "))"
                        End If
                    End If
                    Try
                        VerifyPattern = VerifyPattern.Trim("d")
                        VerifyPattern = VerifyPattern.Trim("n")
                        VerifyPattern = VerifyPattern.Trim("A")
                    Catch ex As Exception
                    End Try
                ElseIf TANValidation = "False" Then
                    ' Uses the same TanSpecific codes as Valid mode, with the status literal
                    ' changed to Invalid.
                    If TanSpecific = "2" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                         "where [" & gReSecFld & "]= ""Invalid"" And " & _
                         "([" & gReMaxVal & "] IN (" & Drilvp & "))"
                    ElseIf TanSpecific = "3" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                          "where [" & gReSecFld & "]= ""Invalid"" And " & _
                          "([" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    ElseIf TanSpecific = "4" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                             "where [" & gReSecFld & "]= ""Invalid"" And " & _
                             "([" & gReMaxVal & "] IN (" & Drilvp & ")) And " & _
                             "([" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    Else
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                         "where [" & gReSecFld & "]= ""Invalid"""
                    End If
                    Try
                        VerifyPattern = VerifyPattern.Trim("d")
                        VerifyPattern = VerifyPattern.Trim("n")
                        VerifyPattern = VerifyPattern.Trim("A")
                    Catch ex As Exception
                    End Try
                End If
            ElseIf gRePeriodType = "Show Both Pattern" Then
                ' Both mode drops the status condition, so rows of any status are returned and
                ' only the value filters apply.
                If TANValidation = "True" Then
                    ' Returns rows of every status whose [gReMaxVal] is in Drilvp.
                    VerifyPattern = "Select " & strLogData & ",[" & gReMaxVal & "],[" & gReMinVal & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                        "Where [" & gReMaxVal & "] IN (" & Drilvp & ")"
                ElseIf TANValidation = "All" Then
                    If TanSpecific = "Yes" Then
                        If GSTINStateCode = "Yes" Then
                            ' Here [gReMaxVal1] may be null or in strPattern1, so rows with no
                            ' value in that column still pass, while [gReMaxVal] must still be in
                            ' Drilvp.
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "] from [" & tabname & "] " & _
                      "Where [" & gReMaxVal & "] IN (" & Drilvp & ") And ([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                        ElseIf GSTINStateCode = "No" Then
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                   "Where [" & gReMaxVal & "] IN (" & Drilvp & ") And ([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                        End If
                    ElseIf TanSpecific = "No" Then
                        If GSTINStateCode = "Yes" Then
                            ' TanSpecific No adds the same null-or-listed test for [gReMinVal]
                            ' against strPattern2.
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "] from [" & tabname & "] " & _
                      "Where [" & gReMaxVal & "] IN (" & Drilvp & ") And ([" & gReMinVal & "] IS NULL Or [" & gReMinVal & "] IN (" & strPattern2 & ")) And ([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                        ElseIf GSTINStateCode = "No" Then
                            VerifyPattern = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "] from [" & tabname & "] " & _
                  "Where [" & gReMaxVal & "] IN (" & Drilvp & ") And ([" & gReMinVal & "] IS NULL Or [" & gReMinVal & "] IN (" & strPattern2 & ")) And ([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                        End If
                    End If
                ElseIf TANValidation = "False" Then
                    If TanSpecific = "2" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                         "where [" & gReMaxVal & "] IN (" & Drilvp & ")"
                    ElseIf TanSpecific = "3" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                          "where [" & gReMaxVal1 & "] IN (" & strPattern1 & ")"
                    ElseIf TanSpecific = "4" Then
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "] " & _
                             "where [" & gReMaxVal & "] IN (" & Drilvp & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")"
                    Else
                        ' Any other code returns every row of the table, with just the display
                        ' columns and [gReSecFld].
                        VerifyPattern = "select " & strLogData & ",[" & gReSecFld & "] from [" & tabname & "]"
                    End If
                    Try
                        VerifyPattern = VerifyPattern.Trim("d")
                        VerifyPattern = VerifyPattern.Trim("n")
                        VerifyPattern = VerifyPattern.Trim("A")
                    Catch ex As Exception
                    End Try
                End If
            End If
            ' Copies the queried table name into shared state. This runs once statement building
            ' ends, even when no branch matched and the result is Nothing.
            DrilFileName = tabname
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Builds a statement whose shapes follow VerifyPattern's All mode but never read
    ''' TANValidation: all three lists are always built, and every shape also selects [gReMinVal1].
    ''' Returns Nothing when gRePeriodType, TanSpecific or GSTINStateCode matches none of the
    ''' compared values.
    ''' </summary>
    Public Shared Function ValidateGSTIN() As String

        Dim strPattern As String
        Dim strPattern1 As String
        Dim strPattern2 As String
        Dim strLogData As String
        Try
            ' The select list is built exactly as in VerifyPattern; with an empty gRESelFld_ToDis
            ' it stays Nothing.
            strLogData = Nothing
            Try
                For j As Integer = 0 To gRESelFld_ToDis.Count - 1
                    strLogData = strLogData & "[" & gRESelFld_ToDis.Item(j).ToString & "]" & ","
                Next
                strLogData = strLogData.TrimEnd(",")
            Catch ex As Exception
            End Try
            Try
                Try
                    For j As Integer = 0 To AryVerifyPattern.Count - 1
                        ' strPattern goes through SqlInValue, so numeric values are written
                        ' unquoted; strPattern1 and strPattern2 below always quote their values
                        ' and double any quotes inside them.
                        strPattern = strPattern & SqlInValue(AryVerifyPattern.Item(j).ToString) & ","
                    Next
                    strPattern = strPattern.TrimEnd(",")
                Catch ex As Exception
                End Try
                Try
                    For j As Integer = 0 To AryVerifyPattern1.Count - 1
                        strPattern1 = strPattern1 & """" & AryVerifyPattern1.Item(j).ToString.Replace("""", """""") & """" & ","
                    Next
                    strPattern1 = strPattern1.TrimEnd(",")
                Catch ex As Exception
                End Try
                Try
                    For j As Integer = 0 To AryVerifyPattern2.Count - 1
                        strPattern2 = strPattern2 & """" & AryVerifyPattern2.Item(j).ToString.Replace("""", """""") & """" & ","
                    Next
                    strPattern2 = strPattern2.TrimEnd(",")
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try
            ' Valid mode requires status Valid and strict IN membership for both [gReMaxVal] and
            ' [gReMaxVal1]. TanSpecific No adds [gReMinVal] against strPattern2, and
            ' GSTINStateCode Yes only inserts [gReintFld] before [gReMinVal1] in the select list.
            If gRePeriodType = "Show Valid Pattern" Then
                If TanSpecific = "Yes" Then
                    If GSTINStateCode = "Yes" Then
                        ValidateGSTIN = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                            "where [" & gReSecFld & "]= ""Valid"" And " & _
                            "[" & gReMaxVal & "] In (" & strPattern & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")"
                    ElseIf GSTINStateCode = "No" Then
                        ValidateGSTIN = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                            "where [" & gReSecFld & "]= ""Valid"" And " & _
                            "[" & gReMaxVal & "] In (" & strPattern & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")"
                    End If
                ElseIf TanSpecific = "No" Then
                    If GSTINStateCode = "Yes" Then
                        ValidateGSTIN = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                            "where [" & gReSecFld & "]= ""Valid"" And " & _
                            "[" & gReMaxVal & "] In (" & strPattern & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")" & " And " & _
                            "[" & gReMinVal & "] IN (" & strPattern2 & ")"
                    ElseIf GSTINStateCode = "No" Then
                        ValidateGSTIN = "select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                       "where [" & gReSecFld & "]= ""Valid"" And " & _
                       "[" & gReMaxVal & "] In (" & strPattern & ") And [" & gReMaxVal1 & "] IN (" & strPattern1 & ")" & " And " & _
                       "[" & gReMinVal & "] IN (" & strPattern2 & ")"
                    End If
                End If
            ElseIf gRePeriodType = "Show Invalid Pattern" Then
                ' Invalid mode matches the four invalid-reason values and, unlike VerifyPattern,
                ' lets [gReMaxVal] be null, so rows with no value there still appear; [gReMaxVal1]
                ' is not filtered in this mode.
                If TanSpecific = "Yes" Then
                    If GSTINStateCode = "Yes" Then
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                            "where  [" & gReSecFld & "] IN (""Invalid Format"",""Invalid Check Digit"", ""Invalid Length"", ""Invalid State Code"") And " & _
                            "([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & "))"
                    ElseIf GSTINStateCode = "No" Then
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                     "where  [" & gReSecFld & "] IN (""Invalid Format"",""Invalid Check Digit"", ""Invalid Length"", ""Invalid State Code"") And " & _
                    "([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & "))"
                    End If
                ElseIf TanSpecific = "No" Then
                    If GSTINStateCode = "Yes" Then
                        ' TanSpecific No adds a null-or-listed test on [gReMinVal] against
                        ' strPattern2.
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                        "where  [" & gReSecFld & "] IN (""Invalid Format"",""Invalid Check Digit"", ""Invalid Length"", ""Invalid State Code"") And " & _
                        "([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & ")) And ([" & gReMinVal & "] IS Null Or [" & gReMinVal & "] IN (" & strPattern2 & "))"
                    ElseIf GSTINStateCode = "No" Then
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                         "where  [" & gReSecFld & "] IN (""Invalid Format"",""Invalid Check Digit"", ""Invalid Length"", ""Invalid State Code"") And " & _
                       "([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & ")) And ([" & gReMinVal & "] IS Null Or [" & gReMinVal & "] IN (" & strPattern2 & "))"
                    End If
                End If
            ElseIf gRePeriodType = "Show Both Pattern" Then
                ' Both mode has no status condition, and every value filter accepts null. A row
                ' passes when each filtered column is null or in its list; for example, a row with
                ' a null [gReMaxVal] and a [gReMaxVal1] listed in strPattern1 is returned.
                If TanSpecific = "Yes" Then
                    If GSTINStateCode = "Yes" Then
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                      "Where ([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & "))" & " And " & _
                      "([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    ElseIf GSTINStateCode = "No" Then
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                "Where ([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & "))" & " And " & _
                "([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    End If
                ElseIf TanSpecific = "No" Then
                    If GSTINStateCode = "Yes" Then
                        ' TanSpecific No adds the [gReMinVal] test between the other two, so all
                        ' three columns must be null or listed.
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReintFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                       "Where ([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & "))" & " And " & _
                        "([" & gReMinVal & "] IS NULL Or [" & gReMinVal & "] IN (" & strPattern2 & "))" & " And " & _
                        "([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    ElseIf GSTINStateCode = "No" Then
                        ValidateGSTIN = "Select " & strLogData & ",[" & gReMinVal & "],[" & gReMaxVal1 & "],[" & gReSecFld & "],[" & gReMinVal1 & "] from [" & tabname & "] " & _
                      "Where ([" & gReMaxVal & "] IS NULL Or [" & gReMaxVal & "] IN (" & strPattern & "))" & " And " & _
                      "([" & gReMinVal & "] IS NULL Or [" & gReMinVal & "] IN (" & strPattern2 & "))" & " And " & _
                      "([" & gReMaxVal1 & "] IS NULL Or [" & gReMaxVal1 & "] IN (" & strPattern1 & "))"
                    End If
                End If
            End If
            ' Set once the statement is chosen, whether or not a branch matched, as in
            ' VerifyPattern.
            DrilFileName = tabname
        Catch ex As Exception
        End Try
    End Function
#Region "Common Methods"
    ''' <summary>
    ''' Formats one IN-list item. Text that parses as a plain decimal number under the invariant
    ''' culture is written unquoted in invariant form; anything else becomes a double-quoted literal
    ''' with any quotes inside it doubled.
    ''' </summary>
    Private Shared Function SqlInValue(ByVal value As String) As String
        Dim number As Decimal
        ' Allows surrounding spaces, a leading sign and a decimal point, but no thousands
        ' separator or exponent, so 1,000 and 1E3 fall through to the quoted form.
        Dim styles As Globalization.NumberStyles = Globalization.NumberStyles.AllowLeadingWhite Or Globalization.NumberStyles.AllowTrailingWhite Or Globalization.NumberStyles.AllowLeadingSign Or Globalization.NumberStyles.AllowDecimalPoint
        If Decimal.TryParse(value, styles, Globalization.CultureInfo.InvariantCulture, number) Then
            ' Writes the parsed value back out, so " +12.50 " becomes 12.50 and .5 becomes 0.5;
            ' trailing zeros stay because Decimal keeps its scale.
            Return number.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        ' Non-numeric text such as AB"C becomes "AB""C".
        Return """" & value.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Adds each parameter to cmd in array order. Order matters because OleDb binds parameters by
    ''' position, not by name. Once added, the parameters belong to cmd's collection, and adding one
    ''' that already belongs to another command's collection throws.
    ''' </summary>
    Private Shared Sub AssignParameters(ByVal cmd As OleDbCommand, ByVal cmdParameters() As OleDbParameter)
        ' A Nothing array leaves the command's parameters unchanged.
        If cmdParameters Is Nothing Then Return
        For Each p As OleDbParameter In cmdParameters
            cmd.Parameters.Add(p)
        Next
    End Sub
#End Region
End Class
