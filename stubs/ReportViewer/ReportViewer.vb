' Stand-in for Microsoft's ReportViewer WinForms control, a renderer that no registry here serves:
' LocalReport loads the embedded RDLC and keeps the parameter values; the viewer draws each
' Textbox of the report body at its Top/Left, on screen and on the printer chosen.
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

Public Class ReportParameter
    Public Property Name As String
    Public ReadOnly Property Values As New Specialized.StringCollection
End Class

Public Class LocalReport
    Private c_ReportEmbeddedResource As String
    Private Definicion As XDocument
    Private ReadOnly Parametros As New Dictionary(Of String, ReportParameter)

    Public Property ReportEmbeddedResource As String
        Get
            Return c_ReportEmbeddedResource
        End Get
        <MethodImpl(MethodImplOptions.NoInlining)>
        Set(ByVal value As String)
            c_ReportEmbeddedResource = value
            Using Flujo As IO.Stream = Assembly.GetCallingAssembly().GetManifestResourceStream(value)
                Definicion = If(Flujo Is Nothing, Nothing, XDocument.Load(Flujo))
            End Using
        End Set
    End Property

    Private Function Elementos(ByVal Nombre As String) As IEnumerable(Of XElement)
        If Definicion Is Nothing Then
            Return New XElement() {}
        End If
        Return Definicion.Descendants().Where(Function(x) x.Name.LocalName = Nombre)
    End Function

    ''' <summary>
    ''' Keeps each value under its name; a name that the report does not define throws.
    ''' </summary>
    Public Sub SetParameters(ByVal Parameters As IEnumerable(Of ReportParameter))
        For Each p As ReportParameter In Parameters
            If Not Elementos("ReportParameter").Any(Function(x) CStr(x.Attribute("Name")) = p.Name) Then
                Throw New ArgumentException("An attempt was made to set a report parameter '" & p.Name & "' that is not defined in this report.")
            End If
            Parametros(p.Name) = p
        Next
    End Sub

    Public Function GetParameters() As Dictionary(Of String, ReportParameter)
        Return New Dictionary(Of String, ReportParameter)(Parametros)
    End Function

    ''' <summary>
    ''' Draws every Textbox at its Top/Left: a parameter's value for =Parameters!Name.Value, its
    ''' text otherwise.
    ''' </summary>
    Friend Sub Dibujar(ByVal g As Graphics)
        g.PageUnit = GraphicsUnit.Point
        Using Letra As New Font("Arial", 8)
            For Each Caja As XElement In Elementos("Textbox")
                Dim Valor As String = Caja.Descendants().First(Function(x) x.Name.LocalName = "Value").Value
                If Valor.StartsWith("=Parameters!") AndAlso Valor.EndsWith(".Value") Then
                    Dim p As ReportParameter = Nothing
                    Parametros.TryGetValue(Valor.Substring(12, Valor.Length - 18), p)
                    Valor = If(p Is Nothing OrElse p.Values.Count = 0, "", p.Values(0))
                End If
                g.DrawString(Valor, Letra, Brushes.Black, Medida(Caja, "Left"), Medida(Caja, "Top"))
            Next
        End Using
    End Sub

    Private Shared Function Medida(ByVal Caja As XElement, ByVal Nombre As String) As Single
        Dim Texto As String = Caja.Elements().First(Function(x) x.Name.LocalName = Nombre).Value
        Dim Unidades As New Dictionary(Of String, Single) From {{"pt", 1}, {"in", 72}, {"cm", 72 / 2.54}, {"mm", 72 / 25.4}, {"pc", 12}}
        Return Single.Parse(Texto.Substring(0, Texto.Length - 2), Globalization.CultureInfo.InvariantCulture) * Unidades(Texto.Substring(Texto.Length - 2))
    End Function
End Class

Public Class ReportViewer
    Inherits Control

    Public ReadOnly Property LocalReport As New LocalReport
    Public Property DocumentMapWidth As Integer

    Public Sub New()
        BackColor = Color.White
    End Sub

    Public Sub RefreshReport()
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        LocalReport.Dibujar(e.Graphics)
    End Sub

    ''' <summary>
    ''' Shows the print dialog and, on OK, prints the same drawing on the printer chosen.
    ''' </summary>
    Public Function PrintDialog() As DialogResult
        Using Dialogo As New PrintDialog, Documento As New PrintDocument
            Dialogo.Document = Documento
            Dim Resultado As DialogResult = Dialogo.ShowDialog()
            If Resultado = DialogResult.OK Then
                AddHandler Documento.PrintPage, Sub(s, e) LocalReport.Dibujar(e.Graphics)
                Documento.Print()
            End If
            Return Resultado
        End Using
    End Function
End Class
