''' <summary>
''' Demonstrates the Reporte helpers on a page: Mostrar first stores the options text in session,
''' where Reporte.opciones reads it by name. It then shows the chosen option, the logo image URL and
''' the cabecera item value, HTML-encoded, in resultado.
''' </summary>
Public Class Demo : Inherits System.Web.UI.Page

    Protected opciones, nombre, cabecera As TextBox
    Protected enviar As BotonImagen
    Protected resultado As Label

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        If Not IsPostBack Then enviar.Enabled = True
    End Sub

    Protected Sub Mostrar(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)
        Session("samm_opcionReporte") = opciones.Text
        Dim items As New ReportItems From {{"cabecera", New ReportItem With {.Value = cabecera.Text}}}
        resultado.Text = System.Web.HttpUtility.HtmlEncode("opcion=" & Reporte.opciones(nombre.Text) &
            " imagen=" & Reporte.imagen("logo") & " cabecera=" & Reporte.GetItemValue(items, "cabecera"))
    End Sub

End Class
