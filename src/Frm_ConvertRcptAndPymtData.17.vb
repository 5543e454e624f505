#Region "Imports"


Imports Microsoft.Office.Core
Imports WINCER_GRD
Imports System.Data.SqlClient
Imports WINCER_PF
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization

#End Region


Partial Public Class Frm_ConvertRcptAndPymtData


    Inherits System.Windows.Forms.Form


    Protected Sub ConvertData_Multiple(ByVal startRowNum As Integer, ByVal StartcolNum As Integer)

        Try

            With Globals.ThisAddIn

                Dim numOfCandidateCols As Integer = 0 ' lastCOlIndex
                numOfCandidateCols = .Application.ActiveSheet.UsedRange.Columns.Count
                Dim firstColmNumOfChamberSet1 As Integer = 0
                Dim rowStartNum As Integer = 0
                Dim HeaderRow123 As Integer = 0
                Dim numOfRows As Integer = 0
                Dim iRows As Integer = 0

                firstColmNumOfChamberSet1 = StartcolNum
                rowStartNum = startRowNum
                HeaderRow123 = rowStartNum
                iRows = numOfCandidateCols

                numOfRows = .Application.ActiveSheet.UsedRange.Rows.Count

                Dim listValues As New List(Of String)
                rowStartNum = rowStartNum + 1
                ' Row 1 is treated as the header, so reading begins at row 2.
                For kd As Integer = 2 To numOfRows

                    listValues.Clear()
                    For j As Integer = 1 To numOfCandidateCols
                        Dim cellValue As String = Nothing
                        Dim cellValueTextHtm As String = ""

                        Try
                            ' A failed read leaves "" so the column count stays aligned; an empty
                            ' cell yields Nothing, which counts as blank below.
                            cellValueTextHtm = .Application.ActiveSheet.Cells(kd, j).Value
                        Catch ex As Exception

                        End Try
                        Try
                            listValues.Add(cellValueTextHtm)
                        Catch ex As Exception

                        End Try
                    Next

                    Try

                        If listValues.Count = 0 Then

                        Else
                            ' A row is skipped only when every cell is null, empty or whitespace.
                            If listValues.All(Function(x) String.IsNullOrWhiteSpace(x)) Then

                            Else
                                ' datatab must already exist with at least as many columns as the
                                ' used range; otherwise Add throws and the catch drops the row
                                ' without notice.
                                datatab.Rows.Add(listValues.ToArray)
                            End If

                        End If
                    Catch ex As Exception
                    End Try

                Next

            End With

        Catch ex As Exception


        End Try


    End Sub


End Class
