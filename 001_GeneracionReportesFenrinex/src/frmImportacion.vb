' Builds an import report form whose text boxes each feed one parameter of an embedded report
' viewer, named by the box's Tag. On load, every text box is wired for focus and key handling, and
' a few boxes are prefilled from Sistema.getInstancia(). Their values are pushed to the report
' straight away. After that, a box sends its value to the report when it loses focus with changed
' text. Print resends every box before opening the print dialog. Preview copies every box into
' frmVistaPreviaImportacion before showing it modally.
Option Explicit On
Imports Microsoft.Reporting.WinForms
Imports DAMDALC
Imports DAMDUtilitarios

Public Class frmImportacion
    ''' <summary>
    ''' Text a box held when it gained focus, which txt_LostFocus compares against; it is shared by
    ''' all boxes because only one has focus at a time.
    ''' </summary>
    Public Property ValorAnterior As String

    Private Sub frmImportacion_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim cmp As CamposSintia
        With Me
            ' a cada control textbox le asignamos el metodo que se activa cuando estan en foco
            For Each controlHijo As Control In Me.Controls
                ' Only controls placed directly on the form are visited, so a TextBox inside a
                ' container gets none of these handlers.
                If (TypeOf controlHijo Is TextBox) Then
                    AddHandler controlHijo.GotFocus, AddressOf txt_GotFocus
                    AddHandler controlHijo.LostFocus, AddressOf txt_LostFocus
                    AddHandler controlHijo.KeyUp, AddressOf txt_KeyUp
                Else
                    AddHandler controlHijo.KeyUp, AddressOf control_KeyUp
                End If
            Next controlHijo
            ' colocamos el foco en la primer casilla
            txtOrdenInterna.Focus()

            ' intentamos completar los campos desde CAMPOSSINTIA
            txtOrdenInterna.Text = Sistema.getInstancia().NroCarpeta
            ' Each prefilled value is pushed at once, because the viewer is refreshed only at the
            ' end of Load.
            ActualizarCampo(CStr(txtOrdenInterna.Tag), txtOrdenInterna.Text)
            cmp = Sistema.getInstancia().ObtenerCamposSintia()
            ' FECHA INICIO OPERACION SE TOMA COMO LA FECHA DE HOY
            txtFechaInicioOperacion.Text = Now.Day & "/" & Now.Month & "/" & Now.Year
            ActualizarCampo(CStr(txtFechaInicioOperacion.Tag), txtFechaInicioOperacion.Text)
            ' When no data comes back, client, supplier and external order keep their designer
            ' text and are not pushed here.
            If Not cmp Is Nothing Then
                txtCliente.Text = cmp.ClienteNombre
                txtProveedor.Text = cmp.Proveedor
                txtOrdenExterna.Text = cmp.IdentificadorExterno

                ActualizarCampo(CStr(txtCliente.Tag), txtCliente.Text)
                ActualizarCampo(CStr(txtProveedor.Tag), txtProveedor.Text)
                ActualizarCampo(CStr(txtOrdenExterna.Tag), txtOrdenExterna.Text)

            End If
            ReportViewer1.RefreshReport()
        End With
    End Sub
    ''' <summary>
    ''' Sets one report parameter, named by the box's Tag, to a single value; it does not call
    ''' RefreshReport itself.
    ''' </summary>
    Private Sub ActualizarCampo(NombreParametro As String, Valor As String)
        Dim Parametro As New ReportParameter
        Parametro.Name = NombreParametro
        Parametro.Values.Add(Valor)
        ReportViewer1.LocalReport.SetParameters(New ReportParameter() {Parametro})
    End Sub
    ''' <summary>
    ''' Unlike ActualizarCampo, this refreshes the preview report after every single parameter, and
    ''' it writes to the default instance of the preview form.
    ''' </summary>
    Private Sub ActualizarCampoVistaPrevia(NombreParametro As String, Valor As String)
        Dim Parametro As New ReportParameter
        Parametro.Name = NombreParametro
        Parametro.Values.Add(Valor)
        frmVistaPreviaImportacion.ReportViewer1.LocalReport.SetParameters(New ReportParameter() {Parametro})
        frmVistaPreviaImportacion.ReportViewer1.RefreshReport()
    End Sub
    Private Sub txt_GotFocus(sender As Object, e As EventArgs)
        Dim txt As TextBox
        txt = DirectCast(sender, TextBox)
        txt.BackColor = Color.LightGreen
        ' Saved so that merely tabbing through a box without editing it does not resend its
        ' parameter.
        ValorAnterior = txt.Text
        panelCampoSeleccionado.Visible = True
        txtCampoSeleccionado.Text = txt.Text
        lblCampoSeleccionado.Text = txt.AccessibleDescription
    End Sub
    Private Sub txt_LostFocus(sender As Object, e As EventArgs)
        Dim txt As TextBox
        txt = DirectCast(sender, TextBox)
        txt.BackColor = Color.White
        ' si el valor cambio entonces actualizamos el formulario
        If ValorAnterior <> txt.Text Then
            ActualizarCampo(CStr(txt.Tag), txt.Text)
        End If
        panelCampoSeleccionado.Visible = False
        txtCampoSeleccionado.Text = ""
        lblCampoSeleccionado.Text = ""
    End Sub
    ''' <summary>
    ''' Pushes every top-level box again, whether or not its text changed.
    ''' </summary>
    Private Sub ActualizarCampos()
        For Each controlHijo As Control In Me.Controls
            If (TypeOf controlHijo Is TextBox) Then
                ActualizarCampo(CStr(controlHijo.Tag), controlHijo.Text)
            End If
        Next
    End Sub
    Private Sub txt_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        ' Enter moves focus to the next control, which commits the current box through LostFocus,
        ' while Escape ends the whole application at once.
        If (e.KeyCode = Keys.Return) Then
            SendKeys.Send(vbTab)
        ElseIf (e.KeyCode = Keys.Escape) Then
            End
        End If
        ' Keeps the enlarged selected-field panel in step with each keystroke, through a
        ' late-bound read of the sender's text.
        txtCampoSeleccionado.Text = sender.text

    End Sub
    ''' <summary>
    ''' Controls other than text boxes only react to Escape, which also ends the application.
    ''' </summary>
    Private Sub control_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs)
        If (e.KeyCode = Keys.Escape) Then
            End
        End If
    End Sub

    Private Sub pictImprimir_Click(sender As Object, e As EventArgs) Handles pictImprimir.Click
        Imprimir()
    End Sub
    Private Sub lblImprimir_Click(sender As Object, e As EventArgs) Handles lblImprimir.Click
        Imprimir()
    End Sub
    ''' <summary>
    ''' ActualizarCampos runs first, so text in the box that still has focus reaches the report even
    ''' though its LostFocus may not have fired yet.
    ''' </summary>
    Private Sub Imprimir()
        ActualizarCampos()
        ReportViewer1.PrintDialog()
    End Sub
    Private Sub VistaPrevia()
        'delegamos en el formulario de vista previta el mostrar todo lo cargado hasta ahora,
        'pasandole para eso los Tags de cada control como el campo a buscar en el reporte (ValueExpression)
        'y el texto de cada uno de ellos como los valores a mostrar.
        For Each controlHijo As Control In Me.Controls
            If (TypeOf controlHijo Is TextBox) Then
                ' Blank fields are sent empty, so the preview does not keep the value it held
                ' before.
                If Trim(controlHijo.Text) <> "" Then
                    ActualizarCampoVistaPrevia(CStr(controlHijo.Tag), controlHijo.Text)
                Else
                    ActualizarCampoVistaPrevia(CStr(controlHijo.Tag), "")
                End If
            End If
        Next
        ' Shown modally, so this form waits until the preview is closed.
        frmVistaPreviaImportacion.ShowDialog()
    End Sub

    ''' <summary>
    ''' The picture and the label beside it act as one button, and both start the preview.
    ''' </summary>
    Private Sub pictVistaPrevia_Click(sender As Object, e As EventArgs) Handles pictVistaPrevia.Click
        VistaPrevia()
    End Sub
    Private Sub lblVistaPrevia_Click(sender As Object, e As EventArgs) Handles lblVistaPrevia.Click
        VistaPrevia()
    End Sub

    ''' <summary>
    ''' Each hover pair recolours the label and the picture together, using the same LightGreen as a
    ''' focused text box.
    ''' </summary>
    Private Sub pictVistaPrevia_MouseLeave(sender As Object, e As EventArgs) Handles pictVistaPrevia.MouseLeave
        lblVistaPrevia.BackColor = Color.LightSteelBlue
        pictVistaPrevia.BackColor = Color.LightSteelBlue
    End Sub
    Private Sub pictVistaPrevia_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pictVistaPrevia.MouseMove
        lblVistaPrevia.BackColor = Color.LightGreen
        pictVistaPrevia.BackColor = Color.LightGreen
    End Sub
    Private Sub lblVistaPrevia_MouseLeave(sender As Object, e As EventArgs) Handles lblVistaPrevia.MouseLeave
        lblVistaPrevia.BackColor = Color.LightSteelBlue
        pictVistaPrevia.BackColor = Color.LightSteelBlue
    End Sub
    Private Sub lblVistaPrevia_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblVistaPrevia.MouseMove
        lblVistaPrevia.BackColor = Color.LightGreen
        pictVistaPrevia.BackColor = Color.LightGreen
    End Sub

    ''' <summary>
    ''' Same hover pairing as the preview button, applied to the print picture and label.
    ''' </summary>
    Private Sub pictImprimir_MouseLeave(sender As Object, e As EventArgs) Handles pictImprimir.MouseLeave
        lblImprimir.BackColor = Color.LightSteelBlue
        pictImprimir.BackColor = Color.LightSteelBlue
    End Sub
    Private Sub pictImprimir_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pictImprimir.MouseMove
        lblImprimir.BackColor = Color.LightGreen
        pictImprimir.BackColor = Color.LightGreen
    End Sub
    Private Sub lblImprimir_MouseLeave(sender As Object, e As EventArgs) Handles lblImprimir.MouseLeave
        lblImprimir.BackColor = Color.LightSteelBlue
        pictImprimir.BackColor = Color.LightSteelBlue
    End Sub
    Private Sub lblImprimir_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lblImprimir.MouseMove
        lblImprimir.BackColor = Color.LightGreen
        pictImprimir.BackColor = Color.LightGreen
    End Sub
End Class
