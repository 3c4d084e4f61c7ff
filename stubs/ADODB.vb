' Stand-in for ADODB (Microsoft ActiveX Data Objects, COM; not available): the connection mHdlADO
' through which every update step talks to the database, and the recordsets it returns. The work
' is handed to Npgsql (PostgreSQL). Statements run without a transaction (autocommit). A failed
' statement raises the Npgsql error, which the callers' On Error handlers catch. All rows of a
' query are read into memory before Execute returns, since steps run other statements while they
' walk a recordset. Field names match without regard to case; a NULL reads as DBNull.
Imports Npgsql

Namespace ADODB

    Public Enum CommandTypeEnum
        adCmdUnspecified = -1
    End Enum

    ' Pack1.SvcPack609-612 opens with cursor type 1 and lock type 3.
    Public Enum CursorTypeEnum
        adOpenKeyset = 1
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    ' Only imported by name (Pack1.SvcPack664-667); an Enum needs one member.
    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Enum DataTypeEnum
        adVarChar = 200
    End Enum

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    ''' <summary>
    ''' Does the work of a connection. Callers declare Connection and create it with New Connection;
    ''' Pack2.SvcPack790-791_809 assigns that object to a ConnectionClass variable, so Connection derives from this
    ''' class and every connection a caller holds is a ConnectionClass.
    ''' </summary>
    Public Class ConnectionClass

        Friend mConexao As NpgsqlConnection

        Public Property ConnectionString As String = ""
        ' Seconds for each statement; 0 means no limit.
        Public Property CommandTimeout As Integer = 30

        Public Sub Open(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
            mConexao = New NpgsqlConnection(ConnectionString)
            mConexao.Open()
        End Sub

        ''' <summary>
        ''' Runs CommandText (one or more statements) and returns the rows of its first result that
        ''' has columns; a statement without rows gives a recordset with no fields, at EOF. Options
        ''' (0 or -1 in the callers) changes nothing.
        ''' </summary>
        Public Function Execute(ByVal CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional ByVal Options As Integer = -1) As Recordset
            Execute = New Recordset
            RecordsAffected = Execute.Carrega(Me, CommandText)
        End Function

        ''' <summary>
        ''' The value of the named key in the connection string, "" when it has none (fGetDBQ reads
        ''' "Extended Properties").
        ''' </summary>
        Public ReadOnly Property Properties(ByVal Index As String) As [Property]
            Get
                Dim oCS As New System.Data.Common.DbConnectionStringBuilder
                Dim vValor As Object = Nothing
                oCS.ConnectionString = ConnectionString
                If Not oCS.TryGetValue(Index, vValor) Then vValor = ""
                Return New [Property](vValor)
            End Get
        End Property
    End Class

    Public Class Connection
        Inherits ConnectionClass
    End Class

    Public Class [Property]
        Public ReadOnly Property Value As Object

        Friend Sub New(ByVal pValor As Object)
            Value = pValor
        End Sub
    End Class

    Public Class Recordset

        Friend mNomes() As String = {}
        Friend mTipos() As String = {}
        Friend mLinhas As New List(Of Object())
        Friend mPos As Integer

        ''' <summary>
        ''' Runs pSql on the connection, keeps the names, types and rows of the first result that
        ''' has columns, and returns the number of rows the statements changed.
        ''' </summary>
        Friend Function Carrega(ByVal pConexao As ConnectionClass, ByVal pSql As String) As Integer
            Using oCmd As New NpgsqlCommand(pSql, pConexao.mConexao)
                oCmd.CommandTimeout = pConexao.CommandTimeout
                Using oRdr As NpgsqlDataReader = oCmd.ExecuteReader()
                    Do
                        If mNomes.Length = 0 AndAlso oRdr.FieldCount > 0 Then
                            ReDim mNomes(oRdr.FieldCount - 1)
                            ReDim mTipos(oRdr.FieldCount - 1)
                            For i As Integer = 0 To oRdr.FieldCount - 1
                                mNomes(i) = oRdr.GetName(i)
                                mTipos(i) = oRdr.GetDataTypeName(i)
                            Next
                            While oRdr.Read()
                                Dim vLinha(oRdr.FieldCount - 1) As Object
                                oRdr.GetValues(vLinha)
                                mLinhas.Add(vLinha)
                            End While
                        End If
                    Loop While oRdr.NextResult()
                    Carrega = oRdr.RecordsAffected
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Runs Source on ActiveConnection like Execute. The cursor and lock types change nothing:
        ''' the rows are always all in memory, so RecordCount is always known.
        ''' </summary>
        Public Sub Open(ByVal Source As String, ByVal ActiveConnection As ConnectionClass, ByVal CursorType As CursorTypeEnum, ByVal LockType As LockTypeEnum)
            Carrega(ActiveConnection, Source)
        End Sub

        ''' <summary>
        ''' Open while it holds the result of a query (a statement without rows gives a closed one)
        ''' and until Close.
        ''' </summary>
        Public ReadOnly Property State As ObjectStateEnum
            Get
                If mNomes.Length = 0 Then Return ObjectStateEnum.adStateClosed
                Return ObjectStateEnum.adStateOpen
            End Get
        End Property

        ''' <summary>
        ''' Lets the rows go; closing a recordset that is not open raises an error, as in ADO.
        ''' </summary>
        Public Sub Close()
            If State = ObjectStateEnum.adStateClosed Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            mNomes = {}
            mTipos = {}
            mLinhas.Clear()
            mPos = 0
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return mPos >= mLinhas.Count
            End Get
        End Property

        Public Sub MoveNext()
            mPos += 1
        End Sub

        Public ReadOnly Property RecordCount As Integer
            Get
                Return mLinhas.Count
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        ''' <summary>
        ''' The value of the named field in the current row; this serves the bang form oRst!name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As String) As Object
            Get
                Return Fields(Index).Value
            End Get
        End Property
    End Class

    Public Class Fields

        Private mRst As Recordset

        Friend Sub New(ByVal pRst As Recordset)
            mRst = pRst
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mRst.mNomes.Length
            End Get
        End Property

        ''' <summary>
        ''' A field by its position (from 0) or by its name, matched without regard to case because
        ''' PostgreSQL folds unquoted names to lower case. An unknown name raises an error.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For i As Integer = 0 To mRst.mNomes.Length - 1
                        If String.Equals(mRst.mNomes(i), Index, StringComparison.OrdinalIgnoreCase) Then Return New Field(mRst, i)
                    Next
                    Throw New IndexOutOfRangeException("Field not found: " & Index)
                End If
                Return New Field(mRst, CInt(Index))
            End Get
        End Property
    End Class

    Public Class Field

        Private mRst As Recordset
        Private mOrdem As Integer

        Friend Sub New(ByVal pRst As Recordset, ByVal pOrdem As Integer)
            mRst = pRst
            mOrdem = pOrdem
        End Sub

        ''' <summary>
        ''' The field in the current row; reading it at EOF raises an error.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                If mRst.EOF Then Throw New InvalidOperationException("No current record (EOF).")
                Return mRst.mLinhas(mRst.mPos)(mOrdem)
            End Get
        End Property

        ''' <summary>
        ''' Known also when there are no rows. The callers only ask whether a column is adVarChar
        ''' (fgetTypeColuna); any other PostgreSQL type reports 0.
        ''' </summary>
        Public ReadOnly Property [Type] As DataTypeEnum
            Get
                If mRst.mTipos(mOrdem).StartsWith("character varying") Then Return DataTypeEnum.adVarChar
                Return 0
            End Get
        End Property
    End Class

End Namespace
