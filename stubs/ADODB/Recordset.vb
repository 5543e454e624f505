' Stand-in for ADODB.Recordset: a client-side cursor that holds all rows of a query in memory, in
' order, or rows added with Fields.Append/AddNew. Field values keep their database types
' (numbers, dates); SQL NULL is DBNull, as in ADO.
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Runtime.InteropServices

Namespace ADODB

    <ProgId("ADODB.Recordset")>
    Public Class Recordset

        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public Property LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly
        Public ReadOnly Property Fields As Fields

        Friend ReadOnly Rows As New List(Of Object())
        Friend Position As Integer
        Private IsOpen As Boolean

        Public Sub New()
            Fields = New Fields(Me)
        End Sub

        ' 0 = adStateClosed, 1 = adStateOpen
        Public ReadOnly Property State As Integer
            Get
                Return If(IsOpen, 1, 0)
            End Get
        End Property

        ' What Excel's CopyFromRecordset reads.
        Public ReadOnly Property DataSource As Object
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' A string source is always run as SQL text and Options is ignored. ADO reads Options to
        ''' take the string as a table name, a stored procedure or a file.
        ''' </summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing,
                        Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified,
                        Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified,
                        Optional Options As Integer = -1)
            If IsOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
            If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType
            Rows.Clear()
            Position = 0
            If TypeOf Source Is Command Then
                Dim cmd As Command = DirectCast(Source, Command)
                Dim conn As Connection = If(Connection.IsGiven(ActiveConnection), ToConnection(ActiveConnection), cmd.ActiveConnection)
                Load(cmd.CommandText, conn, cmd.Parameters)
            ElseIf Connection.IsGiven(Source) Then
                Load(CStr(Source), ToConnection(ActiveConnection), Nothing)
            ElseIf Fields.Count = 0 Then
                Throw New InvalidOperationException("ADODB stand-in: a recordset needs a source or appended fields.")
            End If
            IsOpen = True
        End Sub

        Private Shared Function ToConnection(value As Object) As Connection
            If TypeOf value Is Connection Then Return DirectCast(value, Connection)
            If TypeOf value Is String Then
                Dim c As New Connection()
                c.Open(CStr(value))
                Return c
            End If
            Throw New InvalidOperationException("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
        End Function

        Private Sub Load(sql As String, conn As Connection, parameters As Parameters)
            If conn Is Nothing Then Throw New InvalidOperationException("The connection cannot be used to perform this operation.")
            Using cmd As DbCommand = conn.OpenConnection().CreateCommand()
                cmd.CommandText = sql
                If parameters IsNot Nothing Then
                    For Each p As Parameter In parameters
                        Dim dp As DbParameter = cmd.CreateParameter()
                        dp.ParameterName = p.Name
                        dp.Value = If(p.Value, DBNull.Value)
                        cmd.Parameters.Add(dp)
                    Next
                End If
                Using reader As DbDataReader = cmd.ExecuteReader()
                    Fields.Clear()
                    For i As Integer = 0 To reader.FieldCount - 1
                        Fields.Add(New Field(Me, i, reader.GetName(i), reader.GetFieldType(i)))
                    Next
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        Rows.Add(values)
                    End While
                End Using
            End Using
        End Sub

        Public Sub Close()
            If Not IsOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            IsOpen = False
            Rows.Clear()
            Position = 0
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                CheckOpen()
                Return Position >= Rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                CheckOpen()
                Return Position < 0 OrElse Rows.Count = 0
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                CheckOpen()
                ' Gives the number of loaded rows whatever CursorType holds. ADO gives -1 for a
                ' forward-only server-side cursor, which is the default set above.
                Return Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            CheckOpen()
            If Position >= Rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Position += 1
        End Sub

        Public Sub MoveFirst()
            CheckOpen()
            Position = 0
        End Sub

        ' A new row becomes the current row; moving off it keeps it (there is no pending edit).
        Public Sub AddNew(Optional FieldList As Object = Nothing, Optional Values As Object = Nothing)
            CheckOpen()
            ' FieldList and Values are ignored, so the new row holds only DBNull. ADO's AddNew
            ' sets the listed fields to the given values.
            Dim row(Fields.Count - 1) As Object
            For i As Integer = 0 To row.Length - 1
                row(i) = DBNull.Value
            Next
            Rows.Add(row)
            Position = Rows.Count - 1
        End Sub

        Friend Function CurrentRow() As Object()
            CheckOpen()
            If Position < 0 OrElse Position >= Rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return Rows(Position)
        End Function

        Private Sub CheckOpen()
            If Not IsOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        End Sub

    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly Owner As Recordset
        Private ReadOnly Items As New List(Of Field)

        Friend Sub New(owner As Recordset)
            Me.Owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    Dim f As Field = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If f Is Nothing Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
                    Return f
                End If
                Return Items(CInt(Index))
            End Get
        End Property

        Public Sub Append(Name As String, Type As DataTypeEnum, Optional DefinedSize As Integer = 0,
                          Optional Attrib As FieldAttributeEnum = FieldAttributeEnum.adFldUnspecified,
                          Optional FieldValue As Object = Nothing)
            If Owner.State = 1 Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
            ' DefinedSize, Attrib and FieldValue are ignored, and the field keeps only its name
            ' and type. ADO uses DefinedSize as the field's size and Attrib for flags such as
            ' nullability.
            Items.Add(New Field(Owner, Items.Count, Name, Nothing) With {.Type = Type})
        End Sub

        Friend Sub Add(f As Field)
            Items.Add(f)
        End Sub

        Friend Sub Clear()
            Items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

    End Class

    Public Class Field

        Private ReadOnly Owner As Recordset
        Private ReadOnly Ordinal As Integer
        Public ReadOnly Property Name As String
        Public Property Type As DataTypeEnum

        Friend Sub New(owner As Recordset, ordinal As Integer, name As String, clrType As System.Type)
            Me.Owner = owner
            Me.Ordinal = ordinal
            Me.Name = name
            Type = AdoType(clrType)
        End Sub

        Public Property Value As Object
            Get
                Return Owner.CurrentRow()(Ordinal)
            End Get
            Set(v As Object)
                Owner.CurrentRow()(Ordinal) = If(v, DBNull.Value)
            End Set
        End Property

        Private Shared Function AdoType(t As System.Type) As DataTypeEnum
            If t Is Nothing Then Return DataTypeEnum.adEmpty
            Select Case System.Type.GetTypeCode(t)
                Case TypeCode.Boolean : Return DataTypeEnum.adBoolean
                Case TypeCode.Byte : Return DataTypeEnum.adUnsignedTinyInt
                Case TypeCode.SByte : Return DataTypeEnum.adTinyInt
                Case TypeCode.Int16 : Return DataTypeEnum.adSmallInt
                Case TypeCode.Int32 : Return DataTypeEnum.adInteger
                Case TypeCode.Int64 : Return DataTypeEnum.adBigInt
                Case TypeCode.UInt16 : Return DataTypeEnum.adUnsignedSmallInt
                Case TypeCode.UInt32 : Return DataTypeEnum.adUnsignedInt
                Case TypeCode.UInt64 : Return DataTypeEnum.adUnsignedBigInt
                Case TypeCode.Single : Return DataTypeEnum.adSingle
                Case TypeCode.Double : Return DataTypeEnum.adDouble
                Case TypeCode.Decimal : Return DataTypeEnum.adCurrency
                Case TypeCode.DateTime : Return DataTypeEnum.adDate
                Case Else : Return DataTypeEnum.adVarWChar
            End Select
        End Function

    End Class

End Namespace
