' Part of the SQL Server stand-in: one client connection, answering each TDS message in turn.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Data.Sqlite

''' <summary>
''' Serves one client connection: Atender reads each whole TDS message, answers it by its type into
''' a buffer, and sends that buffer, looping until reading or answering fails. Unlike SQL Server,
''' every batch and procedure body runs on SQLite against the catalog file picked at login. Lote and
''' Rpc open a fresh connection for each request, so temp tables and open transactions do not
''' outlive one request. All the writing methods share the writer w, and Token swaps in an inner
''' buffer while it builds a token body.
''' </summary>
Public Class Sesion
    ' SQL_Latin1_General_CP1_CI_AS
    Private Shared ReadOnly Intercalacion As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Const INTN As Byte = &H26, BITN As Byte = &H68, FLTN As Byte = &H6D
    Private Const NVARCHAR As Byte = &HE7, BIGVARCHR As Byte = &HA7, BIGVARBIN As Byte = &HA5
    Private Const DONE As Byte = &HFD, DONEPROC As Byte = &HFE, DONEINPROC As Byte = &HFF

    Private ReadOnly Cliente As TcpClient
    Private ReadOnly Flujo As NetworkStream
    Private ReadOnly Carpeta As String
    Private Archivo As String
    Private w As BinaryWriter

    Private Class Parametro
        Public Nombre As String
        Public Salida As Boolean
        Public Tipo As Byte
        Public Largo As Integer
        Public Valor As Object
    End Class

    Public Sub New(ByVal Cliente As TcpClient, ByVal Carpeta As String)
        Me.Cliente = Cliente
        Me.Flujo = Cliente.GetStream()
        Me.Carpeta = Carpeta
    End Sub

    Public Shared Function Abrir(ByVal Archivo As String) As SqliteConnection
        Dim Conexion As New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = Archivo, .Pooling = False}.ToString())
        Conexion.Open()
        Return Conexion
    End Function

    Public Sub Atender()
        Try
            Do
                Dim Tipo As Byte
                Dim Datos As Byte() = LeerMensaje(Tipo)
                Dim Respuesta As New MemoryStream
                w = New BinaryWriter(Respuesta)
                Select Case Tipo
                    Case &H12 : PreLogin()
                    Case &H10 : Login(Datos)
                    Case &H1 : Lote(Encoding.Unicode.GetString(Datos, BitConverter.ToInt32(Datos, 0), Datos.Length - BitConverter.ToInt32(Datos, 0)))
                    Case &H3 : Rpc(Datos)
                    ' An attention message is only acknowledged. Requests are answered one at a
                    ' time, so a running batch finishes before the cancel is read, whereas SQL
                    ' Server stops the batch.
                    Case &H6 : Fin(DONE, &H20, 0)
                End Select
                Enviar(Respuesta.ToArray())
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            Cliente.Close()
        End Try
    End Sub

    Private Function LeerMensaje(ByRef Tipo As Byte) As Byte()
        Dim Mensaje As New MemoryStream
        Dim Cabecera(7) As Byte
        Do
            Flujo.ReadExactly(Cabecera)
            Tipo = Cabecera(0)
            Dim Cuerpo(Cabecera(2) * 256 + Cabecera(3) - 9) As Byte
            Flujo.ReadExactly(Cuerpo)
            Mensaje.Write(Cuerpo, 0, Cuerpo.Length)
        Loop Until (Cabecera(1) And 1) = 1
        Return Mensaje.ToArray()
    End Function

    ''' <summary>
    ''' Sends a tabular response in packets of at most 4096 bytes, the size the login announces.
    ''' </summary>
    Private Sub Enviar(ByVal Datos As Byte())
        Dim Posicion As Integer = 0
        Dim Numero As Integer = 1
        Do
            Dim Largo As Integer = Math.Min(4088, Datos.Length - Posicion)
            Dim Estado As Byte = If(Posicion + Largo = Datos.Length, CByte(1), CByte(0))
            Flujo.Write(New Byte() {4, Estado, CByte((Largo + 8) >> 8), CByte((Largo + 8) And 255), 0, 0, CByte(Numero Mod 256), 0}, 0, 8)
            Flujo.Write(Datos, Posicion, Largo)
            Posicion += Largo
            Numero += 1
        Loop Until Posicion = Datos.Length
    End Sub

    Private Sub BVarChar(ByVal Texto As String)
        w.Write(CByte(Texto.Length))
        w.Write(Encoding.Unicode.GetBytes(Texto))
    End Sub

    ''' <summary>
    ''' Writes a token whose body follows its length in two bytes.
    ''' </summary>
    Private Sub Token(ByVal Codigo As Byte, ByVal Cuerpo As Action)
        Dim Exterior As BinaryWriter = w
        Dim Interior As New MemoryStream
        w = New BinaryWriter(Interior)
        Cuerpo()
        w = Exterior
        w.Write(Codigo)
        w.Write(CUShort(Interior.Length))
        w.Write(Interior.ToArray())
    End Sub

    Private Sub Fin(ByVal Codigo As Byte, ByVal Estado As UShort, ByVal Filas As Long)
        w.Write(Codigo)
        w.Write(Estado)
        w.Write(CUShort(0))
        w.Write(Filas)
    End Sub

    Private Sub Errores(ByVal Numero As Integer, ByVal Clase As Byte, ByVal Mensaje As String)
        Token(&HAA, Sub()
                        w.Write(Numero)
                        w.Write(CByte(1))
                        w.Write(Clase)
                        w.Write(CUShort(Mensaje.Length))
                        w.Write(Encoding.Unicode.GetBytes(Mensaje))
                        BVarChar("SqlServer")
                        BVarChar("")
                        w.Write(1)
                    End Sub)
    End Sub

    Private Sub PreLogin()
        ' VERSION 15.0, ENCRYPTION not supported, INSTOPT and MARS off.
        w.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF, 15, 0, 0, 0, 0, 0, 2, 0, 0})
    End Sub

    Private Sub Login(ByVal Datos As Byte())
        Dim Campo = Function(Posicion As Integer) Encoding.Unicode.GetString(Datos, BitConverter.ToUInt16(Datos, Posicion), 2 * BitConverter.ToUInt16(Datos, Posicion + 2))
        Dim Base As String = If(Campo(68) = "", "master", Campo(68))
        ' The password is never checked, so any SQL login name is accepted once the catalog file
        ' exists, unlike SQL Server. An empty catalog name means master, which exists here only if
        ' master.mdf is in the folder.
        Archivo = Path.Combine(Carpeta, Base & ".mdf")
        If (Datos(25) And &H80) <> 0 Then
            Errores(18452, 14, "Login failed. Windows authentication is not served here.")
            Fin(DONE, 2, 0)
        ElseIf Not File.Exists(Archivo) Then
            Errores(4060, 11, "Cannot open database """ & Base & """ requested by the login. The login failed.")
            Errores(18456, 14, "Login failed for user '" & Campo(40) & "'.")
            Fin(DONE, 2, 0)
        Else
            Token(&HE3, Sub()
                            w.Write(CByte(1))
                            BVarChar(Base)
                            BVarChar("master")
                        End Sub)
            Token(&HE3, Sub()
                            w.Write(New Byte() {7, 5})
                            w.Write(Intercalacion)
                            w.Write(CByte(0))
                        End Sub)
            Token(&HE3, Sub()
                            w.Write(CByte(4))
                            BVarChar("4096")
                            BVarChar("4096")
                        End Sub)
            Token(&HAD, Sub()
                            w.Write(New Byte() {1, &H74, 0, 0, 4})
                            BVarChar("SQLite")
                            w.Write(New Byte() {15, 0, 0, 0})
                        End Sub)
            Fin(DONE, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' A batch: BACKUP and RESTORE copy catalog files; a batch that starts with a procedure's name,
    ''' or EXEC and its name, runs it with the literal arguments that follow; anything else is SQLite's.
    ''' </summary>
    Private Sub Lote(ByVal Texto As String)
        Try
            Dim Copia As Match = Regex.Match(Texto, "BACKUP\s+DATABASE\s+\[((?:[^\]]|\]\])+)\]\s+TO\s+DISK\s*=\s*'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
            Dim Restauracion As Match = Regex.Match(Texto, "^\s*RESTORE\s+DATABASE\s.*?\sFROM\s+DISK\s*=\s*'((?:[^']|'')*)'.*?\sTO\s+'((?:[^']|'')*)'", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim Llamada As Match = Regex.Match(Texto, "^\s*(?:EXEC(?:UTE)?\s+)?([\w.\[\]]+)(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            ' BACKUP is matched anywhere in the batch. RESTORE takes the first quoted path after
            ' TO and ignores the database name. Each one is a plain file copy that overwrites its
            ' target, and nothing else in that batch runs, whereas SQL Server writes its own
            ' backup format and runs the whole batch.
            If Copia.Success Then
                File.Copy(Path.Combine(Carpeta, Copia.Groups(1).Value.Replace("]]", "]") & ".mdf"), Copia.Groups(2).Value.Replace("''", "'"), True)
            ElseIf Restauracion.Success Then
                File.Copy(Restauracion.Groups(1).Value.Replace("''", "'"), Restauracion.Groups(2).Value.Replace("''", "'"), True)
            Else
                Using Conexion As SqliteConnection = Abrir(Archivo)
                    Dim Procedimiento As String() = Buscar(Conexion, Llamada.Groups(1).Value)
                    If Procedimiento Is Nothing Then
                        ' Any other batch runs as SQLite SQL rather than T-SQL, so SQL Server
                        ' syntax that SQLite lacks, such as TOP, fails here as error 50000.
                        Resultados(New SqliteCommand(Texto, Conexion), DONE)
                    Else
                        Dim Valores As New List(Of Object)
                        If Llamada.Groups(2).Value.Trim() <> "" Then
                            ' Arguments are taken by position, evaluated as one SQLite SELECT.
                            ' Named arguments such as @p = 1 and OUTPUT markers, which EXEC
                            ' accepts on SQL Server, are not served.
                            Using Lector As SqliteDataReader = New SqliteCommand("SELECT " & Llamada.Groups(2).Value, Conexion).ExecuteReader()
                                Lector.Read()
                                For i As Integer = 0 To Lector.FieldCount - 1
                                    Valores.Add(Lector.GetValue(i))
                                Next
                            End Using
                        End If
                        Dim Nombres As List(Of String) = Declarados(Procedimiento(0)).Keys.ToList()
                        If Valores.Count > Nombres.Count Then
                            Throw New ArgumentException("Procedure or function " & Llamada.Groups(1).Value & " has too many arguments specified.")
                        End If
                        Resultados(Preparar(Conexion, Procedimiento, Enumerable.Range(0, Valores.Count).ToDictionary(Function(i) Nombres(i), Function(i) Valores(i))), DONE)
                    End If
                End Using
            End If
            Fin(DONE, 0, 0)
        Catch ex As Exception
            ' Every failure, whatever its cause, reaches the client as error 50000, class 16,
            ' carrying the exception text, where SQL Server would send its own error number.
            Errores(50000, 16, ex.Message)
            Fin(DONE, 2, 0)
        End Try
    End Sub

    ''' <summary>
    ''' An RPC request: runs the procedure with the parameters sent, then returns each OUTPUT
    ''' parameter as the first row's column of the same name, or as it was sent.
    ''' </summary>
    Private Sub Rpc(ByVal Datos As Byte())
        Dim r As New BinaryReader(New MemoryStream(Datos), Encoding.Unicode)
        r.BaseStream.Position = BitConverter.ToInt32(Datos, 0)
        Try
            Dim Largo As UShort = r.ReadUInt16()
            If Largo = &HFFFF Then
                ' SQL Server also accepts a procedure given by its numeric id, but this stub
                ' refuses every such request.
                Throw New NotSupportedException("Procedure id " & r.ReadUInt16() & " is not served: call procedures by name.")
            End If
            Dim Nombre As String = New String(r.ReadChars(Largo))
            r.ReadUInt16()
            Dim Parametros As New List(Of Parametro)
            While r.BaseStream.Position < Datos.Length
                Dim p As New Parametro
                p.Nombre = New String(r.ReadChars(r.ReadByte()))
                p.Salida = (r.ReadByte() And 1) = 1
                p.Tipo = r.ReadByte()
                Select Case p.Tipo
                    Case INTN, BITN, FLTN
                        p.Largo = r.ReadByte()
                    Case NVARCHAR, BIGVARCHR
                        p.Largo = r.ReadUInt16()
                        r.ReadBytes(5)
                    Case BIGVARBIN
                        p.Largo = r.ReadUInt16()
                    Case Else
                        ' Parameters of any TDS type other than the six above are refused,
                        ' datetime and decimal among them, though SQL Server takes them.
                        Throw New NotSupportedException("Parameter " & p.Nombre & ": TDS type " & p.Tipo & " is not served.")
                End Select
                p.Valor = LeerValor(r, p.Tipo, p.Largo)
                Parametros.Add(p)
            End While
            Using Conexion As SqliteConnection = Abrir(Archivo)
                Dim Procedimiento As String() = Buscar(Conexion, Nombre)
                If Procedimiento Is Nothing Then
                    Throw New ArgumentException("Could not find stored procedure '" & Nombre & "'.")
                End If
                Dim Salidas As Dictionary(Of String, Boolean) = Declarados(Procedimiento(0))
                For Each p As Parametro In Parametros
                    If p.Salida AndAlso Salidas.ContainsKey(p.Nombre) AndAlso Not Salidas(p.Nombre) Then
                        Throw New ArgumentException("The formal parameter """ & p.Nombre & """ was not declared as an OUTPUT parameter, but the actual parameter passed in requested output.")
                    End If
                Next
                Dim Primera As Dictionary(Of String, Object) = Resultados(Preparar(Conexion, Procedimiento, Parametros.ToDictionary(Function(p) p.Nombre, Function(p) p.Valor, StringComparer.OrdinalIgnoreCase)), DONEINPROC)
                w.Write(CByte(&H79))
                w.Write(0)
                For i As Integer = 0 To Parametros.Count - 1
                    Dim p As Parametro = Parametros(i)
                    If p.Salida Then
                        Dim Valor As Object = p.Valor
                        If Primera.ContainsKey(p.Nombre.TrimStart("@"c)) Then
                            Valor = Primera(p.Nombre.TrimStart("@"c))
                        End If
                        w.Write(CByte(&HAC))
                        w.Write(CUShort(i))
                        BVarChar(p.Nombre)
                        w.Write(CByte(1))
                        w.Write(0)
                        w.Write(CUShort(0))
                        EscribirTipo(p.Tipo, p.Largo)
                        EscribirValor(p.Tipo, p.Largo, Valor)
                    End If
                Next
            End Using
            Fin(DONEPROC, 0, 0)
        Catch ex As Exception
            Errores(50000, 16, ex.Message)
            Fin(DONEPROC, 2, 0)
        End Try
    End Sub

    ''' <summary>
    ''' The procedure's parametros and cuerpo, or Nothing where the catalog has no such procedure.
    ''' </summary>
    Private Shared Function Buscar(ByVal Conexion As SqliteConnection, ByVal Nombre As String) As String()
        Try
            Using Comando As New SqliteCommand("SELECT parametros, cuerpo FROM procedimientos WHERE nombre = @nombre COLLATE NOCASE", Conexion)
                Comando.Parameters.AddWithValue("@nombre", Nombre.Split("."c).Last().Trim("["c, "]"c))
                Using Lector As SqliteDataReader = Comando.ExecuteReader()
                    If Lector.Read() Then
                        Return {Convert.ToString(Lector(0)), Convert.ToString(Lector(1))}
                    End If
                End Using
            End Using
        Catch ex As SqliteException
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' "@a, @b OUTPUT" gives @a (input) and @b (output), in order.
    ''' </summary>
    Private Shared Function Declarados(ByVal Lista As String) As Dictionary(Of String, Boolean)
        Dim Resultado As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        For Each Parte As String In Lista.Split(","c, StringSplitOptions.RemoveEmptyEntries Or StringSplitOptions.TrimEntries)
            Dim Palabras As String() = Parte.Split(" "c, StringSplitOptions.RemoveEmptyEntries)
            Resultado(Palabras(0)) = Palabras.Length > 1 AndAlso Palabras(1).StartsWith("OUT", StringComparison.OrdinalIgnoreCase)
        Next
        Return Resultado
    End Function

    ''' <summary>
    ''' The procedure's body with every declared parameter bound: the value given, or NULL.
    ''' </summary>
    Private Shared Function Preparar(ByVal Conexion As SqliteConnection, ByVal Procedimiento As String(), ByVal Valores As Dictionary(Of String, Object)) As SqliteCommand
        Dim Parametros As Dictionary(Of String, Boolean) = Declarados(Procedimiento(0))
        For Each Nombre As String In Valores.Keys
            If Not Parametros.ContainsKey(Nombre) Then
                Throw New ArgumentException(Nombre & " is not a parameter for this procedure.")
            End If
        Next
        Dim Comando As New SqliteCommand(Procedimiento(1), Conexion)
        For Each Nombre As String In Parametros.Keys
            Dim Valor As Object = Nothing
            Valores.TryGetValue(Nombre, Valor)
            ' A declared parameter the caller leaves out is bound to NULL, whereas SQL Server
            ' fails the call for a parameter without a default. For example, with "@a, @b OUTPUT"
            ' and only @a sent, @b runs as NULL.
            Comando.Parameters.AddWithValue(Nombre, If(Valor, DBNull.Value))
        Next
        Return Comando
    End Function

    ''' <summary>
    ''' Sends every result set with its column names and types, and returns the first row by name.
    ''' </summary>
    Private Function Resultados(ByVal Comando As SqliteCommand, ByVal Hecho As Byte) As Dictionary(Of String, Object)
        Dim Primera As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Using Lector As SqliteDataReader = Comando.ExecuteReader()
            Do
                If Lector.FieldCount > 0 Then
                    Dim Columnas As Integer = Lector.FieldCount
                    Dim Declarado As String() = Enumerable.Range(0, Columnas).Select(Function(i) Lector.GetDataTypeName(i)).ToArray()
                    Dim Filas As New List(Of Object())
                    While Lector.Read()
                        Dim Fila(Columnas - 1) As Object
                        Lector.GetValues(Fila)
                        Filas.Add(Fila)
                    End While
                    Dim Tipos(Columnas - 1) As Byte
                    w.Write(CByte(&H81))
                    w.Write(CUShort(Columnas))
                    For i As Integer = 0 To Columnas - 1
                        ' Dates and decimals stored in SQLite come back as nvarchar text or float,
                        ' not as the datetime and decimal SQL Server would send, so client reads
                        ' that expect those types do not get them.
                        Tipos(i) = TipoColumna(Filas, i, Declarado(i))
                        w.Write(0)
                        w.Write(CUShort(1))
                        EscribirTipo(Tipos(i), Largo(Tipos(i)))
                        BVarChar(Lector.GetName(i))
                    Next
                    For Each Fila As Object() In Filas
                        w.Write(CByte(&HD1))
                        For i As Integer = 0 To Columnas - 1
                            EscribirValor(Tipos(i), Largo(Tipos(i)), Fila(i))
                        Next
                    Next
                    If Primera.Count = 0 AndAlso Filas.Count > 0 Then
                        For i As Integer = 0 To Columnas - 1
                            Primera(Lector.GetName(i)) = Filas(0)(i)
                        Next
                    End If
                    Fin(Hecho, &H11, Filas.Count)
                End If
            Loop While Lector.NextResult()
        End Using
        Return Primera
    End Function

    ''' <summary>
    ''' integer for whole numbers, float for real ones, varbinary for blobs, nvarchar otherwise; a
    ''' column of NULLs follows its declared type.
    ''' </summary>
    Private Shared Function TipoColumna(ByVal Filas As List(Of Object()), ByVal i As Integer, ByVal Declarado As String) As Byte
        Dim Valores As List(Of Object) = Filas.Select(Function(f) f(i)).Where(Function(v) Not IsDBNull(v)).ToList()
        If Valores.Count = 0 Then
            Declarado = Declarado.ToUpperInvariant()
            If Declarado.Contains("INT") Then Return INTN
            If {"REAL", "FLOA", "DOUB"}.Any(Function(t) Declarado.Contains(t)) Then Return FLTN
            Return NVARCHAR
        End If
        If Valores.All(Function(v) TypeOf v Is Long) Then Return INTN
        If Valores.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then Return FLTN
        If Valores.All(Function(v) TypeOf v Is Byte()) Then Return BIGVARBIN
        Return NVARCHAR
    End Function

    Private Shared Function Largo(ByVal Tipo As Byte) As Integer
        Return If(Tipo = INTN OrElse Tipo = FLTN, 8, &HFFFF)
    End Function

    Private Sub EscribirTipo(ByVal Tipo As Byte, ByVal Largo As Integer)
        w.Write(Tipo)
        If Tipo = INTN OrElse Tipo = BITN OrElse Tipo = FLTN Then
            w.Write(CByte(Largo))
        Else
            w.Write(CUShort(Largo))
            If Tipo <> BIGVARBIN Then w.Write(Intercalacion)
        End If
    End Sub

    Private Shared Function Bytes(ByVal Tipo As Byte, ByVal Valor As Object) As Byte()
        If Tipo = BIGVARBIN Then Return DirectCast(Valor, Byte())
        Dim Texto As String = Convert.ToString(Valor, CultureInfo.InvariantCulture)
        Return If(Tipo = NVARCHAR, Encoding.Unicode.GetBytes(Texto), Encoding.Latin1.GetBytes(Texto))
    End Function

    ''' <summary>
    ''' A value as its TDS type gives it: length-prefixed, or in chunks where the length is 0xFFFF.
    ''' </summary>
    Private Sub EscribirValor(ByVal Tipo As Byte, ByVal Largo As Integer, ByVal Valor As Object)
        Dim Nulo As Boolean = Valor Is Nothing OrElse IsDBNull(Valor)
        Select Case Tipo
            Case INTN, BITN, FLTN
                w.Write(CByte(If(Nulo, 0, Largo)))
                If Nulo Then Return
                Select Case If(Tipo = FLTN, -Largo, Largo)
                    Case 1 : w.Write(Convert.ToByte(Valor))
                    Case 2 : w.Write(Convert.ToInt16(Valor))
                    Case 4 : w.Write(Convert.ToInt32(Valor))
                    Case 8 : w.Write(Convert.ToInt64(Valor))
                    Case -4 : w.Write(Convert.ToSingle(Valor))
                    Case -8 : w.Write(Convert.ToDouble(Valor))
                End Select
            Case Else
                If Largo = &HFFFF Then
                    If Nulo Then
                        w.Write(ULong.MaxValue)
                        Return
                    End If
                    Dim Contenido As Byte() = Bytes(Tipo, Valor)
                    w.Write(CULng(Contenido.Length))
                    If Contenido.Length > 0 Then
                        w.Write(Contenido.Length)
                        w.Write(Contenido)
                    End If
                    w.Write(0)
                ElseIf Nulo Then
                    w.Write(UShort.MaxValue)
                Else
                    Dim Contenido As Byte() = Bytes(Tipo, Valor)
                    w.Write(CUShort(Contenido.Length))
                    w.Write(Contenido)
                End If
        End Select
    End Sub

    Private Shared Function LeerValor(ByVal r As BinaryReader, ByVal Tipo As Byte, ByVal Largo As Integer) As Object
        Dim Contenido As Byte()
        Select Case Tipo
            Case INTN, BITN, FLTN
                Select Case If(Tipo = FLTN, -1, 1) * r.ReadByte()
                    Case 0 : Return Nothing
                    Case 1 : Return r.ReadByte()
                    Case 2 : Return r.ReadInt16()
                    Case 4 : Return r.ReadInt32()
                    Case 8 : Return r.ReadInt64()
                    Case -4 : Return r.ReadSingle()
                    Case Else : Return r.ReadDouble()
                End Select
            Case Else
                If Largo = &HFFFF Then
                    If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
                    Dim Partes As New MemoryStream
                    Dim Parte As Integer = r.ReadInt32()
                    While Parte > 0
                        Partes.Write(r.ReadBytes(Parte))
                        Parte = r.ReadInt32()
                    End While
                    Contenido = Partes.ToArray()
                Else
                    Dim Cantidad As UShort = r.ReadUInt16()
                    If Cantidad = UShort.MaxValue Then Return Nothing
                    Contenido = r.ReadBytes(Cantidad)
                End If
        End Select
        If Tipo = NVARCHAR Then Return Encoding.Unicode.GetString(Contenido)
        If Tipo = BIGVARCHR Then Return Encoding.Latin1.GetString(Contenido)
        Return Contenido
    End Function
End Class
