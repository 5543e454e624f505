' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): writes replies in the
' layout the add-in's parsers read (CRLF line ends, indented flat report lines, no attributes,
' amounts Dr negative, dates yyyymmdd in vouchers).
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

Namespace XmlServer
    Public Module Out
        Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        Public Const Empty As String = "<ENVELOPE></ENVELOPE>"

        Public Function E(name As String, ParamArray content As Object()) As XElement
            Dim x As New XElement(name)
            For Each c In content
                If c Is Nothing Then Continue For
                If TypeOf c Is String Then
                    x.Add(Clean(CStr(c)))
                Else
                    x.Add(c)
                End If
            Next
            If x.IsEmpty Then x.Value = ""
            Return x
        End Function

        ''' <summary>Characters XML 1.0 cannot carry are left out.</summary>
        Private Function Clean(s As String) As String
            Dim sb As New StringBuilder(s.Length)
            For Each ch In s
                If ch >= " "c OrElse ch = vbTab OrElse ch = vbLf OrElse ch = vbCr Then sb.Append(ch)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>A report amount: blank when zero, else signed with two decimals (Dr negative).</summary>
        Public Function Amt(v As Decimal) As String
            If v = 0 Then Return ""
            Return v.ToString("0.00", Inv)
        End Function

        ''' <summary>A voucher amount or balance: always written.</summary>
        Public Function Num(v As Decimal) As String
            Return v.ToString("0.00", Inv)
        End Function

        Public Function Qty(v As Decimal) As String
            If v = 0 Then Return ""
            Return v.ToString("0.###", Inv)
        End Function

        Public Function Rate(value As Decimal, quantity As Decimal) As String
            If quantity = 0 Then Return ""
            Return Math.Abs(value / quantity).ToString("0.00", Inv)
        End Function

        Public Function Dt(d As Date) As String
            Return d.ToString("yyyyMMdd", Inv)
        End Function

        ''' <summary>Report dates as the display shows them, e.g. 1-Apr-2023 (read back through CDate).</summary>
        Public Function DDate(d As Date) As String
            Return d.ToString("d-MMM-yyyy", Inv)
        End Function

        Public Function Dec(o As Object) As Decimal
            If o Is Nothing OrElse IsDBNull(o) Then Return 0D
            Return Convert.ToDecimal(o, Inv)
        End Function

        Public Function Str(o As Object) As String
            If o Is Nothing OrElse IsDBNull(o) Then Return ""
            If TypeOf o Is Date Then Return Dt(CDate(o))
            Return Convert.ToString(o, Inv)
        End Function

        ''' <summary>A flat report: its lines' elements are direct children of ENVELOPE.</summary>
        Public Function Flat(items As IEnumerable(Of XElement), Optional indent As String = " ") As String
            Dim env = E("ENVELOPE")
            env.RemoveNodes()
            For Each i In items
                env.Add(i)
            Next
            If Not env.HasElements Then Return Empty
            Return Ser(env, indent)
        End Function

        ''' <summary>ENVELOPE/HEADER + BODY/DESC + BODY/DATA holding the given content.</summary>
        Public Function Data(content As IEnumerable(Of XElement), Optional wrap As String = Nothing) As String
            Dim items = content.ToList()
            If items.Count = 0 Then Return Empty
            Dim dataEl = E("DATA")
            dataEl.RemoveNodes()
            If wrap Is Nothing Then
                dataEl.Add(items)
            Else
                Dim w = E(wrap)
                w.RemoveNodes()
                w.Add(items)
                dataEl.Add(w)
            End If
            Return Ser(E("ENVELOPE", E("HEADER", E("VERSION", "1"), E("STATUS", "1")), E("BODY", E("DESC", ""), dataEl)), " ")
        End Function

        Public Function Ser(x As XElement, indent As String) As String
            Dim s As New XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = True, .IndentChars = indent,
                .NewLineChars = vbCrLf, .NewLineHandling = NewLineHandling.None, .CheckCharacters = False}
            Dim sb As New StringBuilder()
            Using w = XmlWriter.Create(New StringWriter(sb), s)
                x.WriteTo(w)
            End Using
            Return sb.ToString() & vbCrLf
        End Function
    End Module
End Namespace
