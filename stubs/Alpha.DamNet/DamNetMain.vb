' Stand-in for Alpha.DamNet, the connection-settings library that cannot be had here: it reads
' the named entry of the program's connectionStrings in its App.config.
Imports System.Configuration

Public Enum Tipos
    SQL
    Access
End Enum

Public Class DatosConexionNet
    Public Property Tipo As Tipos
    Public Property ConnectionStringNet As String
End Class

Public Class DamNetMain
    ''' <summary>
    ''' Nothing when no entry has that name; Tipos.SQL only for providerName System.Data.SqlClient.
    ''' </summary>
    Public Function getDatosConexion(ByVal Nombre As String) As DatosConexionNet
        Dim Entrada As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(Nombre)
        If Entrada Is Nothing Then
            Return Nothing
        End If
        Dim Datos As New DatosConexionNet
        Datos.Tipo = If(Entrada.ProviderName = "System.Data.SqlClient", Tipos.SQL, Tipos.Access)
        Datos.ConnectionStringNet = Entrada.ConnectionString
        Return Datos
    End Function
End Class
