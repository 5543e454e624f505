' Reshapes a table for trend display by ordering its rows on three chosen columns, splitting them
' into groups that share one primary value and one group value, and handing each group to
' TransposewithGrpBy. The transposed pieces are merged back into one table whose first two columns
' are the primary and group columns. That table becomes the only table of the shared cDs DataSet.
' The grouping key is typed by the runtime types of the primary and group columns, so output is
' produced only when each is DateTime, String, Double or an integer type. The sort set before
' grouping carries into every group, so TransposewithGrpBy receives rows already ordered by the
' transpose column.
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Security.Principal

Partial Public Class GlobalVariable1
    'Add Function
    Public Shared Sub AddSelectedColumnFromExcelWithGrpBy(ByVal TrendDatatableGrpBy As DataTable, ByVal PrimaryColGrpBy As String, ByVal TransposeColGrpBy As String, ByVal GrpColGrpBy As String, ByVal sortType1GrpBy As String, ByVal sortType2GrpBy As String)
        ' Every failure in this routine is caught and dropped without a message. When a failure
        ' reaches the outer handler, cDs is replaced with an empty DataSet so no earlier result remains.
        Try
            Dim dataview As DataView
            Dim PrimaryCol As String = PrimaryColGrpBy
            Dim TransposeCol As String = TransposeColGrpBy
            Dim GrpCol As String = GrpColGrpBy
            ' The view is used only to sort. With Date, Line and Shift as primary, group and
            ' transpose columns, sortType1GrpBy "ASC" and sortType2GrpBy "DESC", the sort string
            ' becomes "Date ASC , Line ASC , Shift DESC". A column name missing from the table
            ' makes Columns() return Nothing, and the resulting exception ends in the outer
            ' handler.
            dataview = New DataView(TrendDatatableGrpBy)

            'Create sort string
            'Sort(Primary Col, Group Col, Transpose Col)
            dataview.Sort = TrendDatatableGrpBy.Columns(PrimaryCol).ColumnName & " " & sortType1GrpBy & " , " & TrendDatatableGrpBy.Columns(GrpColGrpBy).ColumnName & " " & sortType1GrpBy & " , " & TrendDatatableGrpBy.Columns(TransposeCol).ColumnName & " " & sortType2GrpBy

            ' With distinct set to False, ToTable keeps duplicate rows and drops every column
            ' except these three, in this order. The rows keep the view's sort order, which the
            ' grouping below relies on.
            Dim TrendDatatable As DataTable = dataview.ToTable(False, PrimaryCol, GrpColGrpBy, TransposeCol)

            'Find Datatypes of Primary & Group   
            '---------------------------------------------------------------
            Dim datatype1 As String = ""
            Dim datatype1Grp As String = ""

            ' If reading a type fails, its name stays empty, no branch below matches, and ds stays
            ' empty.
            Try
                datatype1 = TrendDatatable.Columns(PrimaryCol).DataType.ToString
                datatype1Grp = TrendDatatable.Columns(GrpColGrpBy).DataType.ToString

            Catch ex As Exception

            End Try
            Dim ds As New DataSet
            ' Type names are compared as full strings, and any name containing "Int" goes to the
            ' integer branches. A type outside these four families, such as Decimal or Boolean,
            ' yields no tables. The merged table then lacks the primary column, the reorder step
            ' throws into the middle handler, and cDs keeps whatever it held before.
            If (datatype1 = "System.DateTime") Then


                ds = New DataSet
                If (datatype1Grp = "System.DateTime") Then
                    ' Key fields make the anonymous key compare by value, so rows with equal
                    ' primary and group values share a group. For example, rows (D1, A, 1), (D1,
                    ' A, 2) and (D1, B, 1) form two groups: (D1, A) with two rows and (D1, B) with
                    ' one. Group By keeps keys in first-appearance order and keeps the sorted row
                    ' order inside each group.
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of DateTime)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of DateTime)(GrpColGrpBy)} Into Group
                    ' The query runs only when enumerated here, so a DBNull read through Field(Of
                    ' DateTime) throws inside this loop and reaches the outer handler.
                    For Each drConbin In dr
                        Dim table = New DataTable
                        ' CopyToDataTable copies the group's rows with the projected three-column
                        ' schema. A group always holds at least one row, so the empty-source
                        ' exception cannot occur here.
                        table = drConbin.Group.CopyToDataTable
                        ' Tables enter ds in group order, and that order fixes the row order of
                        ' the merged result.
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.String") Then
                    ' Each inner branch starts a fresh DataSet, replacing the one created before
                    ' the inner If.
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of DateTime)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of String)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.Double") Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of DateTime)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of Double)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp.Contains("Int")) Then
                    ds = New DataSet
                    ' Convert.ToInt64 accepts any integer width, so Int16, Int32 and Int64 group
                    ' columns share one key type. A DBNull value cannot be converted and throws.
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of DateTime)(PrimaryColGrpBy), Key .GroupValue = Convert.ToInt64(row(GrpColGrpBy))} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                End If

            ElseIf (datatype1 = "System.String") Then

                ds = New DataSet
                If (datatype1Grp = "System.DateTime") Then
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of String)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of DateTime)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.String") Then
                    ds = New DataSet
                    ' Field(Of String) returns Nothing for DBNull, so rows whose string values are
                    ' null fall together into one group.
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of String)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of String)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.Double") Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of String)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of Double)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp.Contains("Int")) Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of String)(PrimaryColGrpBy), Key .GroupValue = Convert.ToInt64(row(GrpColGrpBy))} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                End If

            ElseIf (datatype1 = "System.Double") Then

                ds = New DataSet
                If (datatype1Grp = "System.DateTime") Then
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Double)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of DateTime)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.String") Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Double)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of String)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.Double") Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Double)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of Double)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp.Contains("Int")) Then
                    ds = New DataSet
                    ' These key property names differ from the other branches, but this has no
                    ' effect because only the key values are compared.
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryKeyValue = row.Field(Of Double)(PrimaryColGrpBy), Key .GroupKeyValue = Convert.ToInt64(row(GrpColGrpBy))} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                End If

            ElseIf (datatype1.Contains("Int")) Then


                ds = New DataSet
                If (datatype1Grp = "System.DateTime") Then
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Int32)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of DateTime)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.String") Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Int32)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of String)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp = "System.Double") Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Int32)(PrimaryColGrpBy), Key .GroupValue = row.Field(Of Double)(GrpColGrpBy)} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                ElseIf (datatype1Grp.Contains("Int")) Then
                    ds = New DataSet
                    Dim dr = From row In TrendDatatable.AsEnumerable() Group By dateGroup = New With {Key .PrimaryValue = row.Field(Of Int32)(PrimaryColGrpBy), Key .GroupValue = Convert.ToInt64(row(GrpColGrpBy))} Into Group
                    For Each drConbin In dr
                        Dim table = New DataTable
                        table = drConbin.Group.CopyToDataTable
                        ds.Tables.Add(TransposewithGrpBy(table, PrimaryColGrpBy, GrpColGrpBy))
                    Next
                End If
            End If

            'sort column in right order for all sorted tables 

            'join  all tables in ds into 1 datatables
            Try
                ' Merging into an empty table without a primary key appends every row and adds
                ' each column not yet present. The result holds the union of all transposed
                ' tables' columns, with DBNull where a source table lacked a column.
                Dim dtTemp As New DataTable
                For Each rows In ds.Tables
                    dtTemp.Merge(rows)
                Next

                'Reorder columns
                dtTemp.Columns(PrimaryColGrpBy).SetOrdinal(0)
                ' The primary column is moved to position 0 first, so that moving the group column
                ' to 1 places it directly after it. In the reverse order, a primary column that
                ' started beyond position 1 would push the group column to position 2.
                dtTemp.Columns(GrpColGrpBy).SetOrdinal(1)

                Try
                    ' cDs is replaced rather than appended to, so after success it holds exactly
                    ' this one table. Tables.Add needs dtTemp to belong to no other DataSet, and
                    ' it is newly created here.
                    cDs = New DataSet
                    cDs.Tables.Add(dtTemp)
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Only failures that escape the inner handlers arrive here, such as a missing column
            ' in the sort step or a null value met while grouping.
            cDs = New DataSet
        End Try
    End Sub
End Class
