' Applies the user's result-grid options to DataGridView1 once its columns exist: general
' behaviour and colours first, then a cell border style, then a type tag on each column, then
' alignment, wrapping and display format chosen by that tag. The second column loop reads the tags
' the first loop writes, so the two loops must stay in this order. All settings come from global
' option values. Any exception in the main block silently ends the rest of that block, and a final
' block then sets the selection colours regardless.
Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FrmNavigate
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only on the columns present when called, so columns added afterwards keep the grid's
    ''' default styles and sorting.
    ''' </summary>
    Sub ResultDataGridViewSettings()

        DataGridView1.DefaultCellStyle.SelectionBackColor = Color.SkyBlue
        DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black


        '-------------------------------------------------------------------------------------
        Try

            ' AllCells sizes each column to fit its header and every cell's content, so this pass
            ' reads all rows of the result.
            DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            DataGridView1.AllowUserToOrderColumns = True ' Versie: V028 -> V146
            ' Cell selection lets the user pick single cells rather than whole rows, and with
            ' adding disabled the blank new-row line is not shown.
            DataGridView1.SelectionMode = DataGridViewSelectionMode.CellSelect
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToResizeRows = True
            DataGridView1.AllowUserToResizeColumns = True


            DataGridView1.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
            DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control


            DataGridView1.RowHeadersDefaultCellStyle.BackColor = System.Drawing.SystemColors.Control
            ' This LightSteelBlue is replaced a few lines down by the results-grid back colour, so
            ' only that option takes effect.
            DataGridView1.RowHeadersDefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightSteelBlue 'V153B

            DataGridView1.DefaultCellStyle.SelectionBackColor = gOptionsMainGrid_SelectionBackColor                   'V153B
            DataGridView1.RowHeadersDefaultCellStyle.SelectionBackColor = gOptionsResultsGrid_BackColor               'V153B
            DataGridView1.RowHeadersDefaultCellStyle.SelectionForeColor = gOptionsResultsGrid_ForeColor               'V153B

            ' Fore colour and font come from the results-grid options, while the cell selection
            ' back colour above comes from the main-grid options.
            DataGridView1.ForeColor = gOptionsResultsGrid_ForeColor           'V153B V203F
            DataGridView1.Font = gOptionsResultsGrid_Font                   'V153B V164

            ' Values "1" to "10" follow the cell border style values. "0" (Custom, which the grid
            ' refuses) gives Raised. Any other value, including an unset option, gives Custom.
            Select Case gOptionsMainGrid_GridLines
                Case "0"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.Raised
                Case "1"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.Single
                Case "2"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.Raised
                Case "3"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.Sunken
                Case "4"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.None
                Case "5"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
                Case "6"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.RaisedVertical
                Case "7"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.SunkenVertical
                Case "8"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
                Case "9"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.RaisedHorizontal
                Case "10"
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.SunkenHorizontal
                Case Else
                    DataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.Custom
            End Select

            For Each Col As Object In DataGridView1.Columns
                ' A column that is not a DataGridViewTextBoxColumn, or has no value type, gets no
                ' tag and is skipped here.
                Dim TextCol As DataGridViewTextBoxColumn = TryCast(Col, DataGridViewTextBoxColumn)
                If TextCol Is Nothing OrElse TextCol.ValueType Is Nothing Then Continue For
                ' Example: an Int32 column gets tag "c", a String column "S" and a DateTime column
                ' "D"; a type listed nowhere, such as Guid, matches no case and its existing tag
                ' is left unchanged.
                Select Case TextCol.ValueType.FullName

                    Case _
                        "System.String", "System.Boolean", "System.Byte", "System.Char", "S"
                        Col.tag = "S"

                    Case _
                        "System.Decimal", "System.Double", "System.Int16", "System.Int32", "System.Int64", _
                        "System.SByte", "System.Single", "System.UInt16", "System.UInt32", "System.UInt64", "N", "c"
                        Col.tag = "c"

                    Case _
                        "System.DateTime", "System.TimeSpan", "D"
                        Col.tag = "D"

                End Select
            Next

            'V160 BEGIN
            For Each Col As DataGridViewColumn In DataGridView1.Columns
                ' Every column, tagged or not, loses header-click sorting, so clicking a header
                ' never reorders the rows.
                Col.SortMode = DataGridViewColumnSortMode.NotSortable

                'Version 3.7.3 Start

                If (Col.Tag = "N" Or Col.Tag = "c") Then

                    ' 16 and 64 are the numeric values of MiddleLeft and MiddleRight, so the
                    ' option may hold either the number or the word; any other value, including
                    ' Center, gives NotSet and the column inherits the grid's default alignment,
                    ' after which the numeric format option is applied.
                    If gOptionsMainGrid_Alignment = "16" Or gOptionsMainGrid_Alignment = "Left" Then 'V153B
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ElseIf gOptionsMainGrid_Alignment = "64" Or gOptionsMainGrid_Alignment = "Right" Then 'V153B
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Else
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.NotSet
                    End If


                    'Version 3.7.3 Stop


                    DataGridView1.Columns(Col.Index).DefaultCellStyle.Format = gOptionsMainGrid_Numeric
                ElseIf Col.Tag = "S" Then
                    'Version 3.7.3 Start

                    If gOptionsMainGrid_StringAlignment = "16" Or gOptionsMainGrid_StringAlignment = "Left" Then 'V153B
                        ' Same mapping as for numeric columns but read from the string option;
                        ' string columns also get word wrap, so long text grows the row height
                        ' rather than being cut off.
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ElseIf gOptionsMainGrid_StringAlignment = "64" Or gOptionsMainGrid_StringAlignment = "Right" Then 'V153B
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    Else
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.NotSet
                    End If


                    'Version 3.7.3 Stop


                    Col.DefaultCellStyle.WrapMode = DataGridViewTriState.True

                    'V161 BEGIN
                    Dim ColIndex As Integer = Col.Index
                    Select Case gOptionsMainGrid_Case
                        Case "Upper Case"
                        Case "Lower Case"
                    End Select

                    'V161 END

                ElseIf Col.Tag = "D" Then
                    'Version 3.7.3 Start

                    If gOptionsMainGrid_DateAlignment.ToString() = "16" Or gOptionsMainGrid_DateAlignment.ToString() = "Left" Then 'V153B
                        ' Unlike the other types, 32 or Center is accepted here, and an
                        ' unrecognised value falls back to MiddleRight instead of NotSet.
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ElseIf gOptionsMainGrid_DateAlignment.ToString() = "64" Or gOptionsMainGrid_DateAlignment.ToString() = "Right" Then 'V153B
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    ElseIf gOptionsMainGrid_DateAlignment.ToString() = "32" Or gOptionsMainGrid_DateAlignment.ToString() = "Center" Then 'V153B
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Else
                        Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    End If


                    'Version 3.7.3 Stop

                    If gOptionsMainGrid_Date = Nothing Then
                        ' Reached when the date option is Nothing or, by VB string comparison, an
                        ' empty string; the quoted dashes are literal, so day, month and
                        ' four-digit year are always joined by hyphens whatever the culture's date
                        ' separator.
                        DataGridView1.Columns(Col.Index).DefaultCellStyle.Format = "dd'-'MM'-'yyyy"
                    Else
                        DataGridView1.Columns(Col.Index).DefaultCellStyle.Format = gOptionsMainGrid_Date
                    End If

                    Col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

                End If
            Next
            'End V160

        Catch

        End Try
        ' Runs whether or not the main block threw, replacing the selection back colour taken from
        ' the options with SkyBlue on black text, so these are the colours the grid finally shows.
        Try

            DataGridView1.DefaultCellStyle.SelectionBackColor = Color.SkyBlue
            DataGridView1.DefaultCellStyle.SelectionForeColor = Color.Black

        Catch ex As Exception
        End Try

        '-------------------------------------------------------------------------
    End Sub


End Class
