Imports System.Data.Odbc

''' <summary>Reads the sample company from the accounting stand-in, to compare a job's sheet with the books.</summary>
Public Module Accounting
    Public Function Query(sql As String) As DataTable
        Dim table As New DataTable
        Using con As New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Using adapter As New OdbcDataAdapter(sql, con)
                adapter.Fill(table)
            End Using
        End Using
        Return table
    End Function

    ''' <summary>Each ledger's closing balance, credit positive.</summary>
    Public Function ClosingBalances() As Dictionary(Of String, Decimal)
        Return Query("Select $Name, $_ClosingBalance from Ledger").Rows.Cast(Of DataRow)().
            ToDictionary(Function(r) CStr(r(0)), Function(r) If(IsDBNull(r(1)), 0D, CDec(r(1))))
    End Function

    ''' <summary>Each ledger's closing balance in a loaded company (open or not), credit positive, as the
    ''' accounting program's XML server lists that company's ledgers.</summary>
    Public Function ClosingBalancesOf(company As String) As Dictionary(Of String, Decimal)
        Dim request = <ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Collection</TYPE><ID>Ledgers</ID></HEADER>
                          <BODY><DESC><STATICVARIABLES><SVCURRENTCOMPANY><%= company %></SVCURRENTCOMPANY></STATICVARIABLES>
                              <TDL><TDLMESSAGE><COLLECTION NAME="Ledgers"><TYPE>Ledger</TYPE></COLLECTION></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>
        Using web As New Net.WebClient()
            Dim reply = XDocument.Parse(web.UploadString("http://localhost:9000", request.ToString()))
            Return reply.Descendants("LEDGER").ToDictionary(Function(l) l.Element("NAME").Value, Function(l) Decimal.Parse(l.Element("CLOSINGBALANCE").Value, Globalization.CultureInfo.InvariantCulture))
        End Using
    End Function

    ''' <summary>Runs the stand-in's start.sh: stop, start, or reset (reloads the sample company after a test imported into it).</summary>
    Public Sub StandIn(argument As String)
        Dim script = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Accounting).Assembly.Location), "..", "..", "..", "..", "stubs", "Accounting", "start.sh"))
        Using p = Process.Start(New ProcessStartInfo("bash", """" & script & """ " & argument) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub
End Module
