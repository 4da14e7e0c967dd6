' Runs SQL text against a database file through OLE DB and keeps the result in a DataSet that
' callers read after the call. The constructor builds the connection string from the file path,
' then opens and closes the connection once, so an unreachable file fails at construction rather
' than at the first query. EjecutarQuery opens the connection, fills a fresh DataSet through a new
' adapter, replaces DBNull in its first table and closes the connection in a Finally block, so the
' connection is closed again when the call returns.
Imports System.Data.OleDb

Public Class clsAccess

    Private c_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return Me.c_ConnectionString
        End Get
        Set(ByVal Value As String)
            Me.c_ConnectionString = Value
        End Set
    End Property

    Private c_Connection As OleDbConnection
    Public Property Connection() As OleDbConnection
        Get
            Return Me.c_Connection
        End Get
        Set(ByVal Value As OleDbConnection)
            Me.c_Connection = Value
        End Set
    End Property

    Private c_da As OleDbDataAdapter
    Public Property DataAdapter() As OleDbDataAdapter
        Get
            Return Me.c_da
        End Get
        Set(ByVal Value As OleDbDataAdapter)
            Me.c_da = Value
        End Set
    End Property

    Private c_ds As DataSet
    Public Property DataSet() As DataSet
        Get
            Return Me.c_ds
        End Get
        Set(ByVal Value As DataSet)
            Me.c_ds = Value
        End Set
    End Property

    ''' <summary>
    ''' NombreBase is appended unchanged after "Data Source=", so it must be a path the provider can
    ''' open; the Catch only rethrows, so any Open failure reaches the caller.
    ''' </summary>
    Public Sub New(ByVal NombreBase As String)

        Me.Connection = New System.Data.OleDb.OleDbConnection()
        Me.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & NombreBase
        Me.Connection.ConnectionString = Me.ConnectionString

        Try
            Me.AbrirConexion()
            Me.CerrarConexion()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Sub AbrirConexion()
        Me.Connection.Open()
    End Sub

    Public Sub CerrarConexion()
        Me.Connection.Close()
    End Sub

    ''' <summary>
    ''' Each call replaces DataAdapter and DataSet, so a DataSet taken from an earlier call is no
    ''' longer the one the property holds. The connection must be closed on entry, because Open on
    ''' an already open connection throws.
    ''' </summary>
    Public Sub EjecutarQuery(ByVal Query As String)

        Me.AbrirConexion()
        Try
            Me.DataAdapter = New OleDb.OleDbDataAdapter(Query, Me.Connection)
            Me.DataSet = New System.Data.DataSet()
            Me.DataAdapter.Fill(Me.DataSet)
            Call Me.SacarNulosDataSet(Me.DataSet)
        Finally
            Me.CerrarConexion()
        End Try

    End Sub

    ''' <summary>
    ''' Only Tables(0) is processed. Other result sets keep their DBNull values. Columns typed
    ''' System.String get "", numeric and Boolean ones get 0, and dates and the rest keep DBNull.
    ''' </summary>
    Private Sub SacarNulosDataSet(ByRef DataSet1 As System.Data.DataSet)

        Dim fila As DataRow
        Dim columna As DataColumn

        If DataSet1.Tables.Count > 0 Then
            For Each fila In DataSet1.Tables(0).Rows
                For Each columna In DataSet1.Tables(0).Columns
                    If IsDBNull(fila(columna)) Then
                        If columna.DataType.ToString = "System.String" Then
                            fila(columna) = ""
                        ElseIf columna.DataType.IsPrimitive OrElse columna.DataType Is GetType(Decimal) Then
                            fila(columna) = 0
                        End If
                    End If
                Next
            Next
        End If

    End Sub

End Class
