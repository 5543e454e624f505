Imports System
Imports System.Math
Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports WINCER_PF
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Security.Cryptography
Imports System.Net.Mail


Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Builds the SQL text for one reconciliation report and returns it without running it. It
    ''' takes no arguments. The shared string gReintFld picks the report. gReCondtoDisp picks the
    ''' layout: "Details" reads the raw tables tabname and setabname, and "Summary" reads the
    ''' grouped tables PrimaryTable_GSTR and SecondaryTable_GSTR. gReActualcond picks the filter
    ''' style: "Mandatory" uses the fixed invoice columns, and "Optional" splices in outside
    ''' fragments such as GSTR2_Condition1 to 6 and the *_Flds lists. All of these must be set
    ''' before the call.
    ''' </summary>
    Public Shared Function GSTR2() As String

        ' ReRetStr stays Nothing unless a branch assigns it. An unknown report caption, a
        ' gReCondtoDisp other than "Details" or "Summary", or a gReActualcond other than
        ' "Mandatory" or "Optional" all make the function return Nothing, so callers must test for
        ' that before running the text.
        Dim ReRetStr As String = Nothing
        ' Each Case compares gReintFld with a fixed caption, and the caption must equal the
        ' literal exactly, including spacing such as "GSTR 2" versus "GSTR2". Otherwise no branch
        ' runs and Nothing comes back.
        Select Case gReintFld
            Case Is = "Partially Matched"
                ' The partial-match report is built elsewhere, arrives ready in gREQryStr and is
                ' passed through untouched. Neither gReCondtoDisp nor gReActualcond is consulted
                ' for this caption.
                ReRetStr = gREQryStr
            Case Is = "GSTR2 Summary of Primary"
                ' Makes one row per distinct combination of every invoice column except
                ' Invoice_Value, which is summed. It counts the folded rows in a column named
                ' Count_ followed by Count_PriFld. Example: two primary rows equal in supplier,
                ' number, date, place, rate, taxable value and the three tax columns, with values
                ' 100 and 50, give one row with Invoice_Value 150 and count 2. A difference in any
                ' grouped column keeps them apart.
                If gReActualcond = "Mandatory" Then
                    ' The Summary branches below read this count back as pf.Count_ plus
                    ' Count_PriFld from PrimaryTable_GSTR, so that table must carry a column of
                    ' exactly this name. GROUP BY puts all NULLs of a column into one group, so
                    ' rows lacking a GSTIN are still grouped and counted together.
                    ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [GSTIN_of_Supplier],pf.[Invoice_Number] as [Invoice_Number],pf.[Invoice_date] as [Invoice_date], Sum(pf.[Invoice_Value]) as [Invoice_Value], pf.[Place_Of_Supply] as [Place_Of_Supply],pf.[Rate] as [Rate],pf.[Taxable_Value] as [Taxable_Value], pf.[IGST] as [IGST],pf.[CGST] as [CGST], pf.[SGST] as [SGST],Count(*) as Count_" & Count_PriFld & " From [" & tabname & "] pf Group By pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST],pf.[SGST]"
                ElseIf gReActualcond = "Optional" Then
                    ' In Optional mode the select list PrimaryTable_Flds1 and the group list
                    ' PrimaryTable_Flds2 are inserted verbatim. Every non-aggregated column in the
                    ' first must appear in the second or the database rejects the query, and both
                    ' must use the alias pf. The count column keeps the same name as in the
                    ' Mandatory form.
                    ReRetStr = "Select " & PrimaryTable_Flds1 & ",Count(*) as Count_" & Count_PriFld & " From [" & tabname & "] pf Group By " & PrimaryTable_Flds2 & ""
                End If
            ' Builds the same grouped summary for the supplier-reported side: identical grouping
            ' and summing, but over setabname with alias sf. The count column is named from
            ' Count_SecFld, and the secondary Summary branches read it back from
            ' SecondaryTable_GSTR.
            Case "GSTR2 Summary of Secondary"
                If gReActualcond = "Mandatory" Then
                    ' Apart from table, alias and count name this text equals the primary summary,
                    ' so a change to one grouping list has to be copied to the other to keep both
                    ' summary tables in the same shape.
                    ReRetStr = "SELECT sf.[GSTIN_of_Supplier] as [GSTIN_of_Supplier],sf.[Invoice_Number] as [Invoice_Number],sf.[Invoice_date] as [Invoice_date], Sum(sf.[Invoice_Value]) as [Invoice_Value], sf.[Place_Of_Supply] as [Place_Of_Supply],sf.[Rate] as [Rate],sf.[Taxable_Value] as [Taxable_Value], sf.[IGST] as [IGST],sf.[CGST] as [CGST], sf.[SGST] as [SGST],Count(*) as Count_" & Count_SecFld & " From [" & setabname & "] sf Group By sf.[GSTIN_of_Supplier],sf.[Invoice_Number],sf.[Invoice_date],sf.[Place_Of_Supply],sf.[Rate],sf.[Taxable_Value],sf.[IGST],sf.[CGST],sf.[SGST]"
                ElseIf gReActualcond = "Optional" Then
                    ' SecondaryTable_Flds1 and SecondaryTable_Flds2 follow the same pairing rule
                    ' as the primary lists but must be written against alias sf.
                    ReRetStr = "Select " & SecondaryTable_Flds1 & ",Count(*) as Count_" & Count_SecFld & " From [" & setabname & "] sf Group By " & SecondaryTable_Flds2 & ""
                End If
            ' Fully matched report: lists primary rows whose supplier GSTIN, invoice number,
            ' invoice value and invoice date are all found in the secondary data. Only primary
            ' columns are returned, prefixed p_.
            Case "Purchases matching fully with GSTR2"
                ' Details branches read the raw tables tabname and setabname. Summary branches
                ' read PrimaryTable_GSTR and SecondaryTable_GSTR, whose rows carry the Count_
                ' column in the form produced by the two summary captions above.
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ' The test is four nested correlated IN subqueries, one per key column.
                        ' Each level opens its own scan of setabname under the alias sf and refers
                        ' only to pf and its own sf, so each key is checked against the whole
                        ' secondary table on its own. The NOT EXISTS branches below compare all
                        ' four keys on one secondary row instead. A primary row with NULL in any
                        ' key never passes, since NULL equals nothing.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST] FROM [" & tabname & "] pf WHERE pf.GSTIN_of_Supplier IN (SELECT sf.GSTIN_of_Supplier from [" & setabname & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier And pf.Invoice_Number IN (Select sf.Invoice_Number from [" & setabname & "] sf Where pf.Invoice_Number = sf.Invoice_Number And pf.Invoice_Value IN (Select sf.Invoice_Value from [" & setabname & "] sf Where pf.Invoice_Value = sf.Invoice_Value And pf.Invoice_date IN (Select sf.Invoice_date from [" & setabname & "] sf Where pf.Invoice_date = sf.Invoice_date))))"
                    ElseIf gReActualcond = "Optional" Then
                        ' Optional Details returns every primary column through SELECT *.
                        ' GSTR2_Condition1 is the whole WHERE clause and names the secondary table
                        ' as setabname, which is the text the Summary branches look for when they
                        ' swap table names.
                        ReRetStr = "SELECT * FROM [" & tabname & "] pf WHERE " & GSTR2_Condition1 & ""
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Runs the same nested-IN test against the grouped tables, so each summary
                        ' row is kept or dropped as a unit and carries its Count_ value through.
                        ' The GROUP BY lists every selected column and has no aggregate, so it
                        ' only merges rows identical in every column, count included.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld & " FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.GSTIN_of_Supplier IN (SELECT sf.GSTIN_of_Supplier from [" & SecondaryTable_GSTR & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier And pf.Invoice_Number IN (Select sf.Invoice_Number from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Number = sf.Invoice_Number And pf.Invoice_Value IN (Select sf.Invoice_Value from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Value = sf.Invoice_Value And pf.Invoice_date IN (Select sf.Invoice_date from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_date = sf.Invoice_date)))) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' String.Replace swaps every occurrence of setabname, also inside any
                        ' longer identifier containing that text. The result is written back to
                        ' the shared GSTR2_Condition1, so every later branch that reads it,
                        ' Details included, gets SecondaryTable_GSTR until the field is set again.
                        ' The Contains test only skips a replace that would change nothing.
                        If GSTR2_Condition1.Contains(setabname) Then
                            GSTR2_Condition1 = GSTR2_Condition1.Replace(setabname, SecondaryTable_GSTR)
                        End If
                        ' PrimaryTable_Flds is the select list and PrimaryTable_Flds3 the group
                        ' list for summary rows. They are a separate pair from the Flds1/Flds2
                        ' lists used to build the summary, and the same non-aggregate rule
                        ' applies.
                        ReRetStr = "SELECT " & PrimaryTable_Flds & " FROM [" & PrimaryTable_GSTR & "] pf WHERE " & GSTR2_Condition1 & " Group By " & PrimaryTable_Flds3 & ""
                    End If
                End If
            ' Lists primary rows that have no secondary row equal on all four keys at once (GSTIN,
            ' invoice number, date and value). Example: primary (G1, INV5, d, 1000) against
            ' secondary (G1, INV5, d, 999) is listed because the values differ. A primary row with
            ' NULL in any key is always listed, since the comparisons inside NOT EXISTS are never
            ' true for it.
            Case "Purchases not available in GSTR2"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST] FROM [" & tabname & "] pf WHERE NOT EXISTS(SELECT * FROM [" & setabname & "] sf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value])"
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition2 becomes the correlation inside NOT EXISTS, with pf
                        ' outside and sf inside. The same fragment is reused with the roles
                        ' reversed in the secondary-only and consolidated queries, so it must be
                        ' written with both aliases and hold in either direction.
                        ReRetStr = "SELECT * FROM [" & tabname & "] pf WHERE NOT EXISTS(SELECT * FROM [" & setabname & "] sf WHERE " & GSTR2_Condition2 & ")"
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Compares grouped rows of PrimaryTable_GSTR with SecondaryTable_GSTR on
                        ' the same four keys and keeps the primary count column on each row
                        ' returned.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld & " FROM [" & PrimaryTable_GSTR & "] pf WHERE NOT EXISTS(SELECT * FROM [" & SecondaryTable_GSTR & "] sf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value]) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition2 is spliced unchanged. Only the FROM clauses switch to
                        ' the summary tables, so any table name written inside the condition is
                        ' not swapped.
                        ReRetStr = "SELECT " & PrimaryTable_Flds & " FROM [" & PrimaryTable_GSTR & "] pf WHERE NOT EXISTS(SELECT * FROM [" & SecondaryTable_GSTR & "] sf WHERE " & GSTR2_Condition2 & ") Group By " & PrimaryTable_Flds3 & ""
                    End If
                End If
            ' Lists secondary rows with no primary row equal on all four keys, with s_ prefixed
            ' columns. A secondary row with NULL in any key always appears.
            Case "Purchases available in GSTR2 not available in purchases"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ReRetStr = "SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST] FROM [" & setabname & "] sf WHERE NOT EXISTS( SELECT * FROM [" & tabname & "] pf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value])"
                    ElseIf gReActualcond = "Optional" Then
                        ' Here the outer alias is sf and the inner one pf, so GSTR2_Condition2
                        ' runs with the roles reversed from the primary-only report.
                        ReRetStr = "SELECT * FROM [" & setabname & "] sf WHERE NOT EXISTS( SELECT * FROM [" & tabname & "] pf WHERE " & GSTR2_Condition2 & ")"
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Grouped secondary rows are tested the same way and keep the Count_
                        ' column named from Count_SecFld.
                        ReRetStr = "SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST],sf.Count_" & Count_SecFld & " FROM [" & SecondaryTable_GSTR & "] sf WHERE NOT EXISTS( SELECT * FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value]) GROUP BY sf.[GSTIN_of_Supplier],sf.[Invoice_Number],sf.[Invoice_date],sf.[Invoice_Value],sf.[Place_Of_Supply],sf.[Rate],sf.[Taxable_Value],sf.[IGST],sf.[CGST], sf.[SGST],sf.Count_" & Count_SecFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' SecondaryTable_Flds and SecondaryTable_Flds3 are the secondary
                        ' counterparts of PrimaryTable_Flds and PrimaryTable_Flds3 and must use
                        ' alias sf.
                        ReRetStr = "SELECT " & SecondaryTable_Flds & " FROM [" & SecondaryTable_GSTR & "] sf WHERE NOT EXISTS( SELECT * FROM [" & PrimaryTable_GSTR & "] pf WHERE " & GSTR2_Condition2 & ") Group By " & SecondaryTable_Flds3 & ""
                    End If
                End If
            ' Rows come from the primary table tabname and are listed with p_ columns. The test is
            ' a chain of NOT IN subqueries joined by OR, not the single NOT EXISTS used by the
            ' earlier one-sided reports.
            Case "Purchases Only In GSTR 2"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ' A primary row survives only when the outer subquery returns no value
                        ' equal to its GSTIN and no NULL, because NOT IN is never true once the
                        ' list holds a NULL. That subquery picks secondary GSTINs that match or
                        ' for which the deeper levels hold. The deeper levels scan tabname again
                        ' under alias sf, and the innermost one redeclares pf to list every
                        ' non-null primary GSTIN.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST] FROM [" & tabname & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (SELECT sf.GSTIN_of_Supplier FROM [" & setabname & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number from [" & tabname & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value not IN (Select sf.Invoice_Value from [" & tabname & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & tabname & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (SELECT pf.GSTIN_of_Supplier FROM [" & tabname & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL)))))"
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition3 is the whole WHERE clause, and the literal adds one
                        ' closing parenthesis after it. The fragment must therefore leave exactly
                        ' one parenthesis open, such as an unclosed NOT IN subquery. The same
                        ' holds wherever GSTR2_Condition3 or GSTR2_Condition4 is spliced below.
                        ReRetStr = "SELECT * FROM [" & tabname & "] AS pf WHERE " & GSTR2_Condition3 & ")"
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Runs the same chain over the summary tables: the outer query and the
                        ' deeper levels read PrimaryTable_GSTR, only the first subquery reads
                        ' SecondaryTable_GSTR, and the grouped rows keep the primary count column.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld & " FROM [" & PrimaryTable_GSTR & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (SELECT sf.GSTIN_of_Supplier FROM [" & SecondaryTable_GSTR & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number from [" & PrimaryTable_GSTR & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value not IN (Select sf.Invoice_Value from [" & PrimaryTable_GSTR & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & PrimaryTable_GSTR & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (SELECT pf.GSTIN_of_Supplier FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL))))) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' As with GSTR2_Condition1, setabname becomes SecondaryTable_GSTR
                        ' throughout GSTR2_Condition3. The result is written back to the shared
                        ' field and stays for later calls.
                        If GSTR2_Condition3.Contains(setabname) Then
                            GSTR2_Condition3 = GSTR2_Condition3.Replace(setabname, SecondaryTable_GSTR)
                        End If
                        ' The added parenthesis closes the fragment's open subquery before Group
                        ' By, so the grouping applies to the outer query over PrimaryTable_GSTR.
                        ReRetStr = "SELECT " & PrimaryTable_Flds & " FROM [" & PrimaryTable_GSTR & "] AS pf WHERE " & GSTR2_Condition3 & ") Group By " & PrimaryTable_Flds3 & ""
                    End If
                End If
            ' Runs the chain in reverse: rows come from the secondary table setabname but keep the
            ' alias pf and the p_ column names. The first subquery reads tabname, and the deeper
            ' ones read setabname again.
            Case "Purchases Not In GSTR 2"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ' The same NOT IN and NULL rules apply as in the primary chain, with the
                        ' tables exchanged. The innermost level lists every non-null GSTIN of
                        ' setabname.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST] FROM [" & setabname & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (Select sf.GSTIN_of_Supplier FROM [" & tabname & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number  from [" & setabname & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value Not IN (Select sf.Invoice_Value  from [" & setabname & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & setabname & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (Select pf.GSTIN_of_Supplier FROM [" & setabname & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL)))))"
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition4 is the full WHERE clause, with the outer alias pf
                        ' standing for secondary rows. It must leave one parenthesis open for the
                        ' appended closing one.
                        ReRetStr = "SELECT * FROM [" & setabname & "] AS pf WHERE " & GSTR2_Condition4 & ")"
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Reads SecondaryTable_GSTR as pf, with PrimaryTable_GSTR only in the
                        ' first subquery. The count column carried through is the secondary one,
                        ' named from Count_SecFld.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_SecFld & " FROM [" & SecondaryTable_GSTR & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (Select sf.GSTIN_of_Supplier FROM [" & PrimaryTable_GSTR & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number  from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value Not IN (Select sf.Invoice_Value  from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (Select pf.GSTIN_of_Supplier FROM [" & SecondaryTable_GSTR & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL))))) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_SecFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' Here the other table is the primary one, so every tabname in
                        ' GSTR2_Condition4 becomes PrimaryTable_GSTR. The result is written back
                        ' to the shared field for later calls.
                        If GSTR2_Condition4.Contains(tabname) Then
                            GSTR2_Condition4 = GSTR2_Condition4.Replace(tabname, PrimaryTable_GSTR)
                        End If
                        ' SecondaryTable_Flds4 and SecondaryTable_Flds5 replace
                        ' SecondaryTable_Flds and SecondaryTable_Flds3 because the only outer
                        ' alias here is pf. The select and group lists must therefore refer to pf
                        ' while reading the secondary summary table.
                        ReRetStr = "SELECT " & SecondaryTable_Flds4 & " FROM [" & SecondaryTable_GSTR & "] AS pf WHERE " & GSTR2_Condition4 & ") Group By " & SecondaryTable_Flds5 & ""
                    End If
                End If
            ' Lists rows with no supplier GSTIN. The Mandatory form tests IS NULL, because an
            ' equality test against NULL is never true.
            Case "GSTIN Null In Primary"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST] FROM [" & tabname & "] pf WHERE pf.[GSTIN_of_Supplier] Is NULL"
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition5 is the entire WHERE clause against the raw primary
                        ' table, alias pf.
                        ReRetStr = "SELECT * FROM [" & tabname & "] pf WHERE " & GSTR2_Condition5 & ""
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Summary rows whose GSTIN is NULL come back with their count column. The
                        ' outer GROUP BY only merges rows identical in every selected column.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld & " FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.[GSTIN_of_Supplier] Is NULL GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition5 is spliced unchanged against PrimaryTable_GSTR, with no
                        ' table-name swap.
                        ReRetStr = "SELECT " & PrimaryTable_Flds & " FROM [" & PrimaryTable_GSTR & "] pf WHERE " & GSTR2_Condition5 & " Group By " & PrimaryTable_Flds3 & ""
                    End If
                End If
            ' Secondary counterpart: rows of setabname without a GSTIN, returned with s_ prefixed
            ' columns.
            Case "GSTIN Null In Secondary"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ReRetStr = "SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST] FROM [" & setabname & "] sf WHERE sf.[GSTIN_of_Supplier] Is NULL"
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition6 is the entire WHERE clause against the raw secondary
                        ' table, alias sf.
                        ReRetStr = "SELECT * FROM [" & setabname & "] sf WHERE " & GSTR2_Condition6 & ""
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Summary rows of SecondaryTable_GSTR with a NULL GSTIN come back with the
                        ' count column named from Count_SecFld.
                        ReRetStr = "SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST],sf.Count_" & Count_SecFld & " FROM [" & SecondaryTable_GSTR & "] sf WHERE sf.[GSTIN_of_Supplier] Is NULL GROUP BY sf.[GSTIN_of_Supplier],sf.[Invoice_Number],sf.[Invoice_date],sf.[Invoice_Value],sf.[Place_Of_Supply],sf.[Rate],sf.[Taxable_Value],sf.[IGST],sf.[CGST], sf.[SGST],sf.Count_" & Count_SecFld & ""
                    ElseIf gReActualcond = "Optional" Then
                        ' GSTR2_Condition6 is used unchanged, with the secondary select and group
                        ' lists written against alias sf.
                        ReRetStr = "SELECT " & SecondaryTable_Flds & " FROM [" & SecondaryTable_GSTR & "] sf WHERE " & GSTR2_Condition6 & " Group By " & SecondaryTable_Flds3 & ""
                    End If
                End If
            ' The comma join in FROM pairs every primary row with every secondary row. Pairs are
            ' kept where some but not all of the four keys (GSTIN, invoice number, date and value)
            ' are equal. The fourteen UNION blocks cover every equal/unequal pattern except
            ' all-equal and all-unequal. Each block adds four literal columns, [GSTIN],
            ' [Invioce_Number], [Invoice_Date] and [Invoice_Value], holding 'Matched' or 'Not
            ' Matched' to mirror its WHERE pattern. This caption ignores gReCondtoDisp and
            ' gReActualcond and always reads the raw tables.
            Case "Purchases partially matching with GSTR 2"
                ' Example: primary (G1, INV7, d1, 500) with secondary (G2, INV7, d1, 500) lands
                ' only in the first block, tagged GSTIN 'Not Matched' and the rest 'Matched'. The
                ' patterns exclude one another, so a pair fits at most one block, and a pair with
                ' NULL in any key fits none. Pairs sharing one key also appear: two suppliers'
                ' invoices on the same date give three 'Not Matched'. UNION drops repeated rows,
                ' and 2,000 by 3,000 rows means 6,000,000 pairs per block.
                ReRetStr = "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Not Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Not Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] <> sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] " &
    "And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] <> sf.[Invoice_Value] Union " &
    "Select pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier]," &
    "'Matched' as [GSTIN],pf.[Invoice_Number] as [p_Invoice_Number],sf.[Invoice_Number] as [s_Invoice_Number]," &
    "'Not Matched' as [Invioce_Number],pf.[Invoice_date] as [p_Invoice_date], sf.[Invoice_date] as [s_Invoice_date]," &
    "'Not Matched' as [Invoice_Date],pf.[Invoice_Value] as [p_Invoice_Value],sf.[Invoice_Value] as [s_Invoice_Value]," &
    "'Matched' as [Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],sf.[Place_Of_Supply] as [s_Place_Of_Supply]," &
    "pf.[Rate] as [p_Rate],sf.[Rate] as [s_Rate],pf.[Taxable_Value] as [p_Taxable_Value]," &
    "sf.[Taxable_Value] as [s_Taxable_Value],pf.[IGST] as [p_IGST],sf.[IGST] as [s_IGST]," &
    "pf.[CGST] as [p_CGST],sf.[CGST] as [s_CGST], pf.[SGST] as [p_SGST],sf.[SGST] as [s_SGST] from [" & tabname & "] pf, [" &
    setabname & "] sf where pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] <> sf.[Invoice_Number] " &
    "And pf.[Invoice_date] <> sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value] "
            ' Joins the seven category queries with UNION ALL, each tagged with a Comments literal
            ' naming its category. UNION ALL keeps every row, so a row meeting two tests appears
            ' twice. A primary row with a NULL GSTIN, for instance, passes both the 'Only Primary'
            ' NOT EXISTS test and the 'GSTIN Null In Primary' test. Result column names come from
            ' the first block, so secondary rows appear under the p_ names.
            Case "Consolidate Matching"
                If gReCondtoDisp = "Details" Then
                    If gReActualcond = "Mandatory" Then
                        ' Each block repeats verbatim the Mandatory Details query of its own
                        ' caption over tabname and setabname. A change to one of those captions
                        ' must be copied here to keep the single and consolidated reports in step.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],'Fully Matched' AS Comments FROM [" & tabname & "] pf WHERE pf.GSTIN_of_Supplier IN (SELECT sf.GSTIN_of_Supplier from [" & setabname & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier And pf.Invoice_Number IN (Select sf.Invoice_Number from [" & setabname & "] sf Where pf.Invoice_Number = sf.Invoice_Number And pf.Invoice_Value IN (Select sf.Invoice_Value from [" & setabname & "] sf Where pf.Invoice_Value = sf.Invoice_Value And pf.Invoice_date IN (Select sf.Invoice_date from [" & setabname & "] sf Where pf.Invoice_date = sf.Invoice_date)))) Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],'Only Primary' AS Comments FROM [" & tabname & "] pf WHERE NOT EXISTS(SELECT * FROM [" & setabname & "] sf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value]) Union All SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST],'Only Secondary' AS Comments FROM [" & setabname & "] sf WHERE NOT EXISTS( SELECT * FROM [" & tabname & "] pf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value]) Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],'Available In Primary Not In Secondary' AS Comments FROM [" & tabname & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (SELECT sf.GSTIN_of_Supplier FROM [" & setabname & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number from [" & tabname & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value not IN (Select sf.Invoice_Value from [" & tabname & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & tabname & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (SELECT pf.GSTIN_of_Supplier FROM [" & tabname & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL))))) Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],'Available In Secondary Not In Primary' AS Comments FROM [" & setabname & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (Select sf.GSTIN_of_Supplier FROM [" & tabname & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number  from [" & setabname & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value Not IN (Select sf.Invoice_Value  from [" & setabname & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & setabname & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (Select pf.GSTIN_of_Supplier FROM [" & setabname & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL))))) Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],'GSTIN Null In Primary' AS Comments FROM [" & tabname & "] pf WHERE pf.[GSTIN_of_Supplier] Is NULL Union All SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST],'GSTIN Null In Secondary' AS Comments FROM [" & setabname & "] sf WHERE sf.[GSTIN_of_Supplier] Is NULL"
                    ElseIf gReActualcond = "Optional" Then
                        ' One union selects * from both raw tables, so the primary and secondary
                        ' tables must have the same number of columns in compatible order.
                        ' GSTR2_Condition3 and GSTR2_Condition4 again need one parenthesis left
                        ' open, and GSTR2_Condition2 serves both NOT EXISTS directions. With
                        ' strings on both sides, + concatenates here.
                        ReRetStr = "SELECT *,'Fully Matched' AS Comments FROM [" & tabname & "] pf WHERE " & GSTR2_Condition1 + " Union All SELECT *,'Only Primary' AS Comments FROM [" & tabname & "] pf WHERE NOT EXISTS(SELECT * FROM [" & setabname & "] sf WHERE " & GSTR2_Condition2 + ") Union All SELECT *,'Only Secondary' AS Comments FROM [" & setabname & "] sf WHERE NOT EXISTS( SELECT * FROM [" & tabname & "] pf WHERE " & GSTR2_Condition2 + ") Union All SELECT *,'Available In Primary Not In Secondary' AS Comments FROM [" & tabname & "] AS pf WHERE " & GSTR2_Condition3 + ") Union All SELECT *,'Available In Secondary Not In Primary' AS Comments FROM [" & setabname & "] AS pf WHERE " & GSTR2_Condition4 + ") Union All SELECT *,'GSTIN Null In Primary' AS Comments FROM [" & tabname & "] pf WHERE " & GSTR2_Condition5 + " Union All SELECT *,'GSTIN Null In Secondary' AS Comments FROM [" & setabname & "] sf WHERE " & GSTR2_Condition6 + ""
                    End If
                ElseIf gReCondtoDisp = "Summary" Then
                    If gReActualcond = "Mandatory" Then
                        ' Runs the same seven blocks over the summary tables, each carrying its
                        ' own count column. Because UNION ALL names columns after the first block,
                        ' secondary counts appear under the primary count name Count_ plus
                        ' Count_PriFld.
                        ReRetStr = "SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld & ",'Fully Matched' AS Comments FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.GSTIN_of_Supplier IN (SELECT sf.GSTIN_of_Supplier from [" & SecondaryTable_GSTR & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier And pf.Invoice_Number IN (Select sf.Invoice_Number from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Number = sf.Invoice_Number And pf.Invoice_Value IN (Select sf.Invoice_Value from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Value = sf.Invoice_Value And pf.Invoice_date IN (Select sf.Invoice_date from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_date = sf.Invoice_date)))) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld + " Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld + ",'Only Primary' AS Comments FROM [" & PrimaryTable_GSTR & "] pf WHERE NOT EXISTS(SELECT * FROM [" & SecondaryTable_GSTR & "] sf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value]) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld + " Union All SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST],sf.Count_" & Count_SecFld + ",'Only Secondary' AS Comments FROM [" & SecondaryTable_GSTR & "] sf WHERE NOT EXISTS( SELECT * FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.[GSTIN_of_Supplier] = sf.[GSTIN_of_Supplier] And pf.[Invoice_Number] = sf.[Invoice_Number] And pf.[Invoice_date] = sf.[Invoice_date] And pf.[Invoice_Value] = sf.[Invoice_Value]) GROUP BY sf.[GSTIN_of_Supplier],sf.[Invoice_Number],sf.[Invoice_date],sf.[Invoice_Value],sf.[Place_Of_Supply],sf.[Rate],sf.[Taxable_Value],sf.[IGST],sf.[CGST], sf.[SGST],sf.Count_" & Count_SecFld + " Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld + ",'Available In Primary Not In Secondary' AS Comments FROM [" & PrimaryTable_GSTR & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (SELECT sf.GSTIN_of_Supplier FROM [" & SecondaryTable_GSTR & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number from [" & PrimaryTable_GSTR & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value not IN (Select sf.Invoice_Value from [" & PrimaryTable_GSTR & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & PrimaryTable_GSTR & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (SELECT pf.GSTIN_of_Supplier FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL))))) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld + " Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_SecFld + ",'Available In Secondary Not In Primary' AS Comments FROM [" & SecondaryTable_GSTR & "] AS pf WHERE pf.GSTIN_of_Supplier Not IN (Select sf.GSTIN_of_Supplier FROM [" & PrimaryTable_GSTR & "] sf WHERE pf.GSTIN_of_Supplier = sf.GSTIN_of_Supplier or pf.Invoice_Number Not IN (Select sf.Invoice_Number  from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Number = sf.Invoice_Number or pf.Invoice_Value Not IN (Select sf.Invoice_Value  from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_Value = sf.Invoice_Value or pf.Invoice_date Not IN (Select sf.Invoice_date  from [" & SecondaryTable_GSTR & "] sf Where pf.Invoice_date = sf.Invoice_date or pf.GSTIN_of_Supplier Not IN (Select pf.GSTIN_of_Supplier FROM [" & SecondaryTable_GSTR & "] pf WHERE pf.GSTIN_of_Supplier Is Not NULL))))) GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_SecFld + " Union All SELECT pf.[GSTIN_of_Supplier] as [p_GSTIN_of_Supplier],pf.[Invoice_Number] as [p_Invoice_Number],pf.[Invoice_date] as [p_Invoice_date], pf.[Invoice_Value] as [p_Invoice_Value],pf.[Place_Of_Supply] as [p_Place_Of_Supply],pf.[Rate] as [p_Rate],pf.[Taxable_Value] as [p_Taxable_Value],pf.[IGST] as [p_IGST],pf.[CGST] as [p_CGST], pf.[SGST] as [p_SGST],pf.Count_" & Count_PriFld + ",'GSTIN Null In Primary' AS Comments FROM [" & PrimaryTable_GSTR & "] pf WHERE pf.[GSTIN_of_Supplier] Is NULL GROUP BY pf.[GSTIN_of_Supplier],pf.[Invoice_Number],pf.[Invoice_date],pf.[Invoice_Value],pf.[Place_Of_Supply],pf.[Rate],pf.[Taxable_Value],pf.[IGST],pf.[CGST], pf.[SGST],pf.Count_" & Count_PriFld + " Union All SELECT sf.[GSTIN_of_Supplier] as [s_GSTIN_of_Supplier],sf.[Invoice_Number] as [s_Invoice_Number],sf.[Invoice_date] as [s_Invoice_date], sf.[Invoice_Value] as [s_Invoice_Value],sf.[Place_Of_Supply] as [s_Place_Of_Supply],sf.[Rate] as [s_Rate],sf.[Taxable_Value] as [s_Taxable_Value],sf.[IGST] as [s_IGST],sf.[CGST] as [s_CGST], sf.[SGST] as [s_SGST],sf.Count_" & Count_SecFld + ",'GSTIN Null In Secondary' AS Comments FROM [" & SecondaryTable_GSTR & "] sf WHERE sf.[GSTIN_of_Supplier] Is NULL GROUP BY sf.[GSTIN_of_Supplier],sf.[Invoice_Number],sf.[Invoice_date],sf.[Invoice_Value],sf.[Place_Of_Supply],sf.[Rate],sf.[Taxable_Value],sf.[IGST],sf.[CGST], sf.[SGST],sf.Count_" & Count_SecFld
                    ElseIf gReActualcond = "Optional" Then
                        ' These swaps run before the union is built. Like the single-category
                        ' Summary branches, they store the rewritten text back into the shared
                        ' GSTR2_Condition1 and GSTR2_Condition3 fields.
                        If GSTR2_Condition1.Contains(setabname) Then
                            GSTR2_Condition1 = GSTR2_Condition1.Replace(setabname, SecondaryTable_GSTR)
                        End If
                        If GSTR2_Condition3.Contains(setabname) Then
                            GSTR2_Condition3 = GSTR2_Condition3.Replace(setabname, SecondaryTable_GSTR)
                        End If
                        ' The rewrite of GSTR2_Condition4 runs only when it contains setabname. It
                        ' then turns every tabname into PrimaryTable_GSTR, the same swap the
                        ' Purchases Not In GSTR 2 summary branch makes for this condition.
                        If GSTR2_Condition4.Contains(setabname) Then
                            GSTR2_Condition4 = GSTR2_Condition4.Replace(tabname, PrimaryTable_GSTR)
                        End If
                        ' UNION ALL needs the same column count in every block, so
                        ' PrimaryTable_Flds, SecondaryTable_Flds and SecondaryTable_Flds4 must
                        ' yield equal counts before the Comments column. GSTR2_Condition2,
                        ' GSTR2_Condition5 and GSTR2_Condition6 are spliced with no table-name
                        ' swap.
                        ReRetStr = "SELECT " & PrimaryTable_Flds & ",'Fully Matched' AS Comments FROM [" & PrimaryTable_GSTR & "] pf WHERE " & GSTR2_Condition1 & " Group By " & PrimaryTable_Flds3 + " Union All SELECT " & PrimaryTable_Flds & ",'Only Primary' AS Comments FROM [" & PrimaryTable_GSTR & "] pf WHERE NOT EXISTS(SELECT * FROM [" & SecondaryTable_GSTR & "] sf WHERE " & GSTR2_Condition2 & ") Group By " & PrimaryTable_Flds3 + " Union All SELECT " & SecondaryTable_Flds & ",'Only Secondary' AS Comments FROM [" & SecondaryTable_GSTR & "] sf WHERE NOT EXISTS( SELECT * FROM [" & PrimaryTable_GSTR & "] pf WHERE " & GSTR2_Condition2 & ") Group By " & SecondaryTable_Flds3 + " Union All SELECT " & PrimaryTable_Flds & ",'Available In Primary Not In Secondary' AS Comments FROM [" & PrimaryTable_GSTR & "] AS pf WHERE " & GSTR2_Condition3 + ") Group By " & PrimaryTable_Flds3 + " Union All SELECT " & SecondaryTable_Flds4 & ",'Available In Secondary Not In Primary' AS Comments FROM [" & SecondaryTable_GSTR & "] AS pf WHERE " & GSTR2_Condition4 + ") Group By " & SecondaryTable_Flds5 + " Union All SELECT " & PrimaryTable_Flds & ",'GSTIN Null In Primary' AS Comments FROM [" & PrimaryTable_GSTR & "] pf WHERE " & GSTR2_Condition5 + " Group By " & PrimaryTable_Flds3 + " Union All SELECT " & SecondaryTable_Flds & ",'GSTIN Null In Secondary' AS Comments FROM [" & SecondaryTable_GSTR & "] sf WHERE " & GSTR2_Condition6 + " Group By " & SecondaryTable_Flds3 + ""
                    End If
                End If
            ' Any other caption builds nothing, leaving ReRetStr as Nothing.
            Case Else
        End Select
        ' GFName is set to "GSTR2Matching" on every call, whichever branch ran and even when the
        ' returned text is Nothing.
        GFName = "GSTR2Matching"
        ' Returns the assembled SQL or Nothing. Nothing in this method runs the text or checks its
        ' syntax.
        Return ReRetStr
    End Function

End Class
