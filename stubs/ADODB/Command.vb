' Stand-in for ADODB.Command with positional ("?") parameters.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Command")>
    Public Class Command

        Public Property ActiveConnection As Connection
        Public Property CommandText As String = ""
        Public ReadOnly Property Parameters As New Parameters()

        Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty,
                                        Optional Direction As Integer = 1, Optional Size As Integer = 0,
                                        Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

    End Class

    Public Class Parameters
        Implements IEnumerable

        Private ReadOnly Items As New List(Of Parameter)

        Public Sub Append(Item As Parameter)
            Items.Add(Item)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Parameter
            Get
                ' An unknown parameter name gives Nothing in this stub, where ADO raises an
                ' item-not-found error.
                If TypeOf Index Is String Then Return Items.Find(Function(p) String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Direction As Integer
        Public Property Size As Integer
        Public Property Value As Object
    End Class

End Namespace
