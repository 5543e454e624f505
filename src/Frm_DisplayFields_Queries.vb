' Lets the user choose which output columns a ledger query should return, then stores the choice
' as field strings in shared lists. When the form loads, it fills the checklist with labels picked
' by the shared key TCAAT_DisplayFlds. When OK is clicked, each checked label becomes a "$field as
' Label" string and is appended to the one numbered list tied to that key: TCAAT_DisplayFldList
' for the first key, and TCAAT_DisplayFldList1 to TCAAT_DisplayFldList20 for the rest. The key
' must be set before the form loads and must keep the same value until OK is clicked, because both
' handlers branch on it with the same chain of exact string matches. Cancel closes without
' touching any list, and the select-all box passes the checklist to SelectAll or UnSelectAll.
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.DBNull
Imports System.Object
Imports System.Exception

''' <summary>
''' The form keeps no fields of its own. Everything it reads or writes goes through
''' TCAAT_DisplayFlds and the numbered field lists, so its result can be seen only in those shared
''' lists after it closes.
''' </summary>
Public Class Frm_DisplayFields_Queries
    ''' <summary>
    ''' Decides which labels the user may choose for the current key. Each of the 21 branches adds
    ''' Name, Parent and PrimaryGroup first, then the columns tied to that query, so the checklist
    ''' starts with those three for every known key. A key that matches no branch leaves the
    ''' checklist empty, and OK then adds nothing. Any exception is caught and dropped, which can
    ''' leave the checklist only partly filled with no message shown.
    ''' </summary>
    Private Sub Frm_DisplayFields_Queries_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Starts from an empty checklist so that only the labels added below for the current
            ' key are shown. A label listed twice would appear twice in CheckedItems and add the
            ' same field string twice on OK.
            Chk_DisplayFlds.Items.Clear()

            ' Each key string here must match, character for character, both the value the caller
            ' stores and the same branch in Btn_OK_Click. A key spelled differently in one place
            ' falls through to an empty checklist or to an OK that adds nothing.
            If TCAAT_DisplayFlds = "Queries_OPAndCB=0" Then
                ' The label texts added here are the exact texts Btn_OK_Click compares against.
                ' Renaming a label in one handler but not the other makes that column quietly
                ' vanish from the output, with no error.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")

            ElseIf TCAAT_DisplayFlds = "Queries_OPOrCB=0" Then
                ' Offers the same five labels as the previous key; only the list filled on OK
                ' differs, here TCAAT_DisplayFldList1.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")

            ElseIf TCAAT_DisplayFlds = "Queries_OP=CB" Then
                ' Same five labels again, collected on OK into TCAAT_DisplayFldList2.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")


            ElseIf TCAAT_DisplayFlds = "Queries_OP>0AndCB>0" Then
                ' Same five labels, collected on OK into TCAAT_DisplayFldList3.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")


            ElseIf TCAAT_DisplayFlds = "Queries_OP>0OrCB>0" Then
                ' Same five labels, collected on OK into TCAAT_DisplayFldList4.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")


            ElseIf TCAAT_DisplayFlds = "Queries_CrLimit>0" Then
                ' Offers four labels: the three shared ones plus Credit Limit, which OK maps to
                ' the Creditlimit field in TCAAT_DisplayFldList5.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Credit Limit")


            ElseIf TCAAT_DisplayFlds = "Queries_OverDue>0" Then
                ' Overduebills serves as both the label and the alias on OK, so the label must
                ' keep exactly this spelling to match the comparison there.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Overduebills")


            ElseIf TCAAT_DisplayFlds = "Queries_AnAccVal>0" Then
                ' The only key that offers Account Value, and it is listed before the two
                ' balances. CheckedItems keeps checklist order, so when all three are checked that
                ' column comes first in TCAAT_DisplayFldList7.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Account Value")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")


            ElseIf TCAAT_DisplayFlds = "Queries_BillWiseYes" Then
                ' BillWiseYes and BillWiseNo offer the same six labels, ending with Isbillwiseon.
                ' Only the target list on OK, 8 versus 9, tells the two apart.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                Chk_DisplayFlds.Items.Add("Isbillwiseon")


            ElseIf TCAAT_DisplayFlds = "Queries_BillWiseNo" Then
                ' Identical labels to the previous key; OK writes them into TCAAT_DisplayFldList9.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                Chk_DisplayFlds.Items.Add("Isbillwiseon")


            ElseIf TCAAT_DisplayFlds = "Queries_BillCrPeriod" Then
                ' Offers the three shared labels plus Bill Credit Period, which OK maps to
                ' BillCreditPeriod in TCAAT_DisplayFldList10.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Bill Credit Period")


            ElseIf TCAAT_DisplayFlds = "Queries_RelationType" Then
                ' Relation Type comes after the two balances, so it is also the last column
                ' written to TCAAT_DisplayFldList11 when everything is checked.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")
                Chk_DisplayFlds.Items.Add("Relation Type")


            ElseIf TCAAT_DisplayFlds = "Queries_RelatedPartyYes" Then
                ' Related Party is the only extra label; OK maps it to the Isrelatedparty field in
                ' TCAAT_DisplayFldList12.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Related Party")


            ElseIf TCAAT_DisplayFlds = "Queries_CCYes" Then
                ' CCYes and CCNo both offer Cost Centres, and both map it to Iscostcentreson. They
                ' differ only in their target lists, 13 and 14.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Cost Centres")


            ElseIf TCAAT_DisplayFlds = "Queries_CCNo" Then
                ' Identical to the previous key; OK writes into TCAAT_DisplayFldList14.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Cost Centres")


            ElseIf TCAAT_DisplayFlds = "Queries_Debtors=0" Then
                ' Offers Performance without any balances; OK maps it to $_Performance in
                ' TCAAT_DisplayFldList15.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Performance")


            ElseIf TCAAT_DisplayFlds = "Queries_Debtor<>0" Then
                ' Adds the two balances after Performance, so when everything is checked
                ' TCAAT_DisplayFldList16 receives six strings in this order.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Performance")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")


            ElseIf TCAAT_DisplayFlds = "Queries_NamePAN" Then
                ' Neither PAN label matches its field name: Name on PAN maps to Nameonpan and PAN
                ' maps to IncomeTaxNumber. That link exists only in Btn_OK_Click.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Name on PAN")
                Chk_DisplayFlds.Items.Add("PAN")


            ElseIf TCAAT_DisplayFlds = "Queries_Creditor=0" Then
                ' Same four labels as the Debtors=0 key, but OK collects them into
                ' TCAAT_DisplayFldList18.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Performance")


            ElseIf TCAAT_DisplayFlds = "Queries_Creditor<>0" Then
                ' Mirrors the Debtor<>0 key label for label, with TCAAT_DisplayFldList19 as the
                ' target.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
                Chk_DisplayFlds.Items.Add("Performance")
                Chk_DisplayFlds.Items.Add("Opening Balance")
                Chk_DisplayFlds.Items.Add("Closing Balance")


            ElseIf TCAAT_DisplayFlds = "Queries_UnusedLedger" Then
                ' Only the three shared labels; OK writes them into TCAAT_DisplayFldList20.
                Chk_DisplayFlds.Items.Add("Name")
                Chk_DisplayFlds.Items.Add("Parent")
                Chk_DisplayFlds.Items.Add("PrimaryGroup")
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Turns the checked labels into field strings for the current key, then closes the form. Each
    ''' label becomes "$&lt;field&gt; as &lt;label&gt;". For example, with key
    ''' "Queries_CrLimit&gt;0" and Name plus Credit Limit checked, TCAAT_DisplayFldList5 gains
    ''' "$Name as Name" and then "$Creditlimit as Credit Limit". Strings are only appended here,
    ''' never cleared, so anything the list already held stays ahead of the new entries. Nothing
    ''' checked means nothing is added.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Try
            ' Mapping from key to list: OPAndCB=0 goes to TCAAT_DisplayFldList, then OPOrCB=0 to
            ' 1, OP=CB to 2, OP>0AndCB>0 to 3, OP>0OrCB>0 to 4, CrLimit>0 to 5, OverDue>0 to 6,
            ' AnAccVal>0 to 7, BillWiseYes to 8, BillWiseNo to 9, BillCrPeriod to 10, RelationType
            ' to 11, RelatedPartyYes to 12, CCYes to 13, CCNo to 14, Debtors=0 to 15, Debtor<>0 to
            ' 16, NamePAN to 17, Creditor=0 to 18, Creditor<>0 to 19 and UnusedLedger to 20.
            If TCAAT_DisplayFlds = "Queries_OPAndCB=0" Then
                ' CheckedItems lists checked entries in checklist order, not the order the user
                ' ticked them, so the strings follow the order in which Load added the labels.
                ' With nothing checked, Count - 1 is -1 and the loop runs zero times.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    ' Each checked label is compared with the fixed texts below. A label that
                    ' matches no branch is skipped without error.
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        ' The field text after $ is passed on exactly as written. PrimaryGroup,
                        ' Closingbalance and Performance carry a leading underscore, while Name,
                        ' Parent and Openingbalance do not, so copy the field text from an
                        ' existing branch when adding a column.
                        TCAAT_DisplayFldList.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        ' The alias after "as" is the checklist label itself, spaces included, so
                        ' a change to a label also changes the alias in the output.
                        TCAAT_DisplayFldList.Add("$_Closingbalance as Closing Balance")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_OPOrCB=0" Then
                ' Same five mappings as the first key, written into TCAAT_DisplayFldList1.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList1.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList1.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList1.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList1.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList1.Add("$_Closingbalance as Closing Balance")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_OP=CB" Then
                ' Same five mappings, written into TCAAT_DisplayFldList2.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList2.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList2.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList2.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList2.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList2.Add("$_Closingbalance as Closing Balance")

                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_OP>0AndCB>0" Then
                ' Same five mappings, written into TCAAT_DisplayFldList3.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList3.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList3.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList3.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList3.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList3.Add("$_Closingbalance as Closing Balance")

                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_OP>0OrCB>0" Then
                ' Same five mappings, written into TCAAT_DisplayFldList4.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList4.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList4.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList4.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList4.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList4.Add("$_Closingbalance as Closing Balance")

                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_CrLimit>0" Then
                ' Credit Limit becomes "$Creditlimit as Credit Limit"; the other three labels use
                ' the shared mappings, all into TCAAT_DisplayFldList5.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList5.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList5.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList5.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Credit Limit" Then
                        TCAAT_DisplayFldList5.Add("$Creditlimit as Credit Limit")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_OverDue>0" Then
                ' Overduebills uses the same text for field and alias, giving "$Overduebills as
                ' Overduebills" in TCAAT_DisplayFldList6.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList6.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList6.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList6.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Overduebills" Then
                        TCAAT_DisplayFldList6.Add("$Overduebills as Overduebills")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_AnAccVal>0" Then
                ' Account Value maps to the field written as $accountvalue, alongside the two
                ' balances, all into TCAAT_DisplayFldList7.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList7.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList7.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList7.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Account Value" Then
                        TCAAT_DisplayFldList7.Add("$accountvalue as Account Value")

                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList7.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList7.Add("$_Closingbalance as Closing Balance")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_BillWiseYes" Then
                ' Isbillwiseon, like Overduebills, keeps the same text as field and alias; the
                ' strings go into TCAAT_DisplayFldList8.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList8.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList8.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList8.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList8.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList8.Add("$_Closingbalance as Closing Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Isbillwiseon" Then
                        TCAAT_DisplayFldList8.Add("$Isbillwiseon as Isbillwiseon")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_BillWiseNo" Then
                ' Builds the same strings as the BillWiseYes branch but into
                ' TCAAT_DisplayFldList9, so each key still gets its own list even though the
                ' labels match.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList9.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList9.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList9.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList9.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList9.Add("$_Closingbalance as Closing Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Isbillwiseon" Then
                        TCAAT_DisplayFldList9.Add("$Isbillwiseon as Isbillwiseon")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_BillCrPeriod" Then
                ' Bill Credit Period becomes "$BillCreditPeriod as Bill Credit Period" in
                ' TCAAT_DisplayFldList10.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList10.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList10.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList10.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Bill Credit Period" Then
                        TCAAT_DisplayFldList10.Add("$BillCreditPeriod as Bill Credit Period")
                    End If
                Next
            ElseIf TCAAT_DisplayFlds = "Queries_RelationType" Then
                ' Relation Type becomes "$RelationType as Relation Type"; with everything checked,
                ' TCAAT_DisplayFldList11 receives six strings.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList11.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList11.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList11.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList11.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList11.Add("$_Closingbalance as Closing Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Relation Type" Then
                        TCAAT_DisplayFldList11.Add("$RelationType as Relation Type")
                    End If
                Next
            ElseIf TCAAT_DisplayFlds = "Queries_RelatedPartyYes" Then
                ' Related Party maps to the Isrelatedparty field, keeping the label as the alias,
                ' in TCAAT_DisplayFldList12.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList12.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList12.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList12.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Related Party" Then
                        TCAAT_DisplayFldList12.Add("$Isrelatedparty as Related Party")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_CCYes" Then
                ' Cost Centres becomes "$Iscostcentreson as Cost Centres" in
                ' TCAAT_DisplayFldList13.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList13.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList13.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList13.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Cost Centres" Then
                        TCAAT_DisplayFldList13.Add("$Iscostcentreson as Cost Centres")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_CCNo" Then
                ' Produces the same strings as the CCYes branch, written into
                ' TCAAT_DisplayFldList14.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList14.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList14.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList14.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Cost Centres" Then
                        TCAAT_DisplayFldList14.Add("$Iscostcentreson as Cost Centres")
                    End If
                Next
            ElseIf TCAAT_DisplayFlds = "Queries_Debtors=0" Then
                ' Performance becomes "$_Performance as Performance" in TCAAT_DisplayFldList15.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList15.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList15.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList15.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Performance" Then
                        TCAAT_DisplayFldList15.Add("$_Performance as Performance")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_Debtor<>0" Then
                ' Combines Performance with both balances, so TCAAT_DisplayFldList16 can hold up
                ' to six strings, in checklist order.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList16.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList16.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList16.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Performance" Then
                        TCAAT_DisplayFldList16.Add("$_Performance as Performance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList16.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList16.Add("$_Closingbalance as Closing Balance")
                    End If
                Next

            ElseIf TCAAT_DisplayFlds = "Queries_NamePAN" Then
                ' Gives both PAN columns aliases that differ from their field names, for example
                ' "$IncomeTaxNumber as PAN", in TCAAT_DisplayFldList17.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList17.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList17.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList17.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name on PAN" Then
                        TCAAT_DisplayFldList17.Add("$Nameonpan as Name on PAN")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PAN" Then
                        TCAAT_DisplayFldList17.Add("$IncomeTaxNumber as PAN")
                    End If
                Next
            ElseIf TCAAT_DisplayFlds = "Queries_Creditor=0" Then
                ' Same four mappings as the Debtors=0 branch, written into TCAAT_DisplayFldList18.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList18.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList18.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList18.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Performance" Then
                        TCAAT_DisplayFldList18.Add("$_Performance as Performance")
                    End If
                Next
            ElseIf TCAAT_DisplayFlds = "Queries_Creditor<>0" Then
                ' Same six mappings as the Debtor<>0 branch, written into TCAAT_DisplayFldList19.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList19.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList19.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList19.Add("$_PrimaryGroup as PrimaryGroup")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Performance" Then
                        TCAAT_DisplayFldList19.Add("$_Performance as Performance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Opening Balance" Then
                        TCAAT_DisplayFldList19.Add("$Openingbalance as Opening Balance")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Closing Balance" Then
                        TCAAT_DisplayFldList19.Add("$_Closingbalance as Closing Balance")
                    End If
                Next
            ElseIf TCAAT_DisplayFlds = "Queries_UnusedLedger" Then
                ' Handles only the three shared labels, so TCAAT_DisplayFldList20 receives at most
                ' three strings per click.
                For i1 As Integer = 0 To Chk_DisplayFlds.CheckedItems.Count - 1
                    If Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Name" Then
                        TCAAT_DisplayFldList20.Add("$Name as Name")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "Parent" Then
                        TCAAT_DisplayFldList20.Add("$Parent as Parent")
                    ElseIf Chk_DisplayFlds.CheckedItems.Item(i1).ToString = "PrimaryGroup" Then
                        TCAAT_DisplayFldList20.Add("$_PrimaryGroup as PrimaryGroup")
                    End If
                Next


            End If

        Catch ex As Exception
        End Try
        ' Close runs after the Try block, so the form closes even when an exception stops the loop
        ' part way. Strings appended before the failure stay in the list.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without reading the checklist, so every shared list keeps exactly what it held before
    ''' the form opened.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' CheckedChanged fires on every change of the box, including unticking. Clearing the box
    ''' therefore calls UnSelectAll on the checklist rather than doing nothing.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            ' Passes the whole checklist to the helper; this handler never reads or changes
            ' CheckedItems itself.
            SelectAll(Chk_DisplayFlds)
        Else
            UnSelectAll(Chk_DisplayFlds)
        End If
    End Sub
End Class
