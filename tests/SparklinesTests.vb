''' <summary>Analyse › Sparklines: statistics per row and sparklines over the chosen columns, on a copy of the sheet.</summary>
<Collection("Host")>
Public Class SparklinesTests
    Private ReadOnly host As HostFixture

    Public Sub New(fixture As HostFixture)
        host = fixture
    End Sub

    ''' <summary>Puts rows (header first; numbers from the second column on) on a new saved workbook's sheet and returns the names of the sheets before the job.</summary>
    Private Function NewSheet(name As String, rows As String()()) As List(Of String)
        Dim wb = host.Excel.Workbooks.Add()
        Dim ws = wb.ActiveSheet
        ws.Name = name
        For r = 0 To rows.Length - 1
            For c = 0 To rows(r).Length - 1
                ws.Cells(r + 1, c + 1).Value = If(r > 0 And c > 0, CObj(CDec(rows(r)(c))), rows(r)(c))
            Next
        Next
        wb.SaveAs(IO.Path.Combine(IO.Path.GetTempPath(), name & "_" & Guid.NewGuid().ToString("N") & ".xlsx"))
        Return host.SheetNames()
    End Function

    <Fact>
    Public Sub SparklinesPlotEachRowsSelectedMonths()
        Dim source As String = Nothing
        Using answers = host.Answering()
            host.Run(
                Sub()
                    Dim before = NewSheet("Sales", {({"Name", "Jan", "Feb", "Mar"}), ({"Alpha", "100", "150", "120"}), ({"Beta", "200", "210", "205"})})
                    Jobs.Click(Of T_CAAT.Frm_Sparklines)(host.Ribbon.Mnu_TCAAT_Sparklines,
                        Sub(f)
                            f.txt_selectRange.Text = "B2:D3"
                            f.btn_ok.PerformClick()
                        End Sub)
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets(host.SheetNames().Except(before).Single())
                    Assert.Equal({"Name", "Sparklines", "Jan"}, {CStr(ws.Cells(1, 1).Value), CStr(ws.Cells(1, 2).Value), CStr(ws.Cells(1, 3).Value)})
                    source = CStr(ws.Range("B2").SparklineGroups(1).SourceData)
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        ' Column B was inserted for the sparklines, so Jan to Mar now sit in C to E.
        Assert.Equal("C2:E3", source.Replace("$", ""))
    End Sub

    <Fact>
    Public Sub CombiningDebitsAndCreditsNetsEveryRowTheSameWay()
        Dim net As New List(Of Object)
        Using answers = host.Answering()
            host.Run(
                Sub()
                    NewSheet("Ledgers", {({"Ledger", "Debit", "Credit"}), ({"Rent", "100.5", "40"}), ({"Wages", "0", "40"}), ({"Audit Fee", "100", "0"})})
                    Jobs.Click(Of T_CAAT.Frm_Sparklines)(host.Ribbon.Mnu_TCAAT_Sparklines,
                        Sub(f)
                            f.rad_OptionCombine.Checked = True
                            f.cmb_DebitColumn.SelectedItem = "Debit"
                            f.cmb_CreditColumn.SelectedItem = "Credit"
                            f.txt_selectRange.Text = "B2:C4"
                            f.btn_ok.PerformClick()
                        End Sub)
                    Dim ws = host.Excel.ActiveWorkbook.Worksheets("Ledgers")
                    For r = 2 To 4
                        net.Add(ws.Cells(r, 4).Value)
                    Next
                End Sub)
            Assert.True(answers.Texts.Count = 0, String.Join(" | ", answers.Texts))
        End Using
        ' Minus as Credit (the default): debit minus credit on every row, decimals kept.
        Assert.Equal({60.5, -40.0, 100.0}, net.Select(Function(v) CDbl(v)))
    End Sub
End Class
