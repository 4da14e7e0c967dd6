' Fills an export report from a form of text boxes: each text box's Tag names a report parameter,
' and its Text becomes that parameter's value in the embedded ReportViewer1. On load, focus, key
' and hover handlers are attached and default values are filled in from the Sistema singleton and,
' if present, its CamposSintia record. Values reach the report as the user leaves each changed
' box. Printing and preview both resend every box first. The preview is copied into the viewer of
' the shared frmVistaPreviaExportacion instance, which is then shown modally.
Imports Microsoft.Reporting.WinForms

Public Class frmExportacion

    ''' <summary>
    ''' Text a box held when it gained focus, compared on LostFocus to decide whether the report
    ''' parameter must be resent.
    ''' </summary>
    Private c_ValorAnterior As String
    Public Property ValorAnterior() As String
        Get
            Return c_ValorAnterior
        End Get
        Set(ByVal value As String)
            c_ValorAnterior = value
        End Set
    End Property

    Private Sub frmExportacion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only direct children of the form are walked, so a text box nested inside a panel gets
        ' neither the focus handlers nor a parameter update here or in ActualizarCampos and
        ' VistaPrevia.
        For Each c As Control In Me.Controls
            If TypeOf c Is TextBox Then
                AddHandler c.GotFocus, AddressOf txt_GotFocus
                AddHandler c.LostFocus, AddressOf txt_LostFocus
                AddHandler c.KeyUp, AddressOf txt_KeyUp
            Else
                AddHandler c.KeyUp, AddressOf control_KeyUp
            End If
        Next

        txtOrdenInterna.Focus()
        ' Defaults are set in code after the handlers are attached, so each one is pushed to the
        ' report explicitly instead of relying on LostFocus.
        txtOrdenInterna.Text = Sistema.getInstancia().NroCarpeta
        ActualizarCampo(Me.txtOrdenInterna.Tag, txtOrdenInterna.Text)
        Dim buscado As CamposSintia = Sistema.getInstancia().ObtenerCamposSintia()

        ' Day and month are concatenated as plain integers, so single-digit values appear without
        ' a leading zero, e.g. day 5 and month 3 give "5/3/" before the year.
        txtFechaInicioOperacion.Text = DateTime.Now.Day & "/" & DateTime.Now.Month & "/" & DateTime.Now.Year
        ActualizarCampo(Me.txtFechaInicioOperacion.Tag, txtFechaInicioOperacion.Text)

        ' When no CamposSintia record is available, client, supplier and external order keep their
        ' designer values and are not sent here.
        If Not buscado Is Nothing Then
            txtCliente.Text = buscado.ClienteNombre
            txtProveedor.Text = buscado.Proveedor
            txtOrdenExterna.Text = buscado.IdentificadorExterno

            ActualizarCampo(Me.txtCliente.Tag, txtCliente.Text)
            ActualizarCampo(Me.txtProveedor.Tag, txtProveedor.Text)
            ActualizarCampo(Me.txtOrdenExterna.Tag, txtOrdenExterna.Text)
        End If

        ' Renders the local report once with all the parameters set above.
        Me.ReportViewer1.RefreshReport()
    End Sub

    Private Sub ActualizarCampo(ByVal NombreParametro As String, ByVal Valor As String)
        Dim p1 As New ReportParameter()
        p1.Name = NombreParametro
        p1.Values.Add(Valor)

        ' Sets one parameter per call; NombreParametro comes from a Tag and must match a parameter
        ' defined in the report, or LocalReport rejects it.
        Me.ReportViewer1.LocalReport.SetParameters(New ReportParameter() {p1})
    End Sub

    Private Sub ActualizarCampoVistaPrevia(ByVal NombreParametro As String, ByVal Valor As String)
        Dim p1 As New ReportParameter()
        p1.Name = NombreParametro
        p1.Values.Add(Valor)

        ' Targets the default form instance, so values persist between previews until overwritten.
        frmVistaPreviaExportacion.ReportViewer1.LocalReport.SetParameters(New ReportParameter() {p1})

        'para que se actualice el reporte tengo que hacer esto
        frmVistaPreviaExportacion.ReportViewer1.RefreshReport()
    End Sub

    Private Sub txt_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mitextbox As TextBox = CType(sender, TextBox)
        mitextbox.BackColor = Color.LightGreen
        ValorAnterior = mitextbox.Text

        'MUESTRO EL CAMPO QUE TENGO SELECCIONADO
        panelCampoSeleccionado.Visible = True
        Me.txtCampoSeleccionado.Text = mitextbox.Text
        Me.lblCampoSeleccionado.Text = mitextbox.AccessibleDescription
    End Sub

    Private Sub txt_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mitextbox As TextBox = CType(sender, TextBox)
        mitextbox.BackColor = Color.White
        ' Skips SetParameters when the text is unchanged, avoiding needless report work on every
        ' tab through the form.
        If ValorAnterior <> mitextbox.Text Then
            ActualizarCampo(mitextbox.Tag, mitextbox.Text)
        End If

        panelCampoSeleccionado.Visible = False
        Me.txtCampoSeleccionado.Text = ""
        Me.lblCampoSeleccionado.Text = ""
    End Sub

    Private Sub ActualizarCampos()
        For Each c As Control In Me.Controls
            If TypeOf c Is TextBox Then
                Me.ActualizarCampo(c.Tag, c.Text)
            End If
        Next
    End Sub

    Private Sub txt_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Enter acts as Tab, moving focus on and so firing txt_LostFocus for this box.
            SendKeys.Send(vbTab)
        ElseIf e.KeyCode = Keys.Escape Then
            End
        End If

        ' Keeps the selected-field panel in step with each keystroke.
        Me.txtCampoSeleccionado.Text = sender.text
    End Sub

    Private Sub control_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Non-text controls get only the Escape shortcut, which also ends the application.
        If e.KeyCode = Keys.Escape Then
            End
        End If
    End Sub


    Private Sub pictImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pictImprimir.Click
        Imprimir()
    End Sub

    Private Sub lblImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblImprimir.Click
        Imprimir()
    End Sub

    Private Sub Imprimir()
        ' Picture boxes and labels do not take focus, so clicking them leaves the current box's
        ' LostFocus unraised; resending every box ensures the last edit is printed.
        ActualizarCampos()

        ReportViewer1.PrintDialog()

    End Sub

    Private Sub VistaPrevia()
        For Each c As Control In Me.Controls
            If TypeOf c Is TextBox Then
                ' Blank fields are sent empty, so the reused preview does not keep an old value.
                If Trim(c.Text) <> "" Then
                    ActualizarCampoVistaPrevia(c.Tag, c.Text)
                Else
                    ActualizarCampoVistaPrevia(c.Tag, "")
                End If
            End If
        Next

        ' Shown modally, so this form waits until the preview is closed.
        frmVistaPreviaExportacion.ShowDialog()
    End Sub

    Private Sub pictVistaPrevia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pictVistaPrevia.Click
        VistaPrevia()
    End Sub

    Private Sub lblVistaPrevia_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblVistaPrevia.Click
        VistaPrevia()
    End Sub

    ''' <summary>
    ''' Each picture box and its label change colour together, whichever of the two the mouse is
    ''' over, so the pair reads as one button.
    ''' </summary>
    Private Sub pictVistaPrevia_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pictVistaPrevia.MouseLeave
        lblVistaPrevia.BackColor = Color.LightSteelBlue
        pictVistaPrevia.BackColor = Color.LightSteelBlue
    End Sub

    Private Sub pictVistaPrevia_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictVistaPrevia.MouseMove
        lblVistaPrevia.BackColor = Color.LightGreen
        pictVistaPrevia.BackColor = Color.LightGreen
    End Sub

    Private Sub lblVistaPrevia_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblVistaPrevia.MouseLeave
        lblVistaPrevia.BackColor = Color.LightSteelBlue
        pictVistaPrevia.BackColor = Color.LightSteelBlue
    End Sub

    Private Sub lblVistaPrevia_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblVistaPrevia.MouseMove
        lblVistaPrevia.BackColor = Color.LightGreen
        pictVistaPrevia.BackColor = Color.LightGreen
    End Sub

    ''' <summary>
    ''' Same paired highlighting for the print button as for the preview button above.
    ''' </summary>
    Private Sub pictImprimir_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pictImprimir.MouseLeave
        lblImprimir.BackColor = Color.LightSteelBlue
        pictImprimir.BackColor = Color.LightSteelBlue
    End Sub

    Private Sub pictImprimir_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictImprimir.MouseMove
        lblImprimir.BackColor = Color.LightGreen
        pictImprimir.BackColor = Color.LightGreen
    End Sub

    Private Sub lblImprimir_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblImprimir.MouseLeave
        lblImprimir.BackColor = Color.LightSteelBlue
        pictImprimir.BackColor = Color.LightSteelBlue

    End Sub

    Private Sub lblImprimir_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblImprimir.MouseMove
        lblImprimir.BackColor = Color.LightGreen
        pictImprimir.BackColor = Color.LightGreen
    End Sub
End Class
