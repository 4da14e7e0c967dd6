<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportacion
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportacion))
        Me.lblVistaPrevia = New System.Windows.Forms.Label()
        Me.pictVistaPrevia = New System.Windows.Forms.PictureBox()
        Me.lblImprimir = New System.Windows.Forms.Label()
        Me.pictImprimir = New System.Windows.Forms.PictureBox()
        Me.panelCampoSeleccionado = New System.Windows.Forms.Panel()
        Me.txtCampoSeleccionado = New System.Windows.Forms.TextBox()
        Me.lblCampoSeleccionado = New System.Windows.Forms.Label()
        Me.ReportViewer1 = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtOrdenInterna = New System.Windows.Forms.TextBox()
        Me.txtOrdenExterna = New System.Windows.Forms.TextBox()
        Me.txtFechaInicioOperacion = New System.Windows.Forms.TextBox()
        Me.txtFechaFinalizacion = New System.Windows.Forms.TextBox()
        Me.txtCliente = New System.Windows.Forms.TextBox()
        Me.txtOrdenCompra = New System.Windows.Forms.TextBox()
        Me.txtProveedor = New System.Windows.Forms.TextBox()
        Me.txtVaporAvion = New System.Windows.Forms.TextBox()
        Me.txtBLNro = New System.Windows.Forms.TextBox()
        Me.txtEntrada = New System.Windows.Forms.TextBox()
        Me.txtGiro = New System.Windows.Forms.TextBox()
        Me.txtVencimientoANA = New System.Windows.Forms.TextBox()
        Me.txtSeguridadElectrica = New System.Windows.Forms.TextBox()
        Me.txtSIMELA = New System.Windows.Forms.TextBox()
        Me.txtGastosDirectos = New System.Windows.Forms.TextBox()
        Me.txtFlete = New System.Windows.Forms.TextBox()
        Me.txtAdelantoComisionista = New System.Windows.Forms.TextBox()
        Me.txtFactura1 = New System.Windows.Forms.TextBox()
        Me.txtFactura2 = New System.Windows.Forms.TextBox()
        Me.txtFactura3 = New System.Windows.Forms.TextBox()
        Me.txtFecha = New System.Windows.Forms.TextBox()
        Me.txtObservaciones = New System.Windows.Forms.TextBox()
        CType(Me.pictVistaPrevia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pictImprimir, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelCampoSeleccionado.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblVistaPrevia
        '
        Me.lblVistaPrevia.AutoSize = True
        Me.lblVistaPrevia.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblVistaPrevia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblVistaPrevia.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVistaPrevia.Location = New System.Drawing.Point(3, 73)
        Me.lblVistaPrevia.Name = "lblVistaPrevia"
        Me.lblVistaPrevia.Size = New System.Drawing.Size(85, 20)
        Me.lblVistaPrevia.TabIndex = 118
        Me.lblVistaPrevia.Text = "Vista Previa"
        '
        'pictVistaPrevia
        '
        Me.pictVistaPrevia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictVistaPrevia.Image = CType(resources.GetObject("pictVistaPrevia.Image"), System.Drawing.Image)
        Me.pictVistaPrevia.Location = New System.Drawing.Point(12, 12)
        Me.pictVistaPrevia.Name = "pictVistaPrevia"
        Me.pictVistaPrevia.Size = New System.Drawing.Size(65, 61)
        Me.pictVistaPrevia.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictVistaPrevia.TabIndex = 117
        Me.pictVistaPrevia.TabStop = False
        '
        'lblImprimir
        '
        Me.lblImprimir.AutoSize = True
        Me.lblImprimir.BackColor = System.Drawing.Color.LightSteelBlue
        Me.lblImprimir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblImprimir.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImprimir.Location = New System.Drawing.Point(116, 70)
        Me.lblImprimir.Name = "lblImprimir"
        Me.lblImprimir.Size = New System.Drawing.Size(64, 20)
        Me.lblImprimir.TabIndex = 116
        Me.lblImprimir.Text = "Imprimir"
        '
        'pictImprimir
        '
        Me.pictImprimir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pictImprimir.Image = CType(resources.GetObject("pictImprimir.Image"), System.Drawing.Image)
        Me.pictImprimir.Location = New System.Drawing.Point(116, 9)
        Me.pictImprimir.Name = "pictImprimir"
        Me.pictImprimir.Size = New System.Drawing.Size(63, 61)
        Me.pictImprimir.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pictImprimir.TabIndex = 115
        Me.pictImprimir.TabStop = False
        '
        'panelCampoSeleccionado
        '
        Me.panelCampoSeleccionado.Controls.Add(Me.txtCampoSeleccionado)
        Me.panelCampoSeleccionado.Controls.Add(Me.lblCampoSeleccionado)
        Me.panelCampoSeleccionado.Location = New System.Drawing.Point(196, 9)
        Me.panelCampoSeleccionado.Name = "panelCampoSeleccionado"
        Me.panelCampoSeleccionado.Size = New System.Drawing.Size(333, 89)
        Me.panelCampoSeleccionado.TabIndex = 223
        Me.panelCampoSeleccionado.Visible = False
        '
        'txtCampoSeleccionado
        '
        Me.txtCampoSeleccionado.Location = New System.Drawing.Point(6, 26)
        Me.txtCampoSeleccionado.Multiline = True
        Me.txtCampoSeleccionado.Name = "txtCampoSeleccionado"
        Me.txtCampoSeleccionado.Size = New System.Drawing.Size(320, 58)
        Me.txtCampoSeleccionado.TabIndex = 218
        '
        'lblCampoSeleccionado
        '
        Me.lblCampoSeleccionado.AutoSize = True
        Me.lblCampoSeleccionado.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCampoSeleccionado.ForeColor = System.Drawing.Color.Lime
        Me.lblCampoSeleccionado.Location = New System.Drawing.Point(3, 7)
        Me.lblCampoSeleccionado.Name = "lblCampoSeleccionado"
        Me.lblCampoSeleccionado.Size = New System.Drawing.Size(36, 16)
        Me.lblCampoSeleccionado.TabIndex = 220
        Me.lblCampoSeleccionado.Text = "......."
        '
        'ReportViewer1
        '
        Me.ReportViewer1.DocumentMapWidth = 21
        Me.ReportViewer1.LocalReport.ReportEmbeddedResource = "GeneracionReportesFenrinex.Exportacion.rdlc"
        Me.ReportViewer1.Location = New System.Drawing.Point(535, 12)
        Me.ReportViewer1.Name = "ReportViewer1"
        Me.ReportViewer1.Size = New System.Drawing.Size(28, 30)
        Me.ReportViewer1.TabIndex = 224
        Me.ReportViewer1.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 108)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(551, 560)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 225
        Me.PictureBox1.TabStop = False
        '
        'txtOrdenInterna
        '
        Me.txtOrdenInterna.AccessibleDescription = "N° DE ORDEN INTERNA"
        Me.txtOrdenInterna.Location = New System.Drawing.Point(106, 117)
        Me.txtOrdenInterna.Name = "txtOrdenInterna"
        Me.txtOrdenInterna.Size = New System.Drawing.Size(186, 20)
        Me.txtOrdenInterna.TabIndex = 226
        Me.txtOrdenInterna.Tag = "OrdenInterna"
        '
        'txtOrdenExterna
        '
        Me.txtOrdenExterna.AccessibleDescription = "N° DE ORDEN EXTERNA"
        Me.txtOrdenExterna.Location = New System.Drawing.Point(380, 117)
        Me.txtOrdenExterna.Name = "txtOrdenExterna"
        Me.txtOrdenExterna.Size = New System.Drawing.Size(176, 20)
        Me.txtOrdenExterna.TabIndex = 227
        Me.txtOrdenExterna.Tag = "OrdenExterna"
        '
        'txtFechaInicioOperacion
        '
        Me.txtFechaInicioOperacion.AccessibleDescription = "FECHA DE INICIO DE OPERACION"
        Me.txtFechaInicioOperacion.Location = New System.Drawing.Point(151, 147)
        Me.txtFechaInicioOperacion.Name = "txtFechaInicioOperacion"
        Me.txtFechaInicioOperacion.Size = New System.Drawing.Size(175, 20)
        Me.txtFechaInicioOperacion.TabIndex = 228
        Me.txtFechaInicioOperacion.Tag = "FechaInicioOperacion"
        '
        'txtFechaFinalizacion
        '
        Me.txtFechaFinalizacion.AccessibleDescription = "FECHA FINALIZACION"
        Me.txtFechaFinalizacion.Location = New System.Drawing.Point(419, 148)
        Me.txtFechaFinalizacion.Name = "txtFechaFinalizacion"
        Me.txtFechaFinalizacion.Size = New System.Drawing.Size(128, 20)
        Me.txtFechaFinalizacion.TabIndex = 229
        Me.txtFechaFinalizacion.Tag = "FechaFinalizacion"
        '
        'txtCliente
        '
        Me.txtCliente.AccessibleDescription = "CLIENTE"
        Me.txtCliente.Location = New System.Drawing.Point(90, 179)
        Me.txtCliente.Name = "txtCliente"
        Me.txtCliente.Size = New System.Drawing.Size(466, 20)
        Me.txtCliente.TabIndex = 230
        Me.txtCliente.Tag = "Cliente"
        '
        'txtOrdenCompra
        '
        Me.txtOrdenCompra.AccessibleDescription = "ORDEN DE COMPRA"
        Me.txtOrdenCompra.Location = New System.Drawing.Point(26, 213)
        Me.txtOrdenCompra.Multiline = True
        Me.txtOrdenCompra.Name = "txtOrdenCompra"
        Me.txtOrdenCompra.Size = New System.Drawing.Size(520, 37)
        Me.txtOrdenCompra.TabIndex = 231
        Me.txtOrdenCompra.Tag = "OrdenCompra"
        '
        'txtProveedor
        '
        Me.txtProveedor.AccessibleDescription = "PROVEEDOR"
        Me.txtProveedor.Location = New System.Drawing.Point(26, 262)
        Me.txtProveedor.Multiline = True
        Me.txtProveedor.Name = "txtProveedor"
        Me.txtProveedor.Size = New System.Drawing.Size(520, 35)
        Me.txtProveedor.TabIndex = 232
        Me.txtProveedor.Tag = "Proveedor"
        '
        'txtVaporAvion
        '
        Me.txtVaporAvion.AccessibleDescription = "VAPOR/AVION"
        Me.txtVaporAvion.Location = New System.Drawing.Point(118, 302)
        Me.txtVaporAvion.Name = "txtVaporAvion"
        Me.txtVaporAvion.Size = New System.Drawing.Size(240, 20)
        Me.txtVaporAvion.TabIndex = 233
        Me.txtVaporAvion.Tag = "VaporAvion"
        '
        'txtBLNro
        '
        Me.txtBLNro.AccessibleDescription = "B/L NRO"
        Me.txtBLNro.Location = New System.Drawing.Point(419, 303)
        Me.txtBLNro.Name = "txtBLNro"
        Me.txtBLNro.Size = New System.Drawing.Size(128, 20)
        Me.txtBLNro.TabIndex = 234
        Me.txtBLNro.Tag = "BLNro"
        '
        'txtEntrada
        '
        Me.txtEntrada.AccessibleDescription = "ENTRADA"
        Me.txtEntrada.Location = New System.Drawing.Point(119, 323)
        Me.txtEntrada.Name = "txtEntrada"
        Me.txtEntrada.Size = New System.Drawing.Size(239, 20)
        Me.txtEntrada.TabIndex = 235
        Me.txtEntrada.Tag = "Entrada"
        '
        'txtGiro
        '
        Me.txtGiro.AccessibleDescription = "GIRO"
        Me.txtGiro.Location = New System.Drawing.Point(403, 324)
        Me.txtGiro.Name = "txtGiro"
        Me.txtGiro.Size = New System.Drawing.Size(147, 20)
        Me.txtGiro.TabIndex = 236
        Me.txtGiro.Tag = "Giro"
        '
        'txtVencimientoANA
        '
        Me.txtVencimientoANA.AccessibleDescription = "VENCIMIENTO A.N.A"
        Me.txtVencimientoANA.Location = New System.Drawing.Point(156, 346)
        Me.txtVencimientoANA.Name = "txtVencimientoANA"
        Me.txtVencimientoANA.Size = New System.Drawing.Size(394, 20)
        Me.txtVencimientoANA.TabIndex = 237
        Me.txtVencimientoANA.Tag = "VencimientoANA"
        '
        'txtSeguridadElectrica
        '
        Me.txtSeguridadElectrica.AccessibleDescription = "SEGURIDAD ELECTRICA"
        Me.txtSeguridadElectrica.Location = New System.Drawing.Point(177, 391)
        Me.txtSeguridadElectrica.Name = "txtSeguridadElectrica"
        Me.txtSeguridadElectrica.Size = New System.Drawing.Size(373, 20)
        Me.txtSeguridadElectrica.TabIndex = 239
        Me.txtSeguridadElectrica.Tag = "SeguridadElectrica"
        '
        'txtSIMELA
        '
        Me.txtSIMELA.AccessibleDescription = "SIMELA"
        Me.txtSIMELA.Location = New System.Drawing.Point(93, 415)
        Me.txtSIMELA.Name = "txtSIMELA"
        Me.txtSIMELA.Size = New System.Drawing.Size(459, 20)
        Me.txtSIMELA.TabIndex = 242
        Me.txtSIMELA.Tag = "Simela"
        '
        'txtGastosDirectos
        '
        Me.txtGastosDirectos.AccessibleDescription = "GASTOS DIRECTOS"
        Me.txtGastosDirectos.Location = New System.Drawing.Point(151, 445)
        Me.txtGastosDirectos.Name = "txtGastosDirectos"
        Me.txtGastosDirectos.Size = New System.Drawing.Size(205, 20)
        Me.txtGastosDirectos.TabIndex = 243
        Me.txtGastosDirectos.Tag = "GastosDirectos"
        '
        'txtFlete
        '
        Me.txtFlete.AccessibleDescription = "FLETE"
        Me.txtFlete.Location = New System.Drawing.Point(410, 447)
        Me.txtFlete.Name = "txtFlete"
        Me.txtFlete.Size = New System.Drawing.Size(142, 20)
        Me.txtFlete.TabIndex = 244
        Me.txtFlete.Tag = "Flete"
        '
        'txtAdelantoComisionista
        '
        Me.txtAdelantoComisionista.AccessibleDescription = "ADELANTO COMISIONISTA"
        Me.txtAdelantoComisionista.Location = New System.Drawing.Point(187, 468)
        Me.txtAdelantoComisionista.Name = "txtAdelantoComisionista"
        Me.txtAdelantoComisionista.Size = New System.Drawing.Size(365, 20)
        Me.txtAdelantoComisionista.TabIndex = 245
        Me.txtAdelantoComisionista.Tag = "AdelantoComisionista"
        '
        'txtFactura1
        '
        Me.txtFactura1.AccessibleDescription = "FACTURA N°"
        Me.txtFactura1.Location = New System.Drawing.Point(106, 495)
        Me.txtFactura1.Name = "txtFactura1"
        Me.txtFactura1.Size = New System.Drawing.Size(94, 20)
        Me.txtFactura1.TabIndex = 246
        Me.txtFactura1.Tag = "Factura1"
        '
        'txtFactura2
        '
        Me.txtFactura2.AccessibleDescription = "FACTURA N°"
        Me.txtFactura2.Location = New System.Drawing.Point(238, 495)
        Me.txtFactura2.Name = "txtFactura2"
        Me.txtFactura2.Size = New System.Drawing.Size(60, 20)
        Me.txtFactura2.TabIndex = 247
        Me.txtFactura2.Tag = "Factura2"
        '
        'txtFactura3
        '
        Me.txtFactura3.AccessibleDescription = "FACTURA N°"
        Me.txtFactura3.Location = New System.Drawing.Point(338, 494)
        Me.txtFactura3.Name = "txtFactura3"
        Me.txtFactura3.Size = New System.Drawing.Size(64, 20)
        Me.txtFactura3.TabIndex = 248
        Me.txtFactura3.Tag = "Factura3"
        '
        'txtFecha
        '
        Me.txtFecha.AccessibleDescription = "FECHA"
        Me.txtFecha.Location = New System.Drawing.Point(449, 496)
        Me.txtFecha.Name = "txtFecha"
        Me.txtFecha.Size = New System.Drawing.Size(101, 20)
        Me.txtFecha.TabIndex = 249
        Me.txtFecha.Tag = "Fecha"
        '
        'txtObservaciones
        '
        Me.txtObservaciones.AccessibleDescription = "OBSERVACIONES"
        Me.txtObservaciones.Location = New System.Drawing.Point(26, 544)
        Me.txtObservaciones.Multiline = True
        Me.txtObservaciones.Name = "txtObservaciones"
        Me.txtObservaciones.Size = New System.Drawing.Size(524, 93)
        Me.txtObservaciones.TabIndex = 250
        Me.txtObservaciones.Tag = "Observaciones"
        '
        'frmExportacion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSlateGray
        Me.ClientSize = New System.Drawing.Size(568, 674)
        Me.Controls.Add(Me.txtObservaciones)
        Me.Controls.Add(Me.txtFecha)
        Me.Controls.Add(Me.txtFactura3)
        Me.Controls.Add(Me.txtFactura2)
        Me.Controls.Add(Me.txtFactura1)
        Me.Controls.Add(Me.txtAdelantoComisionista)
        Me.Controls.Add(Me.txtFlete)
        Me.Controls.Add(Me.txtGastosDirectos)
        Me.Controls.Add(Me.txtSIMELA)
        Me.Controls.Add(Me.txtSeguridadElectrica)
        Me.Controls.Add(Me.txtVencimientoANA)
        Me.Controls.Add(Me.txtGiro)
        Me.Controls.Add(Me.txtEntrada)
        Me.Controls.Add(Me.txtBLNro)
        Me.Controls.Add(Me.txtVaporAvion)
        Me.Controls.Add(Me.txtProveedor)
        Me.Controls.Add(Me.txtOrdenCompra)
        Me.Controls.Add(Me.txtCliente)
        Me.Controls.Add(Me.txtFechaFinalizacion)
        Me.Controls.Add(Me.txtFechaInicioOperacion)
        Me.Controls.Add(Me.txtOrdenExterna)
        Me.Controls.Add(Me.txtOrdenInterna)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ReportViewer1)
        Me.Controls.Add(Me.panelCampoSeleccionado)
        Me.Controls.Add(Me.lblVistaPrevia)
        Me.Controls.Add(Me.pictVistaPrevia)
        Me.Controls.Add(Me.lblImprimir)
        Me.Controls.Add(Me.pictImprimir)
        Me.Name = "frmExportacion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exportacion (Version 2.2 - 14/07/2014)"
        CType(Me.pictVistaPrevia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pictImprimir, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelCampoSeleccionado.ResumeLayout(False)
        Me.panelCampoSeleccionado.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblVistaPrevia As System.Windows.Forms.Label
    Friend WithEvents pictVistaPrevia As System.Windows.Forms.PictureBox
    Friend WithEvents lblImprimir As System.Windows.Forms.Label
    Friend WithEvents pictImprimir As System.Windows.Forms.PictureBox
    Friend WithEvents panelCampoSeleccionado As System.Windows.Forms.Panel
    Friend WithEvents txtCampoSeleccionado As System.Windows.Forms.TextBox
    Friend WithEvents lblCampoSeleccionado As System.Windows.Forms.Label
    Friend WithEvents ReportViewer1 As Microsoft.Reporting.WinForms.ReportViewer
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtOrdenInterna As System.Windows.Forms.TextBox
    Friend WithEvents txtOrdenExterna As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaInicioOperacion As System.Windows.Forms.TextBox
    Friend WithEvents txtFechaFinalizacion As System.Windows.Forms.TextBox
    Friend WithEvents txtCliente As System.Windows.Forms.TextBox
    Friend WithEvents txtOrdenCompra As System.Windows.Forms.TextBox
    Friend WithEvents txtProveedor As System.Windows.Forms.TextBox
    Friend WithEvents txtVaporAvion As System.Windows.Forms.TextBox
    Friend WithEvents txtBLNro As System.Windows.Forms.TextBox
    Friend WithEvents txtEntrada As System.Windows.Forms.TextBox
    Friend WithEvents txtGiro As System.Windows.Forms.TextBox
    Friend WithEvents txtVencimientoANA As System.Windows.Forms.TextBox
    Friend WithEvents txtSeguridadElectrica As System.Windows.Forms.TextBox
    Friend WithEvents txtSIMELA As System.Windows.Forms.TextBox
    Friend WithEvents txtGastosDirectos As System.Windows.Forms.TextBox
    Friend WithEvents txtFlete As System.Windows.Forms.TextBox
    Friend WithEvents txtAdelantoComisionista As System.Windows.Forms.TextBox
    Friend WithEvents txtFactura1 As System.Windows.Forms.TextBox
    Friend WithEvents txtFactura2 As System.Windows.Forms.TextBox
    Friend WithEvents txtFactura3 As System.Windows.Forms.TextBox
    Friend WithEvents txtFecha As System.Windows.Forms.TextBox
    Friend WithEvents txtObservaciones As System.Windows.Forms.TextBox
End Class
