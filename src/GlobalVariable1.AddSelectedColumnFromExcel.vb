' Reshapes a long table into a wide one. Rows are sorted, cut down to a key column and a value
' column, and split into one group per distinct key. Transpose turns each group into a single row:
' its values sit in columns named after the key, and the key is kept in its own column. KeyColumns
' makes those names unique. The rows are merged into one table, and callers read it from the
' shared cDs, not from a return value.
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System
Imports System.Management
Imports System.Net.NetworkInformation
Imports System.Windows.Forms
Imports T_CAAT.CustomPdfWriter
Imports T_CAAT.CustomPdfWriter.PdfWriter
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop
Imports System.Web
Imports System.Net.Http
Imports System.Drawing.Drawing2D
Imports WINCER_GRD.MasterfileGrid
Imports T_CAAT.DataEntry
Imports System.Data.Common
Imports System.Security.Cryptography
Imports System.Drawing.Imaging
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports System.Windows.Forms.DataVisualization.Charting
Imports iTextSharp.text.pdf.parser
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Linq
Imports Mixpanel
Imports Mixpanel.ExtensionMethods


Partial Public Class GlobalVariable1

    Shared Sub AddSelectedColumnFromExcel(ByVal TrendDatatable As DataTable, ByVal PrimaryCol As String, ByVal TransposeCol As String, ByVal sortType1 As String, ByVal sortType2 As String)


        ' Any failure here is swallowed, and cDs is then left as an empty dataset.
        cDs = New DataSet()
        Try



            Dim primaryColumn As String = PrimaryCol
            Dim selectedcolumn As String = TransposeCol
            Dim tbl = New DataView(TrendDatatable)
            ' Builds a DataView sort expression such as "Region ASC , Sales DESC". The value order
            ' set here is the order in which each key's values later become columns.
            tbl.Sort = TrendDatatable.Columns(primaryColumn).ColumnName & " " & sortType1 & " , " & TrendDatatable.Columns(selectedcolumn).ColumnName & " " & sortType2

            ' Keeps only the two columns, in this order. The key is therefore cell 0 and the value
            ' is cell 1 of each row, which Transpose and KeyColumns rely on.
            Dim dT As DataTable = tbl.ToTable(False, New String() {primaryColumn, selectedcolumn})

            Dim dataType As String = Nothing


            Try
                dataType = dT.Columns(primaryColumn).DataType.ToString()
            Catch ex As Exception

            End Try

            Dim dataset As New DataSet()

            ' Only DateTime, String, Double and integer types are grouped. Any other key type,
            ' such as Decimal, produces no groups, so cDs stays empty.
            If dataType = "System.DateTime" Then
                ' Field(Of DateTime) throws on a DBNull key, and the outer handler catches it.
                Dim groups = From row As DataRow In dT.AsEnumerable() Group row By dateGroup = New With {Key .Value = row.Field(Of DateTime)(primaryColumn)} Into Group


                For Each dateGroup In groups
                    ' Convert the grouped rows to a DataTable using CopyToDataTable extension method


                    Dim groupDataTable As New DataTable
                    groupDataTable = dateGroup.Group.CopyToDataTable()


                    ' Each group becomes a one-row table. With keys A, A, B and values 10, 20, 5,
                    ' group A gives columns "A", "A 1" and the key column, holding 10, 20 and A.
                    dataset.Tables.Add(Transpose(groupDataTable, primaryColumn))


                Next
            ElseIf dataType = "System.String" Then
                Dim groups = From row As DataRow In dT.AsEnumerable() Group row By dateGroup = New With {Key .Value = row.Field(Of String)(primaryColumn)} Into Group

                For Each dateGroup In groups
                    ' Convert the grouped rows to a DataTable using CopyToDataTable extension method
                    Dim groupDataTable As New DataTable
                    groupDataTable = dateGroup.Group.CopyToDataTable()
                    dataset.Tables.Add(Transpose(groupDataTable, primaryColumn))
                Next
            ElseIf dataType = "System.Double" Then
                Dim groups = From row As DataRow In dT.AsEnumerable() Group row By dateGroup = New With {Key .Value = row.Field(Of Double)(primaryColumn)} Into Group

                For Each dateGroup In groups
                    ' Convert the grouped rows to a DataTable using CopyToDataTable extension method
                    Dim groupDataTable As New DataTable
                    groupDataTable = dateGroup.Group.CopyToDataTable()
                    dataset.Tables.Add(Transpose(groupDataTable, primaryColumn))

                Next
            ElseIf dataType.Contains("Int") Then
                ' Groups on the boxed cell. The anonymous Key compares with Equals, so equal
                ' integers land in the same group.
                Dim groups = From row As DataRow In dT.AsEnumerable() Group row By dateGroup = New With {Key .Value = row(primaryColumn)} Into Group


                For Each dateGroup In groups
                    ' Convert the grouped rows to a DataTable using CopyToDataTable extension method
                    Dim groupDataTable As New DataTable
                    groupDataTable = dateGroup.Group.CopyToDataTable()
                    dataset.Tables.Add(Transpose(groupDataTable, primaryColumn))

                Next
            End If


            Try
                Dim dttable As New DataTable


                For Each add In dataset.Tables

                    ' Merge adds columns it has not seen, giving one row per key. Cells under
                    ' other keys' columns are DBNull. In the example, columns A, A 1, key, B hold
                    ' rows (10, 20, A, null) and (null, null, B, 5).
                    dttable.Merge(add)


                Next
                ' If there were no rows, this column does not exist and the line throws. The catch
                ' below then leaves cDs empty.
                dttable.Columns(primaryColumn).SetOrdinal(0)

                Try

                    cDs = New DataSet()
                    cDs.Tables.Add(dttable)
                Catch ex As Exception

                End Try


            Catch ex As Exception


            End Try

        Catch ex As Exception

        End Try



    End Sub

    Shared Function Transpose(ByVal table As DataTable, ByVal colname As String) As DataTable
        Dim newTable As New DataTable()

        ' Each cell in the first column is converted to a String; repeated names get a number
        ' suffix.
        newTable.Columns.AddRange(KeyColumns(table.Select()))
        Dim e As DataTable = table
        Dim r As DataRowCollection = newTable.Rows
        ' KeyColumns makes String columns, so each value is stored as text.
        r.Add(table.Select().Select(Function(dr) dr(1)).ToArray)


        Dim columnList As DataTable = Nothing

        columnList = e.DefaultView.ToTable(True, colname)


        Dim col As New DataColumn(colname, GetType(String))
        For Each dr As DataRow In columnList.Rows()


            ' With more than one distinct key, the last one wins.
            col.DefaultValue = dr(colname)
        Next

        ' Adding the column after the row exists fills that row with DefaultValue, which is how
        ' the key reaches the row.
        newTable.Columns.Add(col)


        Return newTable
    End Function

    ''' <summary>
    ''' Names are checked in a scratch table and then returned as fresh columns, because a
    ''' DataColumn can belong to only one table. Three rows keyed A yield A, A 1, A 2.
    ''' </summary>
    Private Shared Function KeyColumns(ByVal rows As DataRow()) As DataColumn()
        Dim scratch As New DataTable()
        For Each dr As DataRow In rows
            Dim baseName As String = Convert.ToString(dr(0))
            Dim name As String = baseName
            Dim n As Integer = 1
            While scratch.Columns.Contains(name)
                name = baseName & " " & n.ToString()
                n += 1
            End While
            scratch.Columns.Add(name)
        Next
        Return scratch.Columns.Cast(Of DataColumn)().Select(Function(c) New DataColumn(c.ColumnName)).ToArray()
    End Function

End Class
