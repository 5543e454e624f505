' Part of the stand-in for Excel's object model: addresses, cell value conversion and the other
' helpers shared by Range, Worksheet and Workbook (not part of Excel's surface, hence Friend).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Converts Excel-style input to ClosedXML cells and back: addresses, values, number formats,
    ''' wildcard patterns, colours and alignment codes. Area is a rectangle whose corners are kept
    ''' in order, so R1 ≤ R2 and C1 ≤ C2. ParseAddress builds these rectangles from address text,
    ''' and AreaAddress turns them back into text. Values written to a cell go through SetInput or
    ''' SetTyped, and values read back come from CellValue, CellValue2 or RawText, each of which
    ''' reads the cell through SafeValue.
    ''' </summary>
    Friend Structure Area
        Public R1, C1, R2, C2 As Integer
        Public Sub New(r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer)
            Me.R1 = Math.Min(r1, r2) : Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2) : Me.C2 = Math.Max(c1, c2)
        End Sub
        Public ReadOnly Property Rows As Integer
            Get
                Return R2 - R1 + 1
            End Get
        End Property
        Public ReadOnly Property Cols As Integer
            Get
                Return C2 - C1 + 1
            End Get
        End Property
        Public ReadOnly Property IsFullRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = XlUtil.MaxCol
            End Get
        End Property
        Public ReadOnly Property IsFullCols As Boolean
            Get
                Return R1 = 1 AndAlso R2 = XlUtil.MaxRow
            End Get
        End Property
    End Structure

    Friend Module XlUtil
        Public Const MaxRow As Integer = 1048576
        Public Const MaxCol As Integer = 16384
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public Function IsMissing(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is Missing OrElse TypeOf o Is DBNull
        End Function

        Public Function Opt(o As Object, def As Integer) As Integer
            If IsMissing(o) Then Return def
            Return CInt(o)
        End Function

        Public Function OptBool(o As Object, def As Boolean) As Boolean
            If IsMissing(o) Then Return def
            Return CBool(o)
        End Function

        Public Function ColLetter(c As Integer) As String
            Dim s As String = ""
            While c > 0
                Dim m = (c - 1) Mod 26
                s = ChrW(65 + m) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        Public Function ColNumber(s As String) As Integer
            Dim n = 0
            For Each ch In s.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - 64)
            Next
            Return n
        End Function

        Private ReadOnly RefPart As New Regex("^\$?([A-Za-z]{0,3})\$?([0-9]{0,7})$")

        ''' <summary>Parses "A1", "A1:B2", "A:C", "2:5", "$A$1", "Sheet1!A1", "A1,C3:D4".</summary>
        Public Function ParseAddress(address As String) As List(Of Area)
            Dim result As New List(Of Area)
            For Each part In address.Split(","c)
                Dim p = part.Trim()
                Dim bang = p.LastIndexOf("!"c)
                If bang >= 0 Then p = p.Substring(bang + 1)
                Dim ends = p.Split(":"c)
                ' A bad address throws ArgumentException here, and a defined name is not looked
                ' up. Excel's Range instead resolves names and raises a COMException for an
                ' address it cannot read.
                If ends.Length > 2 OrElse p = "" Then Throw New ArgumentException("Invalid range address: " & address)
                Dim r(1), c(1) As Integer
                Dim hasR(1), hasC(1) As Boolean
                For i = 0 To ends.Length - 1
                    Dim m = RefPart.Match(ends(i).Trim())
                    If Not m.Success OrElse (m.Groups(1).Value = "" AndAlso m.Groups(2).Value = "") Then Throw New ArgumentException("Invalid range address: " & address)
                    hasC(i) = m.Groups(1).Value <> ""
                    hasR(i) = m.Groups(2).Value <> ""
                    If hasC(i) Then c(i) = ColNumber(m.Groups(1).Value)
                    If hasR(i) Then r(i) = CInt(m.Groups(2).Value)
                Next
                If ends.Length = 1 Then
                    If Not (hasR(0) AndAlso hasC(0)) Then Throw New ArgumentException("Invalid range address: " & address)
                    result.Add(New Area(r(0), c(0), r(0), c(0)))
                ElseIf hasR(0) AndAlso hasC(0) AndAlso hasR(1) AndAlso hasC(1) Then
                    result.Add(New Area(r(0), c(0), r(1), c(1)))
                ElseIf Not hasR(0) AndAlso Not hasR(1) Then
                    result.Add(New Area(1, c(0), MaxRow, c(1)))
                ElseIf Not hasC(0) AndAlso Not hasC(1) Then
                    result.Add(New Area(r(0), 1, r(1), MaxCol))
                Else
                    Throw New ArgumentException("Invalid range address: " & address)
                End If
            Next
            Return result
        End Function

        Public Function AreaAddress(a As Area, rowAbs As Boolean, colAbs As Boolean) As String
            Dim rd = If(rowAbs, "$", ""), cd = If(colAbs, "$", "")
            If a.IsFullCols Then Return cd & ColLetter(a.C1) & ":" & cd & ColLetter(a.C2)
            If a.IsFullRows Then Return rd & a.R1 & ":" & rd & a.R2
            Dim s = cd & ColLetter(a.C1) & rd & a.R1
            If a.Rows > 1 OrElse a.Cols > 1 Then s &= ":" & cd & ColLetter(a.C2) & rd & a.R2
            Return s
        End Function

        ' Excel's error values as the object model hands them out (CVErr codes).
        Public Function ErrorCode(e As XLError) As Integer
            Select Case e
                Case XLError.NullValue : Return -2146826288
                Case XLError.DivisionByZero : Return -2146826281
                Case XLError.IncompatibleValue : Return -2146826273
                Case XLError.CellReference : Return -2146826265
                Case XLError.NameNotRecognized : Return -2146826259
                Case XLError.NumberInvalid : Return -2146826252
                Case Else : Return -2146826246
            End Select
        End Function

        Public Function ErrorText(e As XLError) As String
            Select Case e
                Case XLError.NullValue : Return "#NULL!"
                Case XLError.DivisionByZero : Return "#DIV/0!"
                Case XLError.IncompatibleValue : Return "#VALUE!"
                Case XLError.CellReference : Return "#REF!"
                Case XLError.NameNotRecognized : Return "#NAME?"
                Case XLError.NumberInvalid : Return "#NUM!"
                Case Else : Return "#N/A"
            End Select
        End Function

        Public Function SafeValue(c As IXLCell) As XLCellValue
            Try
                Return c.Value
            Catch
                Try
                    Return c.CachedValue
                Catch
                    Return XLError.IncompatibleValue
                End Try
            End Try
        End Function

        ''' <summary>A cell's value as Excel's Value returns it: Nothing when empty.</summary>
        Public Function CellValue(c As IXLCell) As Object
            Dim v = SafeValue(c)
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean()
                Case XLDataType.Number
                    ' A number in a date-formatted cell is a date, as Excel hands it out through Value.
                    Dim n = v.GetNumber()
                    If IsDateFormat(c) AndAlso n >= 0 AndAlso n < 2958466 Then Return Date.FromOADate(n)
                    ' Excel's Value hands out a Currency (Decimal) for a number in a
                    ' currency-formatted cell. Here such a number comes back as a Double.
                    Return n
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return v.GetTimeSpan().TotalDays
                Case XLDataType.Error : Return ErrorCode(v.GetError())
            End Select
            Return Nothing
        End Function

        ''' <summary>Value2: dates as serial numbers.</summary>
        Public Function CellValue2(c As IXLCell) As Object
            Dim v = SafeValue(c)
            If v.Type = XLDataType.DateTime Then Return v.GetDateTime().ToOADate()
            If v.Type = XLDataType.Number Then Return v.GetNumber()
            Return CellValue(c)
        End Function

        ''' <summary>A number format that shows a date or time: a built-in date format, or one with
        ''' d, m, y, h or s outside quoted text, [..] sections and escaped or padding characters.</summary>
        Public Function IsDateFormat(c As IXLCell) As Boolean
            Dim nf = c.Style.NumberFormat
            If String.IsNullOrEmpty(nf.Format) Then
                Dim id = nf.NumberFormatId
                Return (id >= 14 AndAlso id <= 22) OrElse (id >= 45 AndAlso id <= 47)
            End If
            Dim f = Regex.Replace(nf.Format, "\[[^\]]*\]|""[^""]*""|[\\_*].", "")
            Return Regex.IsMatch(f.Split(";"c)(0), "[dmyhsDMYHS]")
        End Function

        ''' <summary>The text Excel's formula bar shows for a constant (what Find/Replace look at).</summary>
        Public Function RawText(c As IXLCell) As String
            Dim v = SafeValue(c)
            Select Case v.Type
                Case XLDataType.Blank : Return ""
                Case XLDataType.Boolean : Return If(v.GetBoolean(), "TRUE", "FALSE")
                Case XLDataType.Number : Return NumText(v.GetNumber())
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.Error : Return ErrorText(v.GetError())
                Case Else
                    Try
                        Return c.GetFormattedString()
                    Catch
                        Return v.ToString()
                    End Try
            End Select
        End Function

        Public Function NumText(d As Double) As String
            Return d.ToString("G15", Inv)
        End Function

        Public Function FormattedText(c As IXLCell) As String
            Try
                Return c.GetFormattedString()
            Catch
                Return RawText(c)
            End Try
        End Function

        Private ReadOnly DateFormats As String() = {"yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy/MM/dd", "d-MMM-yyyy", "d-MMM-yy", "d MMM yyyy", "d/MMM/yyyy", "M/d/yyyy", "M/d/yyyy H:mm", "M/d/yyyy h:mm:ss tt"}

        ''' <summary>Writes a value the way Excel stores what is typed or assigned: text that reads as a
        ''' number, date or logical becomes one, "=..." becomes a formula, Nothing clears the cell.</summary>
        Public Sub SetInput(c As IXLCell, v As Object, Optional r1c1 As Boolean = False)
            If TypeOf v Is Range Then v = CType(v, Range).ScalarValue()
            If IsMissing(v) Then
                c.Clear(XLClearOptions.Contents)
                Return
            End If
            If TypeOf v Is String Then
                Dim s = CStr(v)
                If s.Length > 1 AndAlso s(0) = "="c Then
                    If r1c1 Then c.FormulaR1C1 = s.Substring(1) Else c.FormulaA1 = s.Substring(1)
                    Return
                End If
                If s = "" Then
                    c.Clear(XLClearOptions.Contents)
                    Return
                End If
                If s(0) = "'"c Then
                    c.Value = s.Substring(1)
                    Return
                End If
                If IsTextFormat(c) Then
                    c.Value = s
                    Return
                End If
                Dim o = ParseInput(s)
                If TypeOf o Is Double Then
                    c.Value = CDbl(o)
                ElseIf TypeOf o Is Boolean Then
                    c.Value = CBool(o)
                ElseIf TypeOf o Is Date Then
                    c.Value = CDate(o)
                Else
                    c.Value = s
                End If
                Return
            End If
            SetTyped(c, v)
        End Sub

        ''' <summary>Writes a value keeping its type (recordsets, copies): strings stay text.</summary>
        Public Sub SetTyped(c As IXLCell, v As Object)
            If IsMissing(v) Then
                c.Clear(XLClearOptions.Contents)
                Return
            End If
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.Boolean : c.Value = CBool(v)
                Case TypeCode.DateTime : c.Value = CDate(v)
                Case TypeCode.String, TypeCode.Char
                    Dim s = CStr(v)
                    If s = "" Then c.Clear(XLClearOptions.Contents) Else c.Value = s
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    c.Value = Convert.ToDouble(v, Inv)
                Case Else
                    If TypeOf v Is TimeSpan Then
                        c.Value = CType(v, TimeSpan)
                    Else
                        c.Value = v.ToString()
                    End If
            End Select
        End Sub

        Public Function IsTextFormat(c As IXLCell) As Boolean
            Try
                Dim nf = c.Style.NumberFormat
                Return nf.NumberFormatId = 49 OrElse nf.Format = "@"
            Catch
                Return False
            End Try
        End Function

        ''' <summary>What Excel makes of typed text: a Double, Boolean, Date or the String itself.</summary>
        Public Function ParseInput(s As String) As Object
            Dim t = s.Trim()
            If t = "" Then Return s
            Dim d As Double
            Dim neg = False
            Dim u = t
            If u.StartsWith("(") AndAlso u.EndsWith(")") AndAlso u.Length > 2 Then u = u.Substring(1, u.Length - 2) : neg = True
            Dim pct = u.EndsWith("%")
            If pct Then u = u.Substring(0, u.Length - 1)
            ' Text with a leading currency sign, such as "$5", fails this first-character check
            ' and stays text. Excel would store the number 5 with a currency format.
            If u.Length > 0 AndAlso (Char.IsDigit(u(0)) OrElse u(0) = "-"c OrElse u(0) = "+"c OrElse u(0) = "."c) AndAlso
               Double.TryParse(u, NumberStyles.AllowLeadingSign Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowThousands Or NumberStyles.AllowExponent, Inv, d) Then
                If Not (u.Contains(",") AndAlso Not Regex.IsMatch(u, "^[+-]?\d{1,3}(,\d{3})*(\.\d*)?$")) Then
                    If pct Then d /= 100
                    Return If(neg, -d, d)
                End If
            End If
            If String.Equals(t, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If String.Equals(t, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            If Char.IsDigit(t(0)) Then
                Dim dt As Date
                ' Only these fixed en-US patterns count as dates. So "1/2", with no year, or a
                ' time alone such as "12:30" stays text, where Excel would store a date or a time.
                If Date.TryParseExact(t, DateFormats, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, dt) Then Return dt
            End If
            Return s
        End Function

        ''' <summary>Excel's wildcard pattern (* ? ~) as a regular expression.</summary>
        Public Function WildcardRegex(pattern As String, whole As Boolean, matchCase As Boolean) As Regex
            Dim sb As New StringBuilder()
            Dim i = 0
            While i < pattern.Length
                Dim ch = pattern(i)
                If ch = "~"c AndAlso i + 1 < pattern.Length Then
                    sb.Append(Regex.Escape(pattern(i + 1).ToString())) : i += 2 : Continue While
                ElseIf ch = "*"c Then
                    sb.Append(".*?")
                ElseIf ch = "?"c Then
                    sb.Append(".")
                Else
                    sb.Append(Regex.Escape(ch.ToString()))
                End If
                i += 1
            End While
            Dim p = sb.ToString()
            If whole Then p = "^" & p.Replace(".*?", ".*") & "$"
            Return New Regex(p, If(matchCase, RegexOptions.Singleline, RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant))
        End Function

        ''' <summary>An Excel colour (BGR integer) as a ClosedXML colour.</summary>
        Public Function ToXLColor(bgr As Object) As XLColor
            Dim n = CLng(bgr)
            Return XLColor.FromArgb(CInt(n And &HFF), CInt((n >> 8) And &HFF), CInt((n >> 16) And &HFF))
        End Function

        Public Function FromXLColor(c As XLColor) As Integer
            Try
                If c.ColorType = XLColorType.Color Then
                    Dim col = c.Color
                    Return col.R + col.G * 256 + col.B * 65536
                End If
            Catch
            End Try
            ' Theme and indexed colours give 0 here. Excel's Color property returns their resolved
            ' RGB value.
            Return 0
        End Function

        Public Function ToXLHAlign(v As Object) As XLAlignmentHorizontalValues
            Select Case CInt(v)
                Case XlHAlign.xlHAlignLeft : Return XLAlignmentHorizontalValues.Left
                Case XlHAlign.xlHAlignRight : Return XLAlignmentHorizontalValues.Right
                Case XlHAlign.xlHAlignCenter : Return XLAlignmentHorizontalValues.Center
                Case XlHAlign.xlHAlignJustify : Return XLAlignmentHorizontalValues.Justify
                Case XlHAlign.xlHAlignFill : Return XLAlignmentHorizontalValues.Fill
                Case XlHAlign.xlHAlignCenterAcrossSelection : Return XLAlignmentHorizontalValues.CenterContinuous
                Case XlHAlign.xlHAlignDistributed : Return XLAlignmentHorizontalValues.Distributed
                Case Else : Return XLAlignmentHorizontalValues.General
            End Select
        End Function

        Public Function FromXLHAlign(v As XLAlignmentHorizontalValues) As Integer
            Select Case v
                Case XLAlignmentHorizontalValues.Left : Return XlHAlign.xlHAlignLeft
                Case XLAlignmentHorizontalValues.Right : Return XlHAlign.xlHAlignRight
                Case XLAlignmentHorizontalValues.Center : Return XlHAlign.xlHAlignCenter
                Case XLAlignmentHorizontalValues.Justify : Return XlHAlign.xlHAlignJustify
                Case XLAlignmentHorizontalValues.Fill : Return XlHAlign.xlHAlignFill
                Case XLAlignmentHorizontalValues.CenterContinuous : Return XlHAlign.xlHAlignCenterAcrossSelection
                Case XLAlignmentHorizontalValues.Distributed : Return XlHAlign.xlHAlignDistributed
                Case Else : Return XlHAlign.xlHAlignGeneral
            End Select
        End Function

        Public Function ToXLVAlign(v As Object) As XLAlignmentVerticalValues
            Select Case CInt(v)
                Case XlVAlign.xlVAlignTop : Return XLAlignmentVerticalValues.Top
                Case XlVAlign.xlVAlignCenter : Return XLAlignmentVerticalValues.Center
                Case XlVAlign.xlVAlignJustify : Return XLAlignmentVerticalValues.Justify
                Case XlVAlign.xlVAlignDistributed : Return XLAlignmentVerticalValues.Distributed
                Case Else : Return XLAlignmentVerticalValues.Bottom
            End Select
        End Function

        Public Function FromXLVAlign(v As XLAlignmentVerticalValues) As Integer
            Select Case v
                Case XLAlignmentVerticalValues.Top : Return XlVAlign.xlVAlignTop
                Case XLAlignmentVerticalValues.Center : Return XlVAlign.xlVAlignCenter
                Case XLAlignmentVerticalValues.Justify : Return XlVAlign.xlVAlignJustify
                Case XLAlignmentVerticalValues.Distributed : Return XlVAlign.xlVAlignDistributed
                Case Else : Return XlVAlign.xlVAlignBottom
            End Select
        End Function

        ''' <summary>Number formats of Excel's built-in cell styles.</summary>
        Public Function StyleNumberFormat(name As String) As String
            Select Case name.Trim().ToLowerInvariant()
                Case "comma" : Return "_(* #,##0.00_);_(* (#,##0.00);_(* ""-""??_);_(@_)"
                Case "comma [0]" : Return "_(* #,##0_);_(* (#,##0);_(* ""-""_);_(@_)"
                Case "currency" : Return "_($* #,##0.00_);_($* (#,##0.00);_($* ""-""??_);_(@_)"
                Case "currency [0]" : Return "_($* #,##0_);_($* (#,##0);_($* ""-""_);_(@_)"
                Case "percent" : Return "0%"
                Case "normal" : Return "General"
            End Select
            Return Nothing
        End Function

        Public Function ComException(message As String) As Exception
            Return New System.Runtime.InteropServices.COMException(message, -2146827284)
        End Function
    End Module

End Namespace
