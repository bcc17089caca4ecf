' Stand-in for the host GIS's data access library (PClient), which can't be had here: the
' geometry storage service, a feature recordset with its fields, and the select-set items that
' the host hands to ObleRa. See the README.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary

Namespace Intergraph.GeoMedia.PClient

    ''' <summary>Stores a geometry as a Byte() blob and reads it back as an independent copy.</summary>
    <ProgId("GeoMedia.GeometryStorageService")>
    Public Class GeometryStorageService
        Public Sub GeometryToStorage(ByVal Geometry As Object, ByRef Storage As Object)
            Using Stream As New MemoryStream
                Call New BinaryFormatter().Serialize(Stream, Geometry)
                Storage = Stream.ToArray()
            End Using
        End Sub

        Public Sub StorageToGeometry(ByVal Storage As Object, ByRef Geometry As Object)
            Using Stream As New MemoryStream(CType(Storage, Byte()))
                Geometry = New BinaryFormatter().Deserialize(Stream)
            End Using
        End Sub
    End Class

    Public Class GeometryStorageServiceClass
        Inherits GeometryStorageService
    End Class

    ''' <summary>A field of the recordset; Value reads and writes the recordset's current row.</summary>
    Public Class GField
        Friend Owner As GRecordset
        Public Property Name As String
        ''' <summary>32 or 33 for a geometry field.</summary>
        Public Property Type As Integer
        Public Property SubType As Integer = -1
        Public Property DataUpdatable As Boolean = True

        Public Property Value As Object
            Get
                Return Owner.ReadValue(Name)
            End Get
            Set(ByVal NewValue As Object)
                Owner.WriteValue(Name, NewValue)
            End Set
        End Property
    End Class

    Public Class GFields
        Implements IEnumerable
        Friend ReadOnly Fields As New List(Of GField)

        Default Public ReadOnly Property Item(ByVal Name As String) As GField
            Get
                Return Fields.Find(Function(Field) Field.Name = Name)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Fields.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Rows of field values. Bookmark is the row's index; Edit starts a change of the current
    ''' row that Update keeps.
    ''' </summary>
    Public Class GRecordset
        Private ReadOnly Rows As New List(Of Dictionary(Of String, Object))
        Private EditedRow As Dictionary(Of String, Object)
        Public ReadOnly Property GFields As New GFields
        Public Property Bookmark As Object = 0
        ''' <summary>What GetExtension("ExtendedPropertySet").GetValue reads.</summary>
        Public ReadOnly Property ExtendedProperties As New Dictionary(Of String, Object)

        Public Function AddField(ByVal Name As String, ByVal Type As Integer) As GField
            Dim Field As New GField With {.Owner = Me, .Name = Name, .Type = Type}
            GFields.Fields.Add(Field)
            Return Field
        End Function

        ''' <summary>Appends a row with the values in field order and returns its bookmark.</summary>
        Public Function AddRow(ParamArray Values() As Object) As Object
            Dim Row As New Dictionary(Of String, Object)
            For Index As Integer = 0 To Values.Length - 1
                Row(GFields.Fields(Index).Name) = Values(Index)
            Next
            Rows.Add(Row)
            Return Rows.Count - 1
        End Function

        Public Sub MoveFirst()
            Bookmark = 0
        End Sub

        Public Sub Edit()
            EditedRow = New Dictionary(Of String, Object)(Rows(CInt(Bookmark)))
        End Sub

        Public Sub Update()
            Rows(CInt(Bookmark)) = EditedRow
            EditedRow = Nothing
        End Sub

        Friend Function ReadValue(ByVal Name As String) As Object
            Dim Value As Object = Nothing
            If EditedRow IsNot Nothing Then EditedRow.TryGetValue(Name, Value) Else Rows(CInt(Bookmark)).TryGetValue(Name, Value)
            Return If(Value, DBNull.Value)
        End Function

        Friend Sub WriteValue(ByVal Name As String, ByVal Value As Object)
            If EditedRow Is Nothing Then Throw New InvalidOperationException("Edit was not called.")
            EditedRow(Name) = Value
        End Sub

        Public Function GetExtension(ByVal Name As String) As Object
            If Name <> "ExtendedPropertySet" Then Throw New ArgumentException(Name)
            Return New ExtendedPropertySet With {.Values = ExtendedProperties}
        End Function
    End Class

    Public Class ExtendedPropertySet
        Friend Values As Dictionary(Of String, Object)

        Public Function GetValue(ByVal Name As String) As Object
            Return Values(Name)
        End Function
    End Class

    ''' <summary>An item of the host's select set, as the host hands it to ObleRa.</summary>
    Public Class SelectSetItem
        ''' <summary>"GeometryObject", "RecordObject" or "RecordsetObject".</summary>
        Public Property Type As String = "GeometryObject"
        Public Property Recordset As GRecordset
        Public Property Bookmark As Object = 0
        Public Property GeometryFieldName As String = ""
    End Class

End Namespace
