' Example of the BaseDatos library: connects with the connection string given, runs a query and
' calls a stored procedure, reading its output value.
Imports BaseDatos

Module Ejemplo
    Sub Main(ByVal Argumentos() As String)
        Dim Sql As New clsSQL(Argumentos(0))
        Sql.EjecutarQuery("select id, CSTAIMPEXP from sta")
        For Each Fila As DataRow In Sql.DataSet.Tables(0).Rows
            Console.WriteLine("sta: " & Fila("id") & " " & Fila("CSTAIMPEXP"))
        Next
        Sql.InicializarParametros()
        Sql.AgregarParametro("@cliente", "Textil Andina S.A.", ParameterDirection.Input)
        Sql.AgregarParametro("@cantidad", 0, ParameterDirection.Output)
        Sql.LlamarStoredProcedure("sp_contar_carpetas")
        Console.WriteLine("sp_contar_carpetas @cantidad = " & Sql.ObtenerValorParametroOutInteger("@cantidad"))
    End Sub
End Module
