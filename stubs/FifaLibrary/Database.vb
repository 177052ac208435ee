' Stand-in for the FifaLibrary database classes (a game database and its meta XML), which can't be had here.
' The meta XML names each table and each field with its type (int, float or string):
'   <database><table name="teams"><field name="teamid" type="int" />...</table>...</database>
' The stand-in's .db: the bytes "D", "B", 0, 8, a platform byte (1 for Xbox 360, 0 for PC) and three zero
' bytes; then the number of tables and, for each table, its name, its number of rows and the rows, each
' field in meta order (Int32, Single or a length-prefixed UTF-8 string). Numbers are little-endian on PC
' and big-endian on Xbox 360.
Imports System.Data
Imports System.IO
Imports System.Globalization

Namespace FifaLibrary

    Public Enum FifaPlatform
        PC
        Xbox360
    End Enum

    Public Class DbFile
        Private ReadOnly _fileName As String
        Private ReadOnly _platform As FifaPlatform

        Public Sub New(dbFileName As String, xmlFileName As String)
            _fileName = dbFileName
            Dim meta As New Xml.XmlDocument()
            meta.Load(xmlFileName)
            For Each t As Xml.XmlElement In meta.SelectNodes("/database/table")
                Dim tbl As New FifaLibrary.Table With {.Name = t.GetAttribute("name")}
                For Each f As Xml.XmlElement In t.SelectNodes("field")
                    tbl.FieldNames.Add(f.GetAttribute("name"))
                    tbl.FieldTypes.Add(If(f.GetAttribute("type") = "int", GetType(Integer), If(f.GetAttribute("type") = "float", GetType(Single), GetType(String))))
                Next
                Table.Add(tbl)
            Next
            Using stream As New FileStream(dbFileName, FileMode.Open, FileAccess.Read)
                Dim header(7) As Byte
                stream.Read(header, 0, 8)
                If header(0) <> &H44 OrElse header(1) <> &H42 OrElse header(2) <> 0 OrElse header(3) <> 8 Then
                    Throw New InvalidDataException(dbFileName & " is not a database")
                End If
                _platform = If(header(4) = 1, FifaPlatform.Xbox360, FifaPlatform.PC)
                Using reader As New DbReader(stream, _platform)
                    For i As Integer = 1 To reader.ReadInt32()
                        Dim tbl As FifaLibrary.Table = GetTable(reader.ReadString())
                        For r As Integer = 1 To reader.ReadInt32()
                            Dim record(tbl.FieldNames.Count - 1) As Object
                            For f As Integer = 0 To record.Length - 1
                                If tbl.FieldTypes(f) Is GetType(Integer) Then
                                    record(f) = reader.ReadInt32()
                                ElseIf tbl.FieldTypes(f) Is GetType(Single) Then
                                    record(f) = reader.ReadSingle()
                                Else
                                    record(f) = reader.ReadString()
                                End If
                            Next
                            tbl.Records.Add(record)
                        Next
                    Next
                End Using
            End Using
        End Sub

        Public ReadOnly Property Table As New List(Of FifaLibrary.Table)

        ''' <summary>The table with that name, in any case; Nothing when there is none.</summary>
        Public Function GetTable(name As String) As FifaLibrary.Table
            Dim index As Integer = GetTableIndex(name)
            Return If(index < 0, Nothing, Table(index))
        End Function

        Public Function GetTableIndex(name As String) As Integer
            Return Table.FindIndex(Function(t) String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function ConvertToDataSet() As DataSet
            Dim ds As New DataSet()
            For Each tbl As FifaLibrary.Table In Table
                ds.Tables.Add(tbl.ConvertToDataTable())
            Next
            Return ds
        End Function

        ''' <summary>Writes the database back to the .db it was read from, in the same platform layout.</summary>
        Public Sub SaveDb()
            Using w As New BinaryWriter(New FileStream(_fileName, FileMode.Create, FileAccess.Write))
                w.Write(New Byte() {&H44, &H42, 0, 8, If(_platform = FifaPlatform.Xbox360, 1, 0), 0, 0, 0})
                WriteNumber(w, BitConverter.GetBytes(Table.Count))
                For Each tbl As FifaLibrary.Table In Table
                    w.Write(tbl.Name)
                    WriteNumber(w, BitConverter.GetBytes(tbl.Records.Count))
                    For Each record As Object() In tbl.Records
                        For f As Integer = 0 To record.Length - 1
                            If tbl.FieldTypes(f) Is GetType(Integer) Then
                                WriteNumber(w, BitConverter.GetBytes(CInt(record(f))))
                            ElseIf tbl.FieldTypes(f) Is GetType(Single) Then
                                WriteNumber(w, BitConverter.GetBytes(CSng(record(f))))
                            Else
                                w.Write(CStr(record(f)))
                            End If
                        Next
                    Next
                Next
            End Using
        End Sub

        Private Sub WriteNumber(w As BinaryWriter, bytes As Byte())
            If _platform = FifaPlatform.Xbox360 Then Array.Reverse(bytes)
            w.Write(bytes)
        End Sub
    End Class

    Public Class Table
        Friend Property Name As String
        Friend ReadOnly FieldNames As New List(Of String)
        Friend ReadOnly FieldTypes As New List(Of Type)
        Friend Records As New List(Of Object())

        ''' <summary>A fresh copy: a DataTable named as the table, one typed column per field, rows accepted.</summary>
        Public Function ConvertToDataTable() As DataTable
            Dim dt As New DataTable(Name)
            For f As Integer = 0 To FieldNames.Count - 1
                dt.Columns.Add(FieldNames(f), FieldTypes(f))
            Next
            For Each record As Object() In Records
                dt.Rows.Add(record)
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>Replaces the rows with the DataTable's rows that are not deleted, in their order; a DBNull takes the field's default.</summary>
        Public Sub ConvertFromDataTable(dataTable As DataTable)
            Dim newRecords As New List(Of Object())
            For Each row As DataRow In dataTable.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                Dim record(FieldNames.Count - 1) As Object
                For f As Integer = 0 To record.Length - 1
                    Dim value As Object = row(FieldNames(f))
                    If IsDBNull(value) Then value = If(FieldTypes(f) Is GetType(String), "", 0)
                    record(f) = Convert.ChangeType(value, FieldTypes(f), CultureInfo.InvariantCulture)
                Next
                newRecords.Add(record)
            Next
            Records = newRecords
        End Sub
    End Class

    ''' <summary>A BinaryReader whose Int32, UInt32 and Single reads follow the platform's byte order.</summary>
    Public Class DbReader
        Inherits BinaryReader
        Private ReadOnly _platform As FifaPlatform

        Public Sub New(input As Stream, platform As FifaPlatform)
            MyBase.New(input)
            _platform = platform
        End Sub

        Private Function ReadOrdered(count As Integer) As Byte()
            Dim bytes As Byte() = ReadBytes(count)
            If bytes.Length < count Then Throw New EndOfStreamException()
            If _platform = FifaPlatform.Xbox360 Then Array.Reverse(bytes)
            Return bytes
        End Function

        Public Overrides Function ReadInt32() As Integer
            Return BitConverter.ToInt32(ReadOrdered(4), 0)
        End Function

        Public Overrides Function ReadUInt32() As UInteger
            Return BitConverter.ToUInt32(ReadOrdered(4), 0)
        End Function

        Public Overrides Function ReadSingle() As Single
            Return BitConverter.ToSingle(ReadOrdered(4), 0)
        End Function
    End Class

    ' Only declared by the library's callers; they hold nothing.
    Public Class Stadium
    End Class

    Public Class FifaEnvironment
    End Class

    Public Class FifaFat
    End Class

End Namespace
