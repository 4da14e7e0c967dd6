' Reads the folder number and subregime from the command line into the shared Sistema instance. It
' then loads the "INTERNOS" connection, which must be SQL, and opens the import or export report
' form.
Imports BaseDatos
Imports Alpha.DamNet
Imports System.Reflection
Module Main
    Public Function Main(ByVal CmdArgs() As String) As Integer
        Try
            'Aqui me mandan los parametros y me cargan el sistema
            sistema.getInstancia.NroCarpeta = CmdArgs(0)
            sistema.getInstancia.Subregimen = CmdArgs(1)
            Dim DamNet As New DamNetMain
            Dim DatosInternos As DatosConexionNet = DamNet.getDatosConexion("INTERNOS")
            If DatosInternos IsNot Nothing AndAlso DatosInternos.Tipo = Tipos.SQL Then
                sistema.getInstancia.ConnectionString = DatosInternos.ConnectionStringNet
                ' Must run after ConnectionString is set, because it does nothing without one.
                sistema.getInstancia.ChequearSubRegimen()
                'Muestro el Formulario de Selecion del reporte
                If sistema.getInstancia.EsImportacion Then
                    frmImportacion.ShowDialog()
                Else
                    frmExportacion.ShowDialog()
                End If
            Else
                MsgBox("No se encontro INTERNOS, o el tipo no es SQL")
                Return 0
            End If
            Return 0
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        ' Every path returns 0, including errors.
        Return 0
    End Function


End Module
