' Wraps one SqlConnection to run SQL text or stored procedures and keeps the last result as a
' DataSet. It also keeps the last stored-procedure command, so output parameter values can be read
' after the call. Each constructor builds or takes a connection string and opens and closes the
' connection once, so connection failures surface immediately. Parameters are queued in Parametros
' as BaseDatos.clsParametro through AgregarParametro, ModificarParametro and EliminarParametro,
' and the one-argument LlamarStoredProcedure sends them; the four-argument overload takes its own
' collections instead. Every execution opens the connection, fills a new DataSet, replaces DBNull
' in the first table and closes the connection in Finally, while Command and DataSet remain until
' the next call.
Imports System.Data.SqlClient

Public Class clsSQL

#Region "Propiedades"

#Region "Propiedades generales"

    Private c_ConnectionString As String
    Public Property ConnectionString() As String
        Get
            Return Me.c_ConnectionString
        End Get
        Set(ByVal Value As String)
            Me.c_ConnectionString = Value
        End Set
    End Property

    Private c_Connection As SqlClient.SqlConnection
    Public Property Connection() As SqlClient.SqlConnection
        Get
            Return Me.c_Connection
        End Get
        Set(ByVal Value As SqlClient.SqlConnection)
            Me.c_Connection = Value
        End Set
    End Property

    Private c_da As SqlClient.SqlDataAdapter
    Public Property DataAdapter() As SqlClient.SqlDataAdapter
        Get
            Return Me.c_da
        End Get
        Set(ByVal Value As SqlClient.SqlDataAdapter)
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

    Private c_Command As SqlClient.SqlCommand
    Public Property Command() As SqlClient.SqlCommand
        Get
            Return Me.c_Command
        End Get
        Set(ByVal Value As SqlClient.SqlCommand)
            Me.c_Command = Value
        End Set
    End Property

#End Region

#Region "Propiedades para SP"

    ''' <summary>
    ''' A 1-based VB Collection of clsParametro objects. It is not cleared after a call, so the
    ''' parameters queued for one stored procedure are sent again on the next call unless
    ''' InicializarParametros runs first.
    ''' </summary>
    Private c_Parametros As Collection
    Public Property Parametros() As Collection
        Get
            Return Me.c_Parametros
        End Get
        Set(ByVal Value As Collection)
            Me.c_Parametros = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the last object built by AgregarParametro. The same reference sits in Parametros, so
    ''' changing it afterwards also changes the queued parameter.
    ''' </summary>
    Private c_Parametro As BaseDatos.clsParametro
    Public Property Parametro() As BaseDatos.clsParametro
        Get
            Return Me.c_Parametro
        End Get
        Set(ByVal Value As BaseDatos.clsParametro)
            Me.c_Parametro = Value
        End Set
    End Property

#End Region

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Server and database names are inserted into the string unchanged and Windows integrated
    ''' security is used. Any failure from the test open and close is rethrown to the caller.
    ''' </summary>
    Public Sub New(ByVal DataSource As String, ByVal NombreBase As String)

        Me.Connection = New System.Data.SqlClient.SqlConnection()
        Me.ConnectionString = "Data Source=" & DataSource & ";Initial Catalog=" & NombreBase & ";Integrated Security=True"
        Me.Connection.ConnectionString = Me.ConnectionString

        Try
            Me.AbrirConexion()
            Me.CerrarConexion()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' SqlConnectionStringBuilder stores each part under its own key, so a semicolon inside a name
    ''' or password stays part of that value instead of starting a new key.
    ''' </summary>
    Public Sub New(ByVal DataSource As String, ByVal NombreBase As String, ByVal Usuario As String, ByVal Contraseña As String)

        Me.Connection = New System.Data.SqlClient.SqlConnection()
        Me.ConnectionString = New SqlConnectionStringBuilder With {.DataSource = DataSource, .InitialCatalog = NombreBase, .UserID = Usuario, .Password = Contraseña}.ConnectionString
        Me.Connection.ConnectionString = Me.ConnectionString

        Try
            Me.AbrirConexion()
            Me.CerrarConexion()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' The string is used as given. A malformed string fails when assigned to the connection,
    ''' before the test open inside the Try.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)

        Me.Connection = New System.Data.SqlClient.SqlConnection()
        Me.ConnectionString = ConnectionString
        Me.Connection.ConnectionString = Me.ConnectionString

        Try
            Me.AbrirConexion()
            Me.CerrarConexion()
        Catch ex As Exception
            Throw
        End Try

    End Sub

