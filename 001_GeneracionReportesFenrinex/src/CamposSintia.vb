''' <summary>
''' The case's data that Sistema.ObtenerCamposSintia reads from sp_getcaratula_basico.
''' </summary>
Public Class CamposSintia
    ''' <summary>
    ''' Each field is set only through its property and holds whatever text was assigned, or Nothing
    ''' until then, because the properties do no checks or conversion.
    ''' </summary>
    Private c_Interno As String
    Private c_ClienteNombre As String
    Private c_IdentificadorExterno As String
    Private c_Proveedor As String
    Private c_FechaInicioOperacion As String

    Property Interno() As String
        Set(ByVal Interno As String)
            Me.c_Interno = Interno
        End Set
        Get
            Return Me.c_Interno
        End Get
    End Property

    Property ClienteNombre() As String
        Set(ByVal ClienteNombre As String)
            Me.c_ClienteNombre = ClienteNombre
        End Set
        Get
            Return Me.c_ClienteNombre
        End Get
    End Property

    Property IdentificadorExterno() As String
        Set(ByVal IdentificadorExterno As String)
            Me.c_IdentificadorExterno = IdentificadorExterno
        End Set
        Get
            Return Me.c_IdentificadorExterno
        End Get
    End Property

    Property Proveedor() As String
        Set(ByVal Proveedor As String)
            Me.c_Proveedor = Proveedor
        End Set
        Get
            Return Me.c_Proveedor
        End Get
    End Property

    ''' <summary>
    ''' The start date is kept as a String, so this class enforces no date format, and a caller that
    ''' needs a date must parse it.
    ''' </summary>
    Property FechaInicioOperacion() As String
        Set(ByVal FechaInicioOperacion As String)
            Me.c_FechaInicioOperacion = FechaInicioOperacion
        End Set
        Get
            Return Me.c_FechaInicioOperacion
        End Get
    End Property
End Class
