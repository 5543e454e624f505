' Part of the XML/HTTP stand-in for the accounting program (see Server.vb): reads one request
' envelope into its kind, type, id, variables, inline collection, line fields and data.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace XmlServer
    Public Class Req
        Public Doc As XmlDocument
        Public Kind As String = ""     ' EXPORT, EXPORT DATA, IMPORT, IMPORT DATA
        Public Type As String = ""     ' DATA, COLLECTION, FUNCTION, OBJECT
        Public Id As String = ""       ' report, collection, function or object name
        Public SubType As String = ""
        Public Vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public Coll As XmlElement      ' inline COLLECTION definition, if any
        Public LineFields As New List(Of String())  ' {xml tag, $field} added to ledger lines
        Public Params As New List(Of String)
        Public Filters As New List(Of String)       ' formulas of the filters the report's LOCAL lines add
        Public Company As String = ""
        Public FromDate As Date, ToDate As Date

        Public Sub New(text As String)
            Doc = Load(text)
            Dim root As XmlElement = Doc.DocumentElement
            Kind = T(root, "HEADER/TALLYREQUEST").ToUpperInvariant()
            Type = T(root, "HEADER/TYPE").ToUpperInvariant()
            Id = T(root, "HEADER/ID")
            SubType = T(root, "HEADER/SUBTYPE")
            If Id = "" Then Id = T(root, "BODY/*/REQUESTDESC/REPORTNAME")
            If Type = "" AndAlso Kind.StartsWith("EXPORT") Then Type = "DATA"
            For Each sv As XmlElement In root.SelectNodes("BODY//STATICVARIABLES/*")
                If sv.Name <> "ADD" Then Vars(sv.Name) = Unq(sv.InnerText)
            Next
            For Each add As XmlElement In root.SelectNodes("BODY//ADD")
                Dim m = Regex.Match(add.InnerText, "^\s*SET\s*:\s*(.+?)\s*:\s*(.*?)\s*$", RegexOptions.IgnoreCase)
                If m.Success Then Vars(m.Groups(1).Value.Trim()) = Unq(m.Groups(2).Value)
            Next
            Coll = CType(root.SelectSingleNode("BODY/DESC/TDL/TDLMESSAGE/COLLECTION"), XmlElement)
            For Each f As XmlElement In root.SelectNodes("BODY/DESC/TDL/TDLMESSAGE/FIELD[XMLTAG]")
                Dim m = Regex.Match(T(f, "SET"), "^\$(\w+)\s*:\s*Ledger", RegexOptions.IgnoreCase)
                If m.Success Then LineFields.Insert(0, {T(f, "XMLTAG").ToUpperInvariant(), "$" & m.Groups(1).Value})
            Next
            For Each p As XmlElement In root.SelectNodes("BODY/DESC/FUNCPARAMLIST/PARAM")
                Params.Add(p.InnerText.Trim())
            Next
            For Each l As XmlElement In root.SelectNodes("BODY/DESC/TDL/TDLMESSAGE/*/LOCAL")
                Dim m = Regex.Match(l.InnerText, "Filter\s*:\s*(.+)$", RegexOptions.IgnoreCase)
                If Not m.Success Then Continue For
                For Each f In m.Groups(1).Value.Split(","c)
                    Dim def = root.SelectSingleNode("BODY/DESC/TDL/TDLMESSAGE/SYSTEM[@NAME='" & f.Trim().Replace("'", "") & "']")
                    If def IsNot Nothing Then Filters.Add(def.InnerText.Trim())
                Next
            Next
            Company = V("SVCURRENTCOMPANY")
        End Sub

        ''' <summary>Loads the envelope; tolerates control-character references and stray ampersands.</summary>
        Private Shared Function Load(text As String) As XmlDocument
            Dim settings As New XmlReaderSettings With {.CheckCharacters = False, .DtdProcessing = DtdProcessing.Ignore}
            Dim d As New XmlDocument()
            Try
                d.Load(XmlReader.Create(New StringReader(text), settings))
            Catch ex As XmlException
                Dim fixedText = Regex.Replace(text, "&(?!(amp|lt|gt|quot|apos|#\d+|#x[0-9a-fA-F]+);)", "&amp;")
                d = New XmlDocument()
                d.Load(XmlReader.Create(New StringReader(fixedText), settings))
            End Try
            Return d
        End Function

        ''' <summary>Fixes the period from SVFROMDATE/SVTODATE, or the company's current year when absent.</summary>
        Public Sub Bind(db As Db)
            Dim co = db.CompanyPeriod(Company)
            FromDate = ParseDate(V("SVFROMDATE"), co.Item1)
            ToDate = ParseDate(V("SVTODATE"), co.Item2)
            If ToDate < FromDate Then ToDate = FromDate
        End Sub

        Public Function V(name As String) As String
            Dim s As String = Nothing
            If Vars.TryGetValue(name, s) Then Return s
            Return ""
        End Function

        Public Function Flag(name As String, Optional dflt As Boolean = False) As Boolean
            Dim s = V(name).ToUpperInvariant()
            If s = "" Then Return dflt
            Return s = "YES"
        End Function

        ''' <summary>The collection definition's child text (TYPE, CHILDOF, FETCH, FILTERS ...).</summary>
        Public Function C(name As String) As String
            If Coll Is Nothing Then Return ""
            Return Unq(T(Coll, name))
        End Function

        Public Shared Function T(n As XmlNode, path As String) As String
            Dim x = n.SelectSingleNode(path)
            If x Is Nothing Then Return ""
            Return x.InnerText.Trim()
        End Function

        Public Shared Function Unq(s As String) As String
            s = s.Trim()
            If s.Length >= 2 AndAlso s.StartsWith("""") AndAlso s.EndsWith("""") Then s = s.Substring(1, s.Length - 2)
            Return s.Trim()
        End Function

        Private Shared ReadOnly Formats As String() = {"d/M/yyyy", "d-M-yyyy", "d-MMM-yyyy", "d-MMM-yy", "d/MMM/yyyy", "d MMM yyyy", "yyyyMMdd", "d.M.yyyy", "yyyy-MM-dd", "d/M/yy"}

        ''' <summary>Reads the date forms the add-in sends ("01/04/2023", "1-Apr-2023", 20230401 ...).</summary>
        Public Shared Function ParseDate(s As String, dflt As Date) As Date
            s = Unq(s)
            If s = "" Then Return dflt
            Dim d As Date
            If Date.TryParseExact(s, Formats, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d) Then Return d
            Return dflt
        End Function
    End Class
End Namespace
