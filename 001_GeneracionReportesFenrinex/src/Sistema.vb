' Holds the run's state in one lazily created instance: folder number, subregime, import flag and
' connection string, which Main sets before any query. ChequearSubRegimen looks up the subregime
' in the sta table to set the import flag. ObtenerCamposSintia reads the folder's header fields
' through a stored procedure. Both do nothing when no connection string has been set.
Imports BaseDatos
Public Class Sistema
    Private Shared Instancia As Sistema
    'Instancia del sistema que es actualizada en cada reporte llamado por el mismo
    Private c_NroCarpeta As String
    Private c_Subregimen As String
    Private c_EsImportacion As Boolean
    Private c_ConnectionString As String

    ''' <summary>
    ''' Creates the instance on the first call and returns that same instance on every later call.
    ''' </summary>
    Public Shared Function getInstancia() As Sistema
        If Instancia Is Nothing Then
            Instancia = New Sistema
        End If
        Return Instancia
    End Function

    Property NroCarpeta() As String
        Set(ByVal NroCarpeta As String)
            Me.c_NroCarpeta = NroCarpeta
        End Set
        Get
            Return Me.c_NroCarpeta
        End Get
    End Property

    Property Subregimen() As String
        Set(ByVal Subregimen As String)
            Me.c_Subregimen = Subregimen
        End Set
        Get
            Return Me.c_Subregimen
        End Get
    End Property

    Property EsImportacion() As Boolean
        Set(ByVal EsImportacion As Boolean)
            Me.c_EsImportacion = EsImportacion
        End Set
        Get
            Return Me.c_EsImportacion
        End Get
    End Property

    Property ConnectionString() As String
        Set(ByVal ConnectionString As String)
            Me.c_ConnectionString = ConnectionString
        End Set
        Get
            Return Me.c_ConnectionString
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when there is no connection string, when the procedure returns no rows, or
    ''' when an error occurs.
    ''' </summary>
    Function ObtenerCamposSintia() As CamposSintia
        Try
            If ConnectionString IsNot Nothing Then
                Dim Sql As New clsSQL(ConnectionString)
                ' Doubling single quotes keeps the folder number inside one string literal in the
                ' procedure call.
                Sql.EjecutarQuery("sp_getcaratula_basico '" & Replace(NroCarpeta, "'", "''") & "'")
                Dim Campos As New CamposSintia

                ' Only the first row is read, and a null column leaves that field of Campos at its
                ' default.
                If Sql.DataSet.Tables(0).Rows.Count > 0 Then
                    If Not IsDBNull(Sql.DataSet.Tables(0).Rows(0)("interno")) Then Campos.Interno = Sql.DataSet.Tables(0).Rows(0)("interno")
                    If Not IsDBNull(Sql.DataSet.Tables(0).Rows(0)("clienteNombre")) Then Campos.ClienteNombre = Sql.DataSet.Tables(0).Rows(0)("clienteNombre")
                    If Not IsDBNull(Sql.DataSet.Tables(0).Rows(0)("identificador_externo")) Then Campos.IdentificadorExterno = Sql.DataSet.Tables(0).Rows(0)("identificador_externo")
                    If Not IsDBNull(Sql.DataSet.Tables(0).Rows(0)("vendedorcomprador")) Then Campos.Proveedor = Sql.DataSet.Tables(0).Rows(0)("vendedorcomprador")
                    ' The start date is today's date rather than a value from the query, and it
                    ' has no zero padding, so day 5 of month 3 gives "5/3/" followed by the year.
                    Campos.FechaInicioOperacion = System.DateTime.Now.Day & "/" & System.DateTime.Now.Month & "/" & System.DateTime.Now.Year
                    Return Campos
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Catch ex As Exception
            ' Errors are shown to the user and swallowed here, while ChequearSubRegimen rethrows
            ' them to its caller.
            MsgBox("Funcion: ObtenerCamposSintia() - " & ex.Message)
            Return Nothing
        End Try
    End Function

    Sub ChequearSubRegimen()
        Try
            ' With no connection string, EsImportacion keeps its previous value, which starts as
            ' False.
            If ConnectionString IsNot Nothing Then
                Dim Sql As New clsSQL(ConnectionString)
                ' Quotes in the subregime are doubled so it stays one literal, and the flag is
                ' read from the first column of the first row.
                Sql.EjecutarQuery("select CSTAIMPEXP from sta where id = '" & Replace(Subregimen, "'", "''") & "'")
                ' Only "I" after trimming means import. With no row, Rows(0) throws and the catch
                ' hands the error to Main, which shows it and opens no screen.
                If Trim(Sql.DataSet.Tables(0).Rows(0)(0)) = "I" Then
                    EsImportacion = True
                Else
                    EsImportacion = False
                End If
            End If
        Catch ex As Exception
            ' Rethrows the error prefixed with the function name and keeps the original as the
            ' inner exception.
            Throw New Exception("Funcion: ChequearSubRegimen() - " & ex.Message, ex)
        End Try
    End Sub
End Class
