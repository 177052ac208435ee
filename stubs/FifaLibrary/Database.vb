' Stand-in for the FifaLibrary database classes (a game database and its meta XML), which can't be had here.
Imports System.Data
Imports System.IO

Namespace FifaLibrary

    Public Enum FifaPlatform
        PC
        Xbox360
    End Enum

    Public Class DbFile
        Public Sub New(dbFileName As String, xmlFileName As String)
            Throw New NotImplementedException()
        End Sub
        Public ReadOnly Property Table As New List(Of FifaLibrary.Table)
        Public Function GetTable(name As String) As FifaLibrary.Table
            Throw New NotImplementedException()
        End Function
        Public Function GetTableIndex(name As String) As Integer
            Throw New NotImplementedException()
        End Function
        Public Function ConvertToDataSet() As DataSet
            Throw New NotImplementedException()
        End Function
        Public Sub SaveDb()
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class Table
        Public Function ConvertToDataTable() As DataTable
            Throw New NotImplementedException()
        End Function
        Public Sub ConvertFromDataTable(dataTable As DataTable)
            Throw New NotImplementedException()
        End Sub
    End Class

    Public Class DbReader
        Inherits BinaryReader
        Public Sub New(input As Stream, platform As FifaPlatform)
            MyBase.New(input)
        End Sub
    End Class

    ' Only declared by the library's callers; they hold nothing.
    Public Class Stadium
    End Class

    Public Class FifaEnvironment
    End Class

    Public Class FifaFat
    End Class

End Namespace
