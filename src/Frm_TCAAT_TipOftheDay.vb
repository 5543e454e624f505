' Shows a tip dialog whose tips are numbered rows in an Access database read through OLE DB. On
' load, the tip is chosen from the shared QuickTip value when it matches one of the mapped feature
' names; otherwise the saved tip number and the show-on-startup choice are read back from a
' per-user registry key. The navigation handlers update Tip_Number, mirror it into the navigation
' control and the tip label, and call ShowTip_ofTheDay, which fills the labels and link controls
' from the matching row. On close, the following tip number is written back so the next opening
' starts there, and Frm_Close keeps that save from running twice.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Win32

Public Class Frm_TCAAT_TipOftheDay
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Current tip number kept as text; the handlers do arithmetic and comparisons on it through
    ''' implicit conversion, so "6" + 1 yields 7, which is stored back as "7". It stays Nothing in
    ''' Load until a QuickTip name matches, and Load uses that to decide whether to read the
    ''' registry.
    ''' </summary>
    Dim Tip_Number As String = Nothing
    ''' <summary>
    ''' Set once the closing routine has saved its state, so that a second call, from the FormClosed
    ''' event raised by its own Me.Close, does nothing.
    ''' </summary>
    Dim Frm_Close As Boolean = False

    ''' <summary>
    ''' Each link control keeps its target in Tag, set by ShowTip_ofTheDay. Concatenating with empty
    ''' strings turns the Tag object into a String, so a Nothing tag becomes an empty string. Any
    ''' failure to start the target is swallowed and the dialog stays open.
    ''' </summary>
    Private Sub Lbl_VideoLink1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Lbl_VideoLink1.Click
        Try
            Process.Start("" & Lbl_VideoLink1.Tag & "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the first link: the target comes from Tag, which ShowTip_ofTheDay sets from
    ''' the second link column or, for tip 127, from a fixed value.
    ''' </summary>
    Private Sub Lbl_VideoLink2_Click(sender As Object, e As EventArgs) Handles Lbl_VideoLink2.Click
        Try
            Process.Start("" & Lbl_VideoLink2.Tag & "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only tip 127 sets this control's Tag and makes it visible, so in practice the click opens
    ''' that tip's fixed demo target.
    ''' </summary>
    Private Sub LLbl_Demo_Click(sender As Object, e As EventArgs) Handles LLbl_Demo.Click
        Try
            Process.Start("" & LLbl_Demo.Tag & "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Like the demo link, this control gets a Tag and becomes visible only on tip 127.
    ''' </summary>
    Private Sub LLbl_Videos_Click(sender As Object, e As EventArgs) Handles LLbl_Videos.Click
        Try
            Process.Start("" & LLbl_Videos.Tag & "")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Routes the button through the same save-and-close routine as the FormClosed event, so the
    ''' tip number and checkbox are stored either way.
    ''' </summary>
    Private Sub Btn_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Close.Click
        TCAATFormClosing()
    End Sub

    ''' <summary>
    ''' Two sources for the starting tip: a feature name in QuickTip maps straight to a tip number,
    ''' and only when none matches does the registry supply the saved position.
    ''' </summary>
    Private Sub Frm_TCAAT_TipOftheDay_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Each branch maps one exact, case-sensitive feature name to a fixed tip number. For
            ' example, "Bank / Cash" gives tip 10: the label, Tip_Number and the navigation
            ' control all get 10, then the row with Sc_No 10 is loaded.
            If QuickTip = "Harmonize Sheet" Then
                ' The label is written here and again from Tip_Number two lines down; both writes
                ' produce the same text.
                lbl_TipNo.Text = "6"
                Tip_Number = "6"
                lbl_TipNo.Text = Tip_Number
                ' Assigning the string relies on implicit conversion to the control's numeric
                ' Value. If the assignment raises ValueChanged, that handler also loads the tip,
                ' so the call below can load the same row a second time.
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sales / Returns" Then
                lbl_TipNo.Text = "7"
                Tip_Number = "7"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Purchases / Returns" Then
                lbl_TipNo.Text = "8"
                Tip_Number = "8"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Services / JV(s)" Then
                lbl_TipNo.Text = "9"
                Tip_Number = "9"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Bank / Cash" Then
                lbl_TipNo.Text = "10"
                Tip_Number = "10"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Rct / Pymt" Then
                lbl_TipNo.Text = "11"
                Tip_Number = "11"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Salaries" Then
                lbl_TipNo.Text = "12"
                Tip_Number = "12"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Map Vouchers" Then
                lbl_TipNo.Text = "13"
                Tip_Number = "13"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sample Templates --> Masters" Then
                ' The numbers are not contiguous: 14 and 23, among others, have no name here and
                ' can be reached only by navigation or a saved number.
                lbl_TipNo.Text = "15"
                Tip_Number = "15"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sample Templates --> Vouchers" Then
                lbl_TipNo.Text = "16"
                Tip_Number = "16"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sample Templates --> Data Conversion" Then
                lbl_TipNo.Text = "17"
                Tip_Number = "17"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Masters" Then
                lbl_TipNo.Text = "18"
                Tip_Number = "18"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Vouchers" Then
                lbl_TipNo.Text = "19"
                Tip_Number = "19"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Open Tally" Then
                lbl_TipNo.Text = "20"
                Tip_Number = "20"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Test Data" Then
                lbl_TipNo.Text = "21"
                Tip_Number = "21"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Index Sheets" Then
                lbl_TipNo.Text = "22"
                Tip_Number = "22"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Master Info" Then
                lbl_TipNo.Text = "24"
                Tip_Number = "24"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Queries" Then
                lbl_TipNo.Text = "25"
                Tip_Number = "25"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Debtor Follow-Up" Then
                lbl_TipNo.Text = "26"
                Tip_Number = "26"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Daybook - Transactions" Then
                lbl_TipNo.Text = "29"
                Tip_Number = "29"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Bill-wise Transactions" Then
                lbl_TipNo.Text = "30"
                Tip_Number = "30"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Daybook - Ledger Vouchers" Then
                lbl_TipNo.Text = "31"
                Tip_Number = "31"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Daybook - Cash & Bank Transactions" Then
                lbl_TipNo.Text = "32"
                Tip_Number = "32"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Daybook - Bank Group Summary" Then
                lbl_TipNo.Text = "33"
                Tip_Number = "33"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Daybook - Consolidate Ledgers" Then
                lbl_TipNo.Text = "34"
                Tip_Number = "34"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Closing Ledger Balances" Then
                lbl_TipNo.Text = "36"
                Tip_Number = "36"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Group Wise" Then
                lbl_TipNo.Text = "37"
                Tip_Number = "37"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Ledger Wise" Then
                lbl_TipNo.Text = "38"
                Tip_Number = "38"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Ledgers with Groups" Then
                lbl_TipNo.Text = "39"
                Tip_Number = "39"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Period-wise" Then
                lbl_TipNo.Text = "40"
                Tip_Number = "40"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "For Multiple Companies" Then
                lbl_TipNo.Text = "41"
                Tip_Number = "41"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "List of Ledgers" Then
                lbl_TipNo.Text = "43"
                Tip_Number = "43"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Ledger Groups" Then
                lbl_TipNo.Text = "44"
                Tip_Number = "44"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Group Config" Then
                lbl_TipNo.Text = "45"
                Tip_Number = "45"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Revenue Ledgers" Then
                lbl_TipNo.Text = "46"
                Tip_Number = "46"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Specific Revenue Ledgers" Then
                lbl_TipNo.Text = "47"
                Tip_Number = "47"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Expense Ledgers" Then
                lbl_TipNo.Text = "48"
                Tip_Number = "48"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Specific Expense Ledgers" Then
                lbl_TipNo.Text = "49"
                Tip_Number = "49"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Specific Ledgers" Then
                lbl_TipNo.Text = "50"
                Tip_Number = "50"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "GST Related Ledgers" Then
                lbl_TipNo.Text = "51"
                Tip_Number = "51"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Voucher Types" Then
                lbl_TipNo.Text = "52"
                Tip_Number = "52"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Inventory - Transactions" Then
                lbl_TipNo.Text = "54"
                Tip_Number = "54"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Stock Summary" Then
                lbl_TipNo.Text = "55"
                Tip_Number = "55"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Item Configuration" Then
                lbl_TipNo.Text = "57"
                Tip_Number = "57"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Inventory Balances" Then
                lbl_TipNo.Text = "58"
                Tip_Number = "58"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Category Analysis" Then
                lbl_TipNo.Text = "59"
                Tip_Number = "59"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Group Summary" Then
                lbl_TipNo.Text = "60"
                Tip_Number = "60"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Stock Item Details" Then
                lbl_TipNo.Text = "61"
                Tip_Number = "61"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Stock Item List" Then
                lbl_TipNo.Text = "62"
                Tip_Number = "62"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Stock Group Details" Then
                lbl_TipNo.Text = "63"
                Tip_Number = "63"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Godowns" Then
                lbl_TipNo.Text = "64"
                Tip_Number = "64"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Cost Centre - Transactions" Then
                lbl_TipNo.Text = "66"
                Tip_Number = "66"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Cost Centre" Then
                lbl_TipNo.Text = "68"
                Tip_Number = "68"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Ledger Cost" Then
                lbl_TipNo.Text = "69"
                Tip_Number = "69"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Category Summary" Then
                lbl_TipNo.Text = "70"
                Tip_Number = "70"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Category" Then
                lbl_TipNo.Text = "71"
                Tip_Number = "71"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Payroll - Transactions" Then
                lbl_TipNo.Text = "73"
                Tip_Number = "73"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Salary" Then
                lbl_TipNo.Text = "75"
                Tip_Number = "75"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "List" Then
                lbl_TipNo.Text = "76"
                Tip_Number = "76"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Prof. Tax" Then
                lbl_TipNo.Text = "77"
                Tip_Number = "77"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Classification" Then
                lbl_TipNo.Text = "79"
                Tip_Number = "79"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "TDS Rates" Then
                lbl_TipNo.Text = "80"
                Tip_Number = "80"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Balance Sheet" Then
                lbl_TipNo.Text = "82"
                Tip_Number = "82"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Profit & Loss" Then
                lbl_TipNo.Text = "83"
                Tip_Number = "83"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sales - Registers" Then
                lbl_TipNo.Text = "85"
                Tip_Number = "85"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sales - Ledgers" Then
                lbl_TipNo.Text = "86"
                Tip_Number = "86"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sales - All Orders" Then
                lbl_TipNo.Text = "87"
                Tip_Number = "87"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Purchase - Registers" Then
                lbl_TipNo.Text = "89"
                Tip_Number = "89"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Purchase - Ledgers" Then
                lbl_TipNo.Text = "90"
                Tip_Number = "90"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Purchase - All Orders" Then
                lbl_TipNo.Text = "91"
                Tip_Number = "91"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Other - Contra" Then
                lbl_TipNo.Text = "93"
                Tip_Number = "93"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Other - Credit Note" Then
                lbl_TipNo.Text = "94"
                Tip_Number = "94"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Other - Debit Note" Then
                lbl_TipNo.Text = "95"
                Tip_Number = "95"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Other - Journal" Then
                lbl_TipNo.Text = "96"
                Tip_Number = "96"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Other - Payment" Then
                lbl_TipNo.Text = "97"
                Tip_Number = "97"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Other - Receipt" Then
                lbl_TipNo.Text = "98"
                Tip_Number = "98"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sales Registers4Zen" Then
                lbl_TipNo.Text = "99"
                Tip_Number = "99"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Summaries" Then
                lbl_TipNo.Text = "102"
                Tip_Number = "102"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Compliances" Then
                lbl_TipNo.Text = "103"
                Tip_Number = "103"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Exceptions" Then
                lbl_TipNo.Text = "104"
                Tip_Number = "104"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Contra Bal" Then
                lbl_TipNo.Text = "105"
                Tip_Number = "105"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Cash Trans" Then
                lbl_TipNo.Text = "106"
                Tip_Number = "106"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "MIS Details" Then
                lbl_TipNo.Text = "107"
                Tip_Number = "107"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Daily Breakup" Then
                lbl_TipNo.Text = "108"
                Tip_Number = "108"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Ratios" Then
                lbl_TipNo.Text = "109"
                Tip_Number = "109"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Crosstab" Then
                lbl_TipNo.Text = "110"
                Tip_Number = "110"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Sparklines" Then
                lbl_TipNo.Text = "111"
                Tip_Number = "111"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "All Vouchers" Then
                lbl_TipNo.Text = "113"
                Tip_Number = "113"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "All User" Then
                lbl_TipNo.Text = "114"
                Tip_Number = "114"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Relative Size Factor" Then
                lbl_TipNo.Text = "115"
                Tip_Number = "115"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Patterns" Then
                lbl_TipNo.Text = "117"
                Tip_Number = "117"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "GSTIN" Then
                lbl_TipNo.Text = "118"
                Tip_Number = "118"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Filter And Extract" Then
                lbl_TipNo.Text = "119"
                Tip_Number = "119"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Trim Masters" Then
                lbl_TipNo.Text = "120"
                Tip_Number = "120"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Schedule-III" Then
                lbl_TipNo.Text = "121"
                Tip_Number = "121"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "AI-Powered Tally Report" Then
                lbl_TipNo.Text = "122"
                Tip_Number = "122"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Import Log" Then
                lbl_TipNo.Text = "123"
                Tip_Number = "123"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Search And Run" Then
                lbl_TipNo.Text = "124"
                Tip_Number = "124"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Function help" Then
                lbl_TipNo.Text = "125"
                Tip_Number = "125"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Support & Feedback" Then
                lbl_TipNo.Text = "126"
                Tip_Number = "126"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            ElseIf QuickTip = "Know more about T-CAAT" Then
                lbl_TipNo.Text = "127"
                Tip_Number = "127"
                lbl_TipNo.Text = Tip_Number
                TipNavigation.Value = Tip_Number
                ShowTip_ofTheDay()
            End If
            ' This returns only when QuickTip matched a name. Otherwise the registry read below
            ' restores the saved tip and the show-tips setting.
            If Tip_Number IsNot Nothing Then Exit Sub
        Catch ex As Exception

        End Try
        ' Runs only when no name matched. A missing registry key leaves wkey as Nothing; the
        ' resulting exception is caught, so the checkbox keeps its designer state and Tip_Number
        ' stays Nothing.
        Try
            Dim strRegStat As String

            strRegStat = "MicrosoftWave3XL\\JavaVM"

            ' The key is opened writable, the same way as in the closing routine, which writes the
            ' values read here.
            Dim wkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & strRegStat, True)
            ' GetValue returns Nothing when the value is absent, which leaves the number for the
            ' conversion step below to deal with.
            Tip_Number = wkey.GetValue("gTipNo")
            ' The closing routine stores the setting as the text "True" or "False", so a plain
            ' string comparison is enough here. Any other stored value leaves the box unchecked.
            If wkey.GetValue("gShowTip") = "True" Then
                Chk_ShowTipsOnStartups.Checked = True
            Else
                Chk_ShowTipsOnStartups.Checked = False
            End If
        Catch ex As Exception
        End Try
        ' If the stored number cannot be converted, or the control rejects the value, the catch
        ' falls back to tip 1 before the row is loaded.
        Try
            TipNavigation.Value = CInt(Tip_Number)
            lbl_TipNo.Text = Tip_Number
        Catch ex As Exception
            Tip_Number = 1
        End Try
        ' Reached whether or not the registry read worked, so the dialog always tries to show some
        ' tip.
        ShowTip_ofTheDay()
    End Sub

    ''' <summary>
    ''' Loads the row whose Sc_No equals Tip_Number and sets the visibility and text of every
    ''' content, link and location control from its six columns. No other method reads the database,
    ''' so every tip change ends up here.
    ''' </summary>
    Private Sub ShowTip_ofTheDay()
        Dim cn As New OleDbCommand
        Dim qry As OleDbDataReader = Nothing
        Dim sqlcmd As String = Nothing
        Dim pass As String = "<db-password>"
        ' The database is a file under the folder in pfFolderPath, opened through the ACE 12.0 OLE
        ' DB provider. If that provider is not installed, Open throws and the catch below shows
        ' the install message.
        Dim con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\PRISAREX\T_CAAT\TCAAT_Tip_Of_The_Day.prk;Jet OLEDB:Database Password=" _
                               & ";")
        Try
            con.Open()
            ' Columns are read back by position (0 name, 1 description, 2 example, 3 first link, 4
            ' second link, 5 location), so the order of this select list must not change.
            sqlcmd = "Select [Tip_Name],[Tip_Description],[Tip_of_the_Day_Example],[Link1],[Link2],[Tip_Location] from [Tip_Of_the_Day] where [Sc_No]=?"
            cn = New OleDbCommand(sqlcmd, con)
            ' OLE DB binds "?" placeholders by position, not by name, so the parameter name is
            ' only a label; the single value here fills the single placeholder.
            cn.Parameters.AddWithValue("@Sc_No", CInt(Tip_Number))
            qry = cn.ExecuteReader
            ' With no matching row the loop does not run and every label keeps the previous tip's
            ' content. With several matching rows the last one wins.
            While qry.Read
                ' The header quotes the tip's name column, e.g. a name X is shown as: The 'X'
                ' function:
                Lbl_FunctionHeader.Text = "The '" & qry.Item(0) & "' function:"
                Lbl_FunctionDesc.Text = qry.Item(1)
                ' A null example hides both the caption and the text; otherwise both are shown
                ' with the new text.
                If qry.Item(2) Is DBNull.Value Then
                    Lbl_Example.Visible = False
                    Lbl_ExampleDesc.Visible = False
                Else
                    Lbl_ExampleDesc.Text = qry.Item(2)
                    Lbl_Example.Visible = True
                    Lbl_ExampleDesc.Visible = True
                End If
                ' A missing first link hides the whole link area, including the second link, demo
                ' and videos controls, whatever the later columns hold.
                If qry.Item(3) Is DBNull.Value Then
                    Lbl_VideoDemonstration.Visible = False
                    Lbl_VideoLink1.Visible = False
                    Lbl_VideoLink2.Visible = False
                    LLbl_Demo.Visible = False
                    LLbl_Videos.Visible = False
                Else
                    ' The link target goes into Tag, where the click handlers read it; the visible
                    ' text is set separately below.
                    Lbl_VideoLink1.Tag = qry.Item(3)
                    Lbl_VideoLink1.Visible = True
                    Lbl_VideoDemonstration.Visible = True
                    ' Tip_Number is text, so this comparison converts it to a number: "127"
                    ' matches. This branch runs only when tip 127 also has a non-null first link
                    ' column.
                    If Tip_Number = 127 Then

                        Lbl_FunctionHeader.Text = "Want to know more?"
                        Lbl_FunctionDesc.Text = "T-CAAT is an add-in to MS Excel which enables you to perform Importing Data of Masters, Transactions and Reports from Tally to MS Excel in a few Clicks." & vbNewLine & vbNewLine & "Perform Audit Tests and Dynamic Data Analytics & BI!"
                        Lbl_VideoDemonstration.Text = "Click these links to know more:"
                        Lbl_VideoLink1.Text = "FAQ"
                        Lbl_VideoLink2.Text = "Brochure"
                        LLbl_Demo.Text = "Demo"
                        LLbl_Videos.Text = "Videos"


                        ' These fixed targets replace the column value set just above. A non-null
                        ' second link column still overwrites the second tag further down, because
                        ' that step runs after this block.
                        Lbl_VideoLink1.Tag = "https://docs.example/Resources/FAQ.aspx"
                        Lbl_VideoLink2.Tag = "https://docs.example/Products/doc/Brochure.pdf"
                        LLbl_Demo.Tag = "https://video.example/watch?v=demo"
                        LLbl_Videos.Tag = "https://video.example/playlist?list=functions"
                        Lbl_VideoLink1.Visible = True
                        Lbl_VideoLink2.Visible = True
                        LLbl_Demo.Visible = True
                        LLbl_Videos.Visible = True
                        ToolTip1.SetToolTip(Lbl_VideoLink1, "Click here for FAQ")
                        ToolTip1.SetToolTip(Lbl_VideoLink2, "Click here for brochure")
                        ToolTip1.SetToolTip(LLbl_Demo, "Click here for demo videos")
                        ToolTip1.SetToolTip(LLbl_Videos, "Click here for function videos")
                        ' Both branches reset the description height, so a height change made for
                        ' one tip does not carry over to the next.
                        Lbl_FunctionDesc.Height = 96
                    Else
                        ' Ordinary tips show a single link captioned "Video"; the other three link
                        ' controls are hidden. The second link may be shown again by the step
                        ' below.
                        Lbl_VideoDemonstration.Text = "Video Demonstration :"
                        Lbl_VideoLink1.Text = "Video"

                        Lbl_VideoLink2.Visible = False
                        LLbl_Demo.Visible = False
                        LLbl_Videos.Visible = False
                        Lbl_FunctionDesc.Height = 96
                    End If
                End If
                ' For tip 127 a null second link column changes nothing, so the fixed links set
                ' above stay visible.
                If qry.Item(4) Is DBNull.Value Then
                    If Tip_Number = 127 Then

                    Else
                        Lbl_VideoLink2.Visible = False
                        LLbl_Demo.Visible = False
                        LLbl_Videos.Visible = False
                    End If
                Else
                    Lbl_VideoLink2.Tag = qry.Item(4)
                    ' The second link becomes visible only when the first link column is also
                    ' present. For example, a row with a null first link and a non-null second
                    ' link sets the tag but keeps the control hidden.
                    Lbl_VideoLink2.Visible = qry.Item(3) IsNot DBNull.Value
                End If
                ' The location caption and text are shown together or hidden together.
                If qry.Item(5) Is DBNull.Value Then
                    Lbl_LocateUs.Visible = False
                    Lbl_LocateUsHeader.Visible = False
                Else
                    Lbl_LocateUs.Visible = True
                    Lbl_LocateUsHeader.Visible = True
                    ' The leading spaces indent the location text under its caption.
                    Lbl_LocateUs.Text = "    " & qry.Item(5).ToString
                End If
            End While
            ' The reader and connection are closed here and again in Finally; closing an already
            ' closed reader or connection does nothing, so the repeat is harmless.
            qry.Close()
            cn.Cancel()
            con.Close()
        Catch ex As Exception
            ' Every failure, including a missing file or a bad tip number, ends in this same
            ' message about the database engine; the exception text goes only to the console.
            MessageBox.Show("Cannot read file. Download & install AccessDatabaseEngine from Microsoft's website to open this file.", "TCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Console.WriteLine(ex.Message)
        Finally
            ' Guards against a reader that was never created because Open or ExecuteReader threw.
            If qry IsNot Nothing Then qry.Close()
            con.Close()
        End Try



    End Sub

    ''' <summary>
    ''' Each jump sets the number, syncs the control, loads the row, and only then updates the
    ''' label.
    ''' </summary>
    Private Sub Btn_FirstTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_FirstTip.Click
        Tip_Number = 1
        TipNavigation.Value = CInt(Tip_Number)
        ShowTip_ofTheDay()
        lbl_TipNo.Text = Tip_Number
    End Sub

    Private Sub Btn_NextTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_NextTip.Click


        ' Tip_Number is text, so this relies on implicit conversion, e.g. "126" + 1 gives 127.
        Tip_Number = Tip_Number + 1
        ' Moving past 127 asks before going back to tip 1. If the answer is No, nothing is
        ' reloaded and the display keeps the current tip.
        If Tip_Number > 127 Then
            If MessageBox.Show("This is the last tip. " & vbNewLine & " Do you want to go to tip 1?", "TCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Tip_Number = 1
                TipNavigation.Value = CInt(Tip_Number)
                ShowTip_ofTheDay()
                lbl_TipNo.Text = Tip_Number
            End If
        Else
            TipNavigation.Value = CInt(Tip_Number)

            ShowTip_ofTheDay()
            lbl_TipNo.Text = Tip_Number
        End If


    End Sub

    Private Sub Btn_PreviousTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_PreviousTip.Click


        ' Goes down one tip, e.g. "5" becomes 4, with the same implicit conversion as the next-tip
        ' handler.
        Tip_Number = Tip_Number - 1
        If Tip_Number < 1 Then
            ' Below tip 1, a Yes answer jumps to tip 2, as the prompt says. If the answer is No,
            ' nothing is reloaded.
            If MessageBox.Show("This is the first tip. " & vbNewLine & " Do you want to go to tip 2?", "TCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Tip_Number = 2
                TipNavigation.Value = CInt(Tip_Number)
                ShowTip_ofTheDay()
                lbl_TipNo.Text = Tip_Number
            End If
        Else
            TipNavigation.Value = CInt(Tip_Number)
            ShowTip_ofTheDay()
            lbl_TipNo.Text = Tip_Number
        End If

    End Sub

    Private Sub Btn_LastTip_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_LastTip.Click
        ' 127 is the upper bound used by the next-tip wrap and by the close routine.
        Tip_Number = 127
        TipNavigation.Value = CInt(Tip_Number)
        ShowTip_ofTheDay()
        lbl_TipNo.Text = Tip_Number
    End Sub

    Private Sub Btn_Go_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Go.Click
        ' Takes the number typed or spun into the navigation control and loads that row directly.
        Tip_Number = TipNavigation.Value
        lbl_TipNo.Text = Tip_Number
        ShowTip_ofTheDay()
    End Sub

    ''' <summary>
    ''' Runs after the form has closed by any route, e.g. the title-bar close button, so the save
    ''' happens even without the Close button.
    ''' </summary>
    Private Sub Frm_TCAAT_TipOftheDay_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TCAATFormClosing()
    End Sub

    ''' <summary>
    ''' Saves the next tip to show and the show-on-startup choice to the registry, then closes the
    ''' form. Frm_Close makes the work happen only on the first call.
    ''' </summary>
    Private Sub TCAATFormClosing()
        If Frm_Close = False Then
            Try
                Dim strRegStat As String

                strRegStat = "MicrosoftWave3XL\\JavaVM"

                ' A missing key makes wkey Nothing; the catch then skips the whole save, but the
                ' form is still closed.
                Dim wkey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & strRegStat, True)

                ' Stores the following tip, so the next opening continues from there: leaving on
                ' tip 40 saves 41.
                Tip_Number = CInt(Tip_Number) + 1

                ' The upper check is ">=", so leaving on 126 or 127 both save 1; tip 127 is never
                ' saved as the starting point.
                If CInt(Tip_Number) >= 127 Then Tip_Number = 1

                ' The number is written as text, which Load reads back into Tip_Number.
                wkey.SetValue("gTipNo", Tip_Number)
                ' Stored as the strings "True" or "False", the exact text that Load compares
                ' against.
                If Chk_ShowTipsOnStartups.Checked = True Then
                    wkey.SetValue("gShowTip", "True")
                Else
                    wkey.SetValue("gShowTip", "False")
                End If

            Catch ex As Exception
            End Try
            ' The flag is set before Me.Close, so the FormClosed event raised by that call
            ' re-enters this routine and does nothing.
            Frm_Close = True
            Me.Close()
        Else

        End If
    End Sub

    ''' <summary>
    ''' This handler has no body, so clicking the help button has no effect here.
    ''' </summary>
    Private Sub Frm_TipOftheDay_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

    End Sub
    ''' <summary>
    ''' Every value change, whether made by the user or by the handlers above, reloads the tip,
    ''' which is why assigning Value elsewhere can load the same row twice.
    ''' </summary>
    Private Sub TipNavigation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipNavigation.ValueChanged
        lbl_TipNo.Text = TipNavigation.Value
        Tip_Number = TipNavigation.Value
        lbl_TipNo.Text = Tip_Number
        ShowTip_ofTheDay()
    End Sub
    ''' <summary>
    ''' Reloads the tip shown in the control when focus enters it, keeping Tip_Number, the label and
    ''' the display in step with the control.
    ''' </summary>
    Private Sub TipNavigation_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TipNavigation.Enter
        Tip_Number = TipNavigation.Value
        lbl_TipNo.Text = Tip_Number
        ShowTip_ofTheDay()
    End Sub
End Class
