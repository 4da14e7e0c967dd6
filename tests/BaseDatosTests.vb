Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports BaseDatos

''' <summary>
''' clsSQL against the SQL Server stand-in and its sample catalog Internos, as a caller runs it.
''' </summary>
Public Class BaseDatosTests
    ''' <summary>
    ''' The INTERNOS connection string is read once from the configuration file and shared by every
    ''' test here, and each test builds its own clsSQL from it.
    ''' </summary>
    Private Shared ReadOnly Internos As String = ConfigurationManager.ConnectionStrings("INTERNOS").ConnectionString

    ''' <summary>
    ''' Covers both constructors. The one-string form must keep the string exactly as given. The
    ''' four-part form is fed the parsed pieces of that same string, so it reaches the same catalog
    ''' with the same login.
    ''' </summary>
    <Fact>
    Public Sub Conecta_ConCadenaOConServidorYUsuario_YFallaConCatalogoOServidorErroneo()
        Dim Datos As New SqlConnectionStringBuilder(Internos)
        Assert.Equal(Internos, New clsSQL(Internos).ConnectionString)
        Dim Sql As New clsSQL(Datos.DataSource, "Internos", Datos.UserID, Datos.Password)
        Sql.EjecutarQuery("select count(*) from sta")
        ' The expected value is a Long, and a boxed Long never equals a boxed Integer, so the
        ' count column must arrive in the DataSet as Int64 rather than the Int32 that count(*)
        ' yields.
        Assert.Equal(2L, Sql.DataSet.Tables(0).Rows(0)(0))
        ' The failure must come from the constructor itself, so a clsSQL opens its connection when
        ' it is built, not at its first query; the test then checks the server's error number.
        Dim Fallo As SqlException = Assert.Throws(Of SqlException)(Function() New clsSQL(Datos.DataSource, "NoExiste", Datos.UserID, Datos.Password))
        Assert.Equal(4060, Fallo.Number)
        ' Port 1 on the loopback address with a three-second Connect Timeout keeps this failure
        ' quick; any SqlException satisfies the test.
        Assert.Throws(Of SqlException)(Function() New clsSQL("Data Source=127.0.0.1,1;Initial Catalog=Internos;User ID=x;Password=x;Connect Timeout=3"))
    End Sub

    <Fact>
    Public Sub EjecutarQuery_LlenaDataSetConNulosEnBlancoOCero()
        Dim Sql As New clsSQL(Internos)
        ' The union adds a second row whose monto is NULL, so one query yields a text cell and a
        ' numeric cell to convert, plus a plain literal for comparison.
        Sql.EjecutarQuery("select identificador_externo, 5 as monto from carpetas where interno = '1003' union all select 'x', null")
        Dim Filas As DataRowCollection = Sql.DataSet.Tables(0).Rows
        Assert.Equal("", Filas(0)("identificador_externo"))
        ' Even the literal 5 is expected as a Long, so integer columns are widened, not only those
        ' that held a NULL.
        Assert.Equal(5L, Filas(0)("monto"))
        Assert.Equal(0L, Filas(1)("monto"))

        ' A failed query closes the connection, and a NULL that cannot become "" or 0 stays NULL.
        Assert.Throws(Of SqlException)(Sub() Sql.EjecutarQuery("select * from no_existe"))
        ' The same object is used again right after the failed query, which shows that a failure
        ' leaves it able to run another. The binary NULL has no blank or zero form to take.
        Sql.EjecutarQuery("select x'01' as datos union all select null")
        Assert.Equal(DBNull.Value, Sql.DataSet.Tables(0).Rows(1)("datos"))
    End Sub

    <Fact>
    Public Sub LlamarStoredProcedure_ConLaListaDeParametros()
        Dim Sql As New clsSQL(Internos)
        ' InicializarParametros starts an empty list, which the later calls then fill, change and
        ' trim.
        Sql.InicializarParametros()
        Sql.AgregarParametro("@cliente", "Nadie", SqlDbType.NVarChar, ParameterDirection.Input)
        ' A second entry with an existing name is accepted. The assertion below then shows that
        ' EliminarParametro removes both entries, not just the first.
        Sql.AgregarParametro("@sobrante", 1, ParameterDirection.Input)
        Sql.AgregarParametro("@sobrante", 2, ParameterDirection.Input)
        ' This overload takes no SqlDbType. The 0 only gives the output parameter its starting
        ' value.
        Sql.AgregarParametro("@cantidad", 0, ParameterDirection.Output)
        Sql.ModificarParametro("@cliente", "Textil Andina S.A.", SqlDbType.NVarChar, ParameterDirection.Input)
        Sql.EliminarParametro("@sobrante")
        ' ModificarParametro changes @cliente where it stands, so the list keeps its order of
        ' insertion.
        Assert.Equal({"@cliente", "@cantidad"}, Sql.Parametros.Cast(Of clsParametro)().Select(Function(p) p.Nombre))
        Sql.LlamarStoredProcedure("sp_contar_carpetas")
        Assert.Equal(2, Sql.ObtenerValorParametroOutInteger("@cantidad"))

        ' After a failed call the list is reset and the same object is reused.
        Assert.Throws(Of SqlException)(Sub() Sql.LlamarStoredProcedure("sp_no_existe"))
        Sql.InicializarParametros()
        ' Parametros is exposed directly, so adding a clsParametro by hand has the same effect as
        ' AgregarParametro.
        Sql.Parametros.Add(New clsParametro("@interno", "1002", SqlDbType.NVarChar, ParameterDirection.Input))
        Sql.AgregarParametro("@cliente", "", ParameterDirection.Output)
        Sql.LlamarStoredProcedure("sp_cliente_carpeta")
        Assert.Equal("Metalurgica del Sur", Sql.ObtenerValorParametroOutString("@cliente"))
        ' Reading a text output value as an integer is expected to give 0 rather than throw.
        Assert.Equal(0, Sql.ObtenerValorParametroOutInteger("@cliente"))
    End Sub

    <Fact>
    Public Sub LlamarStoredProcedure_ConTresColecciones_EnviaVacioComoNull()
        Dim Sql As New clsSQL(Internos)
        ' The three collections are matched by position: name, value and direction ("IN" or
        ' "OUT"). The "" for @cliente is sent as NULL, so every case is counted, giving 3.
        Dim Nombres As New Collection From {"@cliente", "@cantidad"}
        Dim Valores As New Collection From {"", "-"}
        Dim Tipos As New Collection From {"IN", "OUT"}
        Sql.LlamarStoredProcedure("sp_contar_carpetas", Nombres, Valores, Tipos)
        Assert.Equal("3", Sql.ObtenerValorParametroOutString("@cantidad"))
        ' The procedure's result set is also loaded into DataSet, again with the count as a Long.
        Assert.Equal(3L, Sql.DataSet.Tables(0).Rows(0)("cantidad"))

        ' An "OUT" entry needs no placeholder value, and a failed call leaves the object usable.
        Assert.Throws(Of SqlException)(Sub() Sql.LlamarStoredProcedure("sp_no_existe", Nombres, Valores, Tipos))
        ' The same Tipos collection is reused here; the "" paired with the OUT entry is never sent
        ' as a value.
        Sql.LlamarStoredProcedure("sp_cliente_carpeta", New Collection From {"@interno", "@cliente"}, New Collection From {"1002", ""}, Tipos)
        Assert.Equal("Metalurgica del Sur", Sql.ObtenerValorParametroOutString("@cliente"))
    End Sub

    <Fact>
    Public Sub ChequearCadenaVaciaYChequearNull()
        Dim Sql As New clsSQL(Internos)
        ' Both an empty string and Nothing map to DBNull, ready to pass as a parameter value.
        Assert.Equal(DBNull.Value, Sql.ChequearCadenaVacia(""))
        Assert.Equal(DBNull.Value, Sql.ChequearCadenaVacia(Nothing))
        ' A numeric string comes back as the number 7, while a non-numeric one fails with
        ' InvalidCastException instead of being passed through.
        Assert.Equal(7, Sql.ChequearCadenaVacia("7"))
        Assert.Throws(Of InvalidCastException)(Function() Sql.ChequearCadenaVacia("siete"))
        ' ChequearNull works the other way: DBNull becomes "", Nothing stays Nothing, and any
        ' other value is returned unchanged.
        Assert.Equal("", Sql.ChequearNull(DBNull.Value))
        Assert.Null(Sql.ChequearNull(Nothing))
        Assert.Equal(3, Sql.ChequearNull(3))
    End Sub

    <Fact>
    Public Sub HacerBackupYRestaurarBackup_EnUnCatalogoNuevo()
        ' Climbs four folders up from the test output folder to the catalog folder and ends the
        ' path with a separator.
        Dim Catalogos As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "SqlServer", "catalogos")) & Path.DirectorySeparatorChar
        Dim Copia As String = Path.Combine(Path.GetTempPath(), "Internos.bak")
        ' File.Delete does not throw when the file is absent, so this clears any leftover from an
        ' earlier run without a check.
        File.Delete(Path.Combine(Catalogos, "Restaurada.mdf"))
        Dim Sql As New clsSQL(Internos)
        Sql.HacerBackup("Internos", Copia)
        Assert.True(File.Exists(Copia))
        Sql.RestaurarBackup("Internos", "Restaurada", Copia, Catalogos)
        ' Only InitialCatalog changes, so the restored copy is reached with the same server and
        ' login.
        Dim Restaurada As New clsSQL(New SqlConnectionStringBuilder(Internos) With {.InitialCatalog = "Restaurada"}.ConnectionString)
        Restaurada.EjecutarQuery("select CSTAIMPEXP from sta where id = 'IC04'")
        Assert.Equal("I", Restaurada.DataSet.Tables(0).Rows(0)(0))
    End Sub

    ''' <summary>
    ''' Each input must be rejected: a quote, the LIKE wildcard characters %, _ and brackets, a
    ''' semicolon, and whole statements. Mixed case and a doubled space between drop and table must
    ''' not slip past.
    ''' </summary>
    <Theory>
    <InlineData("O'Brien")>
    <InlineData("100%")>
    <InlineData("[x")>
    <InlineData("x]")>
    <InlineData("a_b")>
    <InlineData("x; drop table sta")>
    <InlineData("Delete From sta")>
    <InlineData("drop  table sta")>
    <InlineData("truncate table sta")>
    Public Sub Chequear_RechazaCaracteresYSentenciasPeligrosos(ByVal Texto As String)
        Assert.False(New clsSQLSeguro().Chequear(Texto))
    End Sub

    <Fact>
    Public Sub Chequear_AceptaTextoComunYChequearColeccionSeDetieneEnElPrimero()
        Dim Seguro As New clsSQLSeguro()
        ' Words glued together such as "droptable", and ordinary punctuation like periods and
        ' hyphens, are accepted.
        Assert.True(Seguro.Chequear("Textil Andina S.A. - droptable"))
        Assert.True(Seguro.Chequear(Nothing))
        Assert.True(Seguro.ChequearColeccion(New Collection From {"1001", "IC04"}))
        ' An empty collection passes, and one bad item is enough to make the whole collection
        ' fail.
        Assert.True(Seguro.ChequearColeccion(New Collection))
        Assert.False(Seguro.ChequearColeccion(New Collection From {"1001", "1'"}))
    End Sub
End Class
