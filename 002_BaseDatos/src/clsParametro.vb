''' <summary>
''' Holds one stored-procedure parameter; clsSQL keeps its Parametros as these.
''' </summary>
Public Class clsParametro

    Private c_Nombre As String
    Public Property Nombre() As String
        Get
            Return Me.c_Nombre
        End Get
        Set(ByVal Value As String)
            Me.c_Nombre = Value
        End Set
    End Property

    ''' <summary>
    ''' Valor is typed Object so any value, including Nothing or DBNull.Value, can be stored; clsSQL
    ''' hands it to AddWithValue as it is.
    ''' </summary>
    Private c_Valor As Object
    Public Property Valor() As Object
        Get
            Return Me.c_Valor
        End Get
        Set(ByVal Value As Object)
            Me.c_Valor = Value
        End Set
    End Property

    Private c_Tipo As SqlDbType
    Public Property Tipo() As SqlDbType
        Get
            Return Me.c_Tipo
        End Get
        Set(ByVal Value As SqlDbType)
            Me.c_Tipo = Value
        End Set
    End Property

    ''' <summary>
    ''' clsSQL.LlamarStoredProcedure copies this onto the SqlParameter's Direction after adding the
    ''' parameter by name.
    ''' </summary>
    Private c_Direccion As ParameterDirection
    Public Property Direccion() As ParameterDirection
        Get
            Return Me.c_Direccion
        End Get
        Set(ByVal Value As ParameterDirection)
            Me.c_Direccion = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills all four properties at once. The parameterless constructor below leaves Nombre and
    ''' Valor as Nothing, and Tipo and Direccion at their enum default of 0.
    ''' </summary>
    Sub New(ByVal Nombre As String, ByVal Valor As Object, ByVal Tipo As SqlDbType, ByVal Direccion As ParameterDirection)

        Me.Nombre = Nombre
        Me.Valor = Valor
        Me.Tipo = Tipo
        Me.Direccion = Direccion

    End Sub

    Sub New()

    End Sub

End Class