#End Region

#Region "Métodos"

    Public Sub AbrirConexion()
        Me.Connection.Open()
    End Sub

    Public Sub CerrarConexion()
        Me.Connection.Close()
    End Sub

    ''' <summary>
    ''' Query is sent as plain text with no parameters. SqlConnection.Open throws if the connection
    ''' is already open, so a caller must not have opened it with AbrirConexion beforehand.
    ''' </summary>
    Public Sub EjecutarQuery(ByVal Query As String)

        Me.AbrirConexion()
        Try
            Me.DataAdapter = New SqlClient.SqlDataAdapter(Query, Me.Connection)
            Me.DataSet = New System.Data.DataSet()
            Me.DataAdapter.Fill(Me.DataSet)
            Call Me.SacarNulosDataSet(Me.DataSet)
        Finally
            Me.CerrarConexion()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the collection rather than clearing it, so a reference obtained earlier through
    ''' Parametros keeps its old entries.
    ''' </summary>
    Public Sub InicializarParametros()
        Me.Parametros = New Collection()
    End Sub

    ''' <summary>
    ''' Creates the collection on first use, so InicializarParametros is needed only to discard
    ''' parameters queued earlier.
    ''' </summary>
    Public Sub AgregarParametro(ByVal Nombre As String, ByVal Valor As Object, ByVal Tipo As SqlDbType, ByVal Direccion As ParameterDirection)

        If Me.Parametros Is Nothing Then
            Me.Parametros = New Collection()
        End If
        Me.Parametro = New BaseDatos.clsParametro()
        Me.Parametro.Nombre = Nombre
        Me.Parametro.Valor = Valor
        Me.Parametro.Tipo = Tipo
        Me.Parametro.Direccion = Direccion
        Me.Parametros.Add(Parametro)

    End Sub

    ''' <summary>
    ''' Same as the overload above except that Tipo is not assigned and keeps its default value.
    ''' </summary>
    Public Sub AgregarParametro(ByVal Nombre As String, ByVal Valor As Object, ByVal Direccion As ParameterDirection)

        If Me.Parametros Is Nothing Then
            Me.Parametros = New Collection()
        End If
        Me.Parametro = New BaseDatos.clsParametro()
        Me.Parametro.Nombre = Nombre
        Me.Parametro.Valor = Valor
        Me.Parametro.Direccion = Direccion
        Me.Parametros.Add(Parametro)

    End Sub

    ''' <summary>
    ''' Parametros must already exist, since For Each over Nothing throws. PosicionParametro tracks
    ''' the 1-based index of p and advances only past kept entries, so after a removal the same
    ''' index points at the following entry.
    ''' </summary>
    Public Sub EliminarParametro(ByVal Nombre As String)

        Dim PosicionParametro As Integer = 1

        For Each p As BaseDatos.clsParametro In Me.Parametros
            If p.Nombre = Nombre Then
                Me.Parametros.Remove(PosicionParametro)
            Else
                PosicionParametro += 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Changes in place each entry whose Nombre matches. An unknown name changes nothing and adds
    ''' nothing, and a Nothing collection throws.
    ''' </summary>
    Public Sub ModificarParametro(ByVal Nombre As String, ByVal NuevoValor As Object, ByVal NuevoTipo As SqlDbType, ByVal NuevaDireccion As ParameterDirection)

        For Each p As BaseDatos.clsParametro In Me.Parametros
            If p.Nombre = Nombre Then
                p.Valor = NuevoValor
                p.Tipo = NuevoTipo
                p.Direccion = NuevaDireccion
            End If
        Next

    End Sub

    ''' <summary>
    ''' AddWithValue infers each SQL type from the .NET type of Valor, and Direction is then set by
    ''' looking the parameter up by name. Output values stay on Me.Command after the call, where the
    ''' ObtenerValorParametroOut functions read them.
    ''' </summary>
    Public Sub LlamarStoredProcedure(ByVal NombreStoredProcedure As String)

        Me.AbrirConexion()
        Try
            Me.Command = New SqlClient.SqlCommand(NombreStoredProcedure, Me.Connection)
            Me.Command.CommandType = Data.CommandType.StoredProcedure

            If Me.Parametros Is Nothing Then
                Me.Parametros = New Collection()
            End If

            For Each p As BaseDatos.clsParametro In Me.Parametros
                Me.Command.Parameters.AddWithValue(p.Nombre, p.Valor)
                Me.Command.Parameters(p.Nombre).Direction = p.Direccion
            Next

            ' The adapter wraps Me.Command, so the procedure runs inside Fill. A procedure that
            ' returns no result set leaves the DataSet with no tables, and SacarNulosDataSet then
            ' changes nothing.
            Me.DataAdapter = New SqlClient.SqlDataAdapter(Me.Command)
            Me.DataSet = New System.Data.DataSet()
            Me.DataAdapter.Fill(Me.DataSet)
            Call Me.SacarNulosDataSet(Me.DataSet)
        Finally
            Me.CerrarConexion()
        End Try

    End Sub

    ''' <summary>
    ''' The three collections are parallel and read from 1 to NombresParametros.Count. Every
    ''' parameter is NVarChar. Nothing or "" is sent as DBNull. The direction is Output, with room
    ''' for a value of any length, only for "OUT"; any other entry is Input. Me.Parametros is
    ''' ignored.
    ''' </summary>
    Public Sub LlamarStoredProcedure(ByVal NombreStoredProcedure As String, ByVal NombresParametros As Collection, ByVal ValoresParametros As Collection, ByVal TiposParametros As Collection)

        Me.AbrirConexion()
        Try
            Me.Command = New SqlClient.SqlCommand(NombreStoredProcedure, Me.Connection)
            Me.Command.CommandType = Data.CommandType.StoredProcedure

            ' Collection indexes start at 1. ValoresParametros and TiposParametros need at least
            ' NombresParametros.Count items, or indexing them throws.
            For i As Integer = 1 To NombresParametros.Count

                ' CStr turns Nothing into "", so both Nothing and "" become DBNull. For example,
                ' "" is sent as DBNull while "0" is sent as "0". IIf evaluates both branches
                ' before choosing one.
                Me.Command.Parameters.Add(NombresParametros(i), SqlDbType.NVarChar).value = IIf(String.IsNullOrEmpty(CStr(ValoresParametros(i))), DBNull.Value, ValoresParametros(i))

                If TiposParametros(i) = "IN" Then
                    Me.Command.Parameters.Item(NombresParametros(i)).Direction = ParameterDirection.Input
                ElseIf TiposParametros(i) = "OUT" Then
                    Me.Command.Parameters.Item(NombresParametros(i)).Direction = ParameterDirection.Output
                    ' A Size of -1 declares an NVarChar(max) parameter, so a long output string
                    ' comes back without truncation.
                    Me.Command.Parameters.Item(NombresParametros(i)).Size = -1
                Else
                    Me.Command.Parameters.Item(NombresParametros(i)).Direction = ParameterDirection.Input
                End If

            Next

            Me.DataAdapter = New SqlClient.SqlDataAdapter(Me.Command)
            Me.DataSet = New System.Data.DataSet()
            Me.DataAdapter.Fill(Me.DataSet)
            Call Me.SacarNulosDataSet(Me.DataSet)
        Finally
            Me.CerrarConexion()
        End Try

    End Sub

    ''' <summary>
    ''' DirectCast succeeds only when Value is a boxed Integer. DBNull is first mapped to "", and
    ''' casting a String to Integer throws. DBNull, any other type, an unknown name or a Nothing
    ''' Command therefore all end in the Catch and return 0; a stored 7 returns 7.
    ''' </summary>
    Public Function ObtenerValorParametroOutInteger(ByVal NombreParametro As String) As Object

        Try
            Return DirectCast(IIf(IsDBNull(Me.Command.Parameters(NombreParametro).Value), "", Me.Command.Parameters(NombreParametro).Value), Integer)
        Catch ex As Exception
        End Try

        Return 0

    End Function

    ''' <summary>
    ''' A String value is returned as it is and DBNull becomes "". A value of any other type, an
    ''' unknown name or a Nothing Command throws at the cast, so the function returns "".
    ''' </summary>
    Public Function ObtenerValorParametroOutString(ByVal NombreParametro As String) As Object

        Try
            Return DirectCast(IIf(IsDBNull(Me.Command.Parameters(NombreParametro).Value), "", Me.Command.Parameters(NombreParametro).Value), String)
        Catch ex As Exception
        End Try

        Return ""

    End Function

    ''' <summary>
    ''' An empty string, or Nothing, which VB compares equal to "", becomes DBNull.Value. Any other
    ''' text goes through CInt, so "12" gives 12 and non-numeric text throws.
    ''' </summary>
    Public Function ChequearCadenaVacia(ByVal Valor As String) As Object
        If Valor = "" Then
            Return DBNull.Value
        Else
            Return CInt(Valor)
        End If
    End Function

    ''' <summary>
    ''' Does for a single value what SacarNulosDataSet does for a table: DBNull becomes "", and
    ''' anything else, including Nothing, is returned unchanged.
    ''' </summary>
    Public Function ChequearNull(ByVal Valor As Object) As Object
        If IsDBNull(Valor) Then
            Return ""
        Else
            Return Valor
        End If
    End Function

    ''' <summary>
    ''' Sets the database to simple recovery and then writes a full backup in one batch. Path is a
    ''' path on the server. For example, the name a]b is sent as [a]]b] and the path x'y.bak as
    ''' 'x''y.bak'.
    ''' </summary>
    Public Sub HacerBackup(ByVal NombreBaseDeDatos As String, ByVal Path As String)

        Me.EjecutarQuery("ALTER database " & Me.NombreSeguro(NombreBaseDeDatos) & " SET RECOVERY SIMPLE " & "backup database " & Me.NombreSeguro(NombreBaseDeDatos) & " TO DISK = '" & Me.TextoSeguro(Path) & "'")

    End Sub

    ''' <summary>
    ''' Restores into the destination name and moves the logical files named after the origin, plus
    ''' its _log file. PathDestinoMdf is joined directly to the name, so it must end with a
    ''' separator: "D:\Data\" and "Copia" give "D:\Data\Copia.mdf" and "D:\Data\Copia_log.ldf".
    ''' </summary>
    Public Sub RestaurarBackup(ByVal NombreBaseDeDatosOrigen As String, ByVal NombreBaseDeDatosDestino As String, ByVal PathArchivoBackUp As String, ByVal PathDestinoMdf As String)

        Me.EjecutarQuery("RESTORE DATABASE " & Me.NombreSeguro(NombreBaseDeDatosDestino) & " FROM DISK = '" & Me.TextoSeguro(PathArchivoBackUp) & "' With MOVE '" & Me.TextoSeguro(NombreBaseDeDatosOrigen) & "' TO '" & Me.TextoSeguro(PathDestinoMdf) & Me.TextoSeguro(NombreBaseDeDatosDestino) & ".mdf', MOVE '" & Me.TextoSeguro(NombreBaseDeDatosOrigen) & "_log' TO '" & Me.TextoSeguro(PathDestinoMdf) & Me.TextoSeguro(NombreBaseDeDatosDestino) & "_log.ldf'")

    End Sub

    ''' <summary>
    ''' Doubles every "]" and wraps the result in brackets, so "a]b" becomes "[a]]b]" and is read as
    ''' a single identifier.
    ''' </summary>
    Private Function NombreSeguro(ByVal Nombre As String) As String
        Return "[" & Replace(Nombre, "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Doubles every single quote for use inside a quoted literal, so "it's" becomes "it''s".
    ''' </summary>
    Private Function TextoSeguro(ByVal Texto As String) As String
        Return Replace(Texto, "'", "''")
    End Function

    ''' <summary>
    ''' Only Tables(0) is processed. DateTime is not a primitive type, so a null date stays DBNull.
    ''' Boolean is primitive, so its 0 is stored as False.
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

#End Region

    ''' <summary>
    ''' Kept for callers that name it; clsSQL itself holds BaseDatos.clsParametro in Parametros.
    ''' </summary>
    Public Class clsParametro

        Private c_Nombre As String
        Private c_Valor As Object
        Private c_Tipo As SqlDbType
        Private c_Direccion As ParameterDirection

        Public Sub New()

        End Sub

        Public Property Nombre() As String
            Get
                Return Me.c_Nombre
            End Get
            Set(ByVal Value As String)
                Me.c_Nombre = Value
            End Set
        End Property

        Public Property Valor() As Object
            Get
                Return Me.c_Valor
            End Get
            Set(ByVal Value As Object)
                Me.c_Valor = Value
            End Set
        End Property

        Public Property Tipo() As SqlDbType
            Get
                Return Me.c_Tipo
            End Get
            Set(ByVal Value As SqlDbType)
                Me.c_Tipo = Value
            End Set
        End Property

        Public Property Direccion() As ParameterDirection
            Get
                Return Me.c_Direccion
            End Get
            Set(ByVal Value As ParameterDirection)
                Me.c_Direccion = Value
            End Set
        End Property

    End Class

End Class
