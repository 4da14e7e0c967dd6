''' <summary>
''' Refreshes the export report viewer when the preview form loads.
''' </summary>
Public Class frmVistaPreviaExportacion

    Private Sub frmVistaPreviaExportacion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ReportViewer1.RefreshReport()

    End Sub
End Class
