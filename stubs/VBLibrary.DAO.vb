' Stand-in for the DAO part of the VB6 compatibility library VBLibrary (DBEngine6, DAODatabase,
' DAOTableDefs, dbText, dbMemo), which reaches the Access database engine. That engine is not here:
' this is a plain stand-in that lets the Access code run. OpenDatabase opens no file, and a table
' definition holds no fields, so sSetPermiteStrNula finds no text or memo field to change.
Option Strict Off
Option Explicit On

Namespace VBLibrary

    ' DAO field type codes.
    Public Module DAOConstants
        Public Const dbText As Short = 10
        Public Const dbMemo As Short = 12
    End Module

    Public NotInheritable Class DBEngine6
        Public Shared Function OpenDatabase(ByVal Name As String, ByVal Exclusive As Boolean, ByVal [ReadOnly] As Boolean, ByVal Connect As String) As DAODatabase
            Return New DAODatabase()
        End Function
    End Class

    Public Class DAODatabase
        Public ReadOnly Property TableDefs As New DAOTableDefs()
    End Class

    Public Class DAOTableDefs
        Public Function Item(ByVal Name As String) As DAOTableDef
            Return New DAOTableDef()
        End Function
    End Class

    Public Class DAOTableDef
        Public ReadOnly Property Fields As New DAOFields()
    End Class

    Public Class DAOFields
        Private ReadOnly mFields As New List(Of DAOField)

        Public ReadOnly Property Count As Integer
            Get
                Return mFields.Count
            End Get
        End Property

        Public Function Item(ByVal Index As Integer) As DAOField
            Return mFields(Index)
        End Function
    End Class

    Public Class DAOField
        Public Property Type As Short
        Public Property AllowZeroLength As Boolean
    End Class

End Namespace
