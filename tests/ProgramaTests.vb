Imports System.Configuration
Imports System.IO
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports GeneracionReportesFenrinex
Imports Microsoft.Reporting.WinForms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program as Main and its screens join it, under a display with a window manager, against
''' the SQL Server stand-in. Every modal window is answered by a timer, so none waits for a person.
''' </summary>
Public Class ProgramaTests
    ''' <summary>
    ''' Built without zero padding: day 5 of month 3 becomes "5/3/" followed by the year. The
    ''' screens must write the start date in the same form.
    ''' </summary>
    Private Shared ReadOnly Hoy As String = Now.Day & "/" & Now.Month & "/" & Now.Year

    ''' <summary>
    ''' Runs Accion; the first modal window that it opens is closed (or accepted) and returned.
    ''' </summary>
    Private Shared Function Modal(ByVal Accion As Action, Optional ByVal Aceptar As Boolean = False) As Form
        ' Set from the timer tick. It stays Nothing if Accion returns without ever pumping
        ' messages under a modal window.
        Dim Abierto As Form = Nothing
        Dim Reloj As New Timer With {.Interval = 300}
        AddHandler Reloj.Tick, Sub()
                                   ' A WinForms timer ticks only while some message loop runs,
                                   ' which here is the loop of the dialog Accion opened. Taking
                                   ' the last open modal form picks that innermost dialog, even
                                   ' when a screen shown by Usar is still open beneath it.
                                   Abierto = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal)
                                   If Abierto Is Nothing Then Return
                                   ' Stopped before acting, so a later tick cannot close a second
                                   ' window.
                                   Reloj.Stop()
                                   If Aceptar Then Abierto.AcceptButton.PerformClick() Else Abierto.Close()
                               End Sub
        Reloj.Start()
        ' Blocks until the tick closes or accepts the dialog, because ShowDialog returns only
        ' then.
        Accion()
        ' Disposed here so this timer cannot reach any window opened by later code.
        Reloj.Dispose()
        Return Abierto
    End Function

    ''' <summary>
    ''' Shows the screen modally, as Main does, and runs each step on its own turn of the screen's
    ''' message loop; the screen closes after the last step or the first failure.
    ''' </summary>
    Private Shared Sub Usar(ByVal Pantalla As Form, ByVal ParamArray Pasos() As Action)
        ' Index of the next step. It is only touched from ticks, which all run on the screen's own
        ' thread.
        Dim Siguiente As Integer = 0
        Dim Fallo As ExceptionDispatchInfo = Nothing
        Dim Reloj As New Timer With {.Interval = 300}
        AddHandler Reloj.Tick, Sub()
                                   ' Stopped at once so a step that pumps messages, such as one
                                   ' that opens a dialog, cannot trigger a nested tick. It
                                   ' restarts only after the step returns.
                                   Reloj.Stop()
                                   Try
                                       If Siguiente < Pasos.Length Then
                                           ' Advanced before the call, so a step that throws is
                                           ' never run again.
                                           Siguiente += 1
                                           Pasos(Siguiente - 1)()
                                           Reloj.Start()
                                           Return
                                       End If
                                   Catch ex As Exception
                                       ' Captured instead of rethrown, since an exception here
                                       ' would escape into ShowDialog's message loop. Falling
                                       ' through then closes the screen.
                                       Fallo = ExceptionDispatchInfo.Capture(ex)
                                   End Try
                                   Pantalla.Close()
                               End Sub
        Reloj.Start()
        Pantalla.ShowDialog()
        Reloj.Dispose()
        Pantalla.Dispose()
        ' Rethrown after ShowDialog returns, with its original stack trace, so the failing step is
        ' reported as the test's failure.
        If Fallo IsNot Nothing Then Fallo.Throw()
    End Sub

    Private Shared Sub Evento(ByVal Control As Control, ByVal Metodo As String, ByVal e As EventArgs)
        ' Calls a protected On* event method by reflection to raise the event without real mouse
        ' input. MethodInfo.Invoke still dispatches to any override.
        GetType(Control).GetMethod(Metodo, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Control, {e})
    End Sub

    Private Shared Function Informe(ByVal Visor As ReportViewer) As Dictionary(Of String, String)
        ' Reads the parameters as last set on the viewer's LocalReport and keeps the first value
        ' of each, keyed by parameter name.
        Return Visor.LocalReport.GetParameters().ToDictionary(Function(p) p.Key, Function(p) p.Value.Values(0))
    End Function

    Private Shared Sub SinConexion(ByVal NroCarpeta As String)
        ' Screens built directly read these two values: no connection string and a chosen case
        ' number.
        Sistema.getInstancia().ConnectionString = Nothing
        Sistema.getInstancia().NroCarpeta = NroCarpeta
    End Sub

    <Theory>
    <InlineData("IC04", GetType(frmImportacion))>
    <InlineData("EC01", GetType(frmExportacion))>
    Public Sub Main_AbreLaPantallaDelSubregimenConLosDatosDeLaCarpeta(ByVal Subregimen As String, ByVal Pantalla As Type)
        ' Main must return 0 even though it shows a screen. That screen is modal, and Modal closes
        ' it and hands it back for inspection.
        Dim Abierta As Form = Modal(Sub() Assert.Equal(0, GeneracionReportesFenrinex.Main.Main({"1001", Subregimen})))
        Assert.Equal(ConfigurationManager.ConnectionStrings("INTERNOS").ConnectionString, Sistema.getInstancia().ConnectionString)
        Assert.IsType(Pantalla, Abierta)
        ' Each TextBox's Tag holds its field name, which names the values compared below.
        Dim Campos As Dictionary(Of String, String) = Abierta.Controls.OfType(Of TextBox)().ToDictionary(Function(t) CStr(t.Tag), Function(t) t.Text)
        Assert.Equal({"1001", Hoy, "Textil Andina S.A.", "Shanghai Weaving Co.", "OC-4471"}, {Campos("OrdenInterna"), Campos("FechaInicioOperacion"), Campos("Cliente"), Campos("Proveedor"), Campos("OrdenExterna")})
        Dim Enviados As Dictionary(Of String, String) = Informe(CType(Abierta.Controls("ReportViewer1"), ReportViewer))
        Assert.Equal({Hoy, "Textil Andina S.A.", "Shanghai Weaving Co.", "OC-4471"}, {Enviados("FechaInicioOperacion"), Enviados("Cliente"), Enviados("Proveedor"), Enviados("OrdenExterna")})
        ' The case number is sent as the screen loads, before any box has lost focus.
        Using Nueva As Form = CType(Activator.CreateInstance(Pantalla), Form)
            GetType(Form).GetMethod("OnLoad", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Nueva, {EventArgs.Empty})
            Assert.Equal("1001", Informe(CType(Nueva.Controls("ReportViewer1"), ReportViewer))("OrdenInterna"))
        End Using
        ' Clears the My.Forms default instances so a later Main call does not reuse the screen
        ' this run closed.
        GeneracionReportesFenrinex.My.MyProject.Forms.frmImportacion = Nothing
        GeneracionReportesFenrinex.My.MyProject.Forms.frmExportacion = Nothing
    End Sub

    <Fact>
    Public Sub Main_CarpetaInexistenteSoloLlenaNumeroYFecha()
        Dim Abierta As frmExportacion = CType(Modal(Sub() GeneracionReportesFenrinex.Main.Main({"9999", "EC01"})), frmExportacion)
        Assert.Equal({"9999", Hoy, "", "", ""}, {Abierta.txtOrdenInterna.Text, Abierta.txtFechaInicioOperacion.Text, Abierta.txtCliente.Text, Abierta.txtProveedor.Text, Abierta.txtOrdenExterna.Text})
        ' For a case that is not found, no Cliente parameter is sent at all, not even an empty
        ' one.
        Assert.False(Informe(Abierta.ReportViewer1).ContainsKey("Cliente"))
        GeneracionReportesFenrinex.My.MyProject.Forms.frmExportacion = Nothing
    End Sub

    <Fact>
    Public Sub Main_SinDosArgumentosMuestraElError()
        ' With one argument Main still returns 0; the window it leaves open is a message box
        ' rather than a screen.
        Dim Abierta As Form = Modal(Sub() Assert.Equal(0, GeneracionReportesFenrinex.Main.Main({"1001"})))
        Assert.Contains("MessageBox", Abierta.GetType().FullName)
    End Sub

    <Fact>
    Public Sub Exportacion_EditarCampo_PintaEspejaYAlSalirLoEnvia()
        SinConexion("1001")
        Dim Pantalla As New frmExportacion()
        Usar(Pantalla,
             Sub() Pantalla.txtCliente.Focus(),
             Sub()
                 ' Takes the next turn after Focus, because the focus events that paint the box
                 ' and show the panel run only in between turns.
                 Assert.Equal(Color.LightGreen, Pantalla.txtCliente.BackColor)
                 Assert.True(Pantalla.panelCampoSeleccionado.Visible)
                 Assert.Equal("CLIENTE", Pantalla.lblCampoSeleccionado.Text)
                 Pantalla.txtCliente.Text = "Lanas del Plata"
                 ' SendKeys queues Enter for the focused box. Its effects, moving focus and
                 ' sending the field, appear only in the next step.
                 SendKeys.Send("{ENTER}")
             End Sub,
             Sub()
                 Assert.True(Pantalla.txtOrdenCompra.Focused)
                 ' Leaving the box sends its value and restores it to white, and the panel then
                 ' shows the newly focused field.
                 Assert.Equal(Color.White, Pantalla.txtCliente.BackColor)
                 Dim Enviados As Dictionary(Of String, String) = Informe(Pantalla.ReportViewer1)
                 Assert.Equal({"1001", Hoy, "Lanas del Plata"}, {Enviados("OrdenInterna"), Enviados("FechaInicioOperacion"), Enviados("Cliente")})
                 Assert.Equal("ORDEN DE COMPRA", Pantalla.lblCampoSeleccionado.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub Importacion_EditarCampo_PintaEspejaYAlSalirLoEnvia()
        SinConexion("2002")
        Dim Pantalla As New frmImportacion()
        Usar(Pantalla,
             Sub() Pantalla.txtFactura.Focus(),
             Sub()
                 Assert.Equal(Color.LightGreen, Pantalla.txtFactura.BackColor)
                 Assert.Equal("FACTURA N°", Pantalla.lblCampoSeleccionado.Text)
                 Pantalla.txtFactura.Text = "A-0001-123"
                 SendKeys.Send("{ENTER}")
             End Sub,
             Sub()
                 ' Enter moves on to the next box in order. The two steps that follow check that
                 ' entering a box sends nothing until it is left.
                 Assert.True(Pantalla.txtVaporAvion.Focused)
                 Assert.Equal(Color.White, Pantalla.txtFactura.BackColor)
                 Dim Enviados As Dictionary(Of String, String) = Informe(Pantalla.ReportViewer1)
                 Assert.Equal({"2002", Hoy, "A-0001-123"}, {Enviados("OrdenInterna"), Enviados("FechaInicioOperacion"), Enviados("Factura")})
             End Sub,
             Sub() Pantalla.txtVaporAvion.Focus(),
             Sub() Assert.False(Informe(Pantalla.ReportViewer1).ContainsKey("VaporAvion"))
        )
    End Sub

    <Fact>
    Public Sub VistaPrevia_EnviaLosCamposALaVentanaDeVistaPrevia()
        SinConexion("1001")
        Dim Exportacion As New frmExportacion()
        Dim Previa As Form = Nothing
        Dim Enviados As Dictionary(Of String, String) = Nothing
        Usar(Exportacion,
             Sub() Exportacion.txtGiro.Text = "Giro 12",
             Sub() Previa = Modal(Sub() Evento(Exportacion.lblVistaPrevia, "OnClick", EventArgs.Empty)),
             Sub() Enviados = Informe(CType(Previa, frmVistaPreviaExportacion).ReportViewer1),
             Sub() Exportacion.txtGiro.Text = "",
             Sub() Modal(Sub() Evento(Exportacion.pictVistaPrevia, "OnClick", EventArgs.Empty)))
        ' Enviados was read before Giro was cleared. Flete is sent as "" although it was never
        ' edited, so every field goes to the preview.
        Assert.Equal({"1001", Hoy, "Giro 12", ""}, {Enviados("OrdenInterna"), Enviados("FechaInicioOperacion"), Enviados("Giro"), Enviados("Flete")})
        ' Previa still holds the window from the first click, yet it must show the cleared Giro.
        ' Both clicks therefore have to reach the same preview window object.
        Assert.Equal("", Informe(CType(Previa, frmVistaPreviaExportacion).ReportViewer1)("Giro"))

        Dim Importacion As New frmImportacion()
        Usar(Importacion,
             Sub() Importacion.txtFactura.Text = "B-7",
             Sub() Previa = Modal(Sub() Evento(Importacion.pictVistaPrevia, "OnClick", EventArgs.Empty)))
        ' Read after Usar has disposed the screen; the preview window's report parameters stay
        ' readable.
        Enviados = Informe(CType(Previa, frmVistaPreviaImportacion).ReportViewer1)
        Assert.Equal({"1001", "B-7", ""}, {Enviados("OrdenInterna"), Enviados("Factura"), Enviados("Flete")})
    End Sub

    <Fact>
    Public Sub Imprimir_EnviaTodosLosCamposEImprimeEnLaImpresoraElegida()
        ' New PDFs are expected in a PDF folder under the user profile. The files already present
        ' are recorded first so that only the new file counts.
        Dim Carpeta As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(Carpeta)
        Dim Antes As String() = Directory.GetFiles(Carpeta, "*.pdf")
        SinConexion("3003")
        Dim Pantalla As New frmImportacion()
        Dim Dialogo As Form = Nothing
        Usar(Pantalla,
             Sub() Pantalla.txtFlete.Text = "Flete 450",
             Sub() Dialogo = Modal(Sub() Evento(Pantalla.lblImprimir, "OnClick", EventArgs.Empty), True))
        Assert.NotNull(Dialogo)
        Dim Enviados As Dictionary(Of String, String) = Informe(Pantalla.ReportViewer1)
        Assert.Equal({"3003", "Flete 450", ""}, {Enviados("OrdenInterna"), Enviados("Flete"), Enviados("Giro")})
        Dim Nuevo As String = Nothing
        ' Polls for at most 60 × 0.5 s = 30 s, because the printed file appears some time after
        ' the dialog closes.
        For Intento As Integer = 1 To 60
            Nuevo = Directory.GetFiles(Carpeta, "*.pdf").Except(Antes).FirstOrDefault()
            If Nuevo IsNot Nothing Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.NotNull(Nuevo)
        ' Waits one more second so the file is fully written before it is read.
        Threading.Thread.Sleep(1000)
        ' The trailing "-" makes pdftotext write the text to standard output. The path is quoted
        ' in case it holds spaces.
        Dim Texto As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & Nuevo & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Impreso As String = Texto.StandardOutput.ReadToEnd()
        Assert.Contains("Flete 450", Impreso)
        Assert.Contains("3003", Impreso)
    End Sub

    <Fact>
    Public Sub Botones_ImagenYEtiquetaSeIluminanJuntas()
        ' Neither screen is shown, since raising the mouse events directly is enough to check the
        ' colours.
        For Each Pantalla As Form In {New frmExportacion(), New frmImportacion()}
            For Each Par As Control() In {New Control() {Pantalla.Controls("pictVistaPrevia"), Pantalla.Controls("lblVistaPrevia")}, New Control() {Pantalla.Controls("pictImprimir"), Pantalla.Controls("lblImprimir")}}
                For Each Tocado As Control In Par
                    ' Hovering either the picture or the label must light both of its pair, and
                    ' leaving either must restore both.
                    Evento(Tocado, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 1, 1, 0))
                    Assert.All(Par, Sub(c) Assert.Equal(Color.LightGreen, c.BackColor))
                    Evento(Tocado, "OnMouseLeave", EventArgs.Empty)
                    Assert.All(Par, Sub(c) Assert.Equal(Color.LightSteelBlue, c.BackColor))
                Next
            Next
            ' Disposed by hand because these screens never went through Usar.
            Pantalla.Dispose()
        Next
    End Sub
End Class
