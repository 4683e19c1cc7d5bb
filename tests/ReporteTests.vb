Public Class ReporteTests

    Private Shared Sub Sesion(opcion As Object)
        Dim ctx As New HttpContext(New HttpRequest("", "http://sitio:8080/x.aspx", ""), New HttpResponse(New IO.StringWriter()))
        SessionState.SessionStateUtility.AddHttpSessionStateToContext(ctx, New SessionState.HttpSessionStateContainer("s",
            New SessionState.SessionStateItemCollection(), New HttpStaticObjectsCollection(), 20, True,
            HttpCookieMode.UseCookies, SessionState.SessionStateMode.InProc, False))
        ' Nothing leaves the key unset instead of storing a null value.
        If opcion IsNot Nothing Then ctx.Session("samm_opcionReporte") = opcion
        HttpContext.Current = ctx
    End Sub

    ''' <summary>
    ''' The option string holds pipe-separated name.value pairs, so "tipo" in "orden.2|tipo.5" gives
    ''' "5"; a missing session value, an empty string or an absent name each give "-1".
    ''' </summary>
    <Theory>
    <InlineData("orden.2|tipo.5", "tipo", "5")>
    <InlineData(Nothing, "tipo", "-1")>
    <InlineData("", "tipo", "-1")>
    <InlineData("orden.2|tipo.5", "fecha", "-1")>
    Public Sub Opciones(sesionValor As String, nombre As String, esperado As String)
        Sesion(sesionValor)
        Assert.Equal(esperado, Reporte.opciones(nombre))
    End Sub

    <Fact>
    Public Sub ImagenUsaEsquemaHostYPuerto()
        Sesion(Nothing)
        Assert.Equal("http://sitio:8080/images/reportes/logo.jpg", Reporte.imagen("logo"))
    End Sub

    <Fact>
    Public Sub GetItemValueGuardaElPrimerValorDeLaPeticion()
        Sesion(Nothing)
        Dim items As New ReportItems From {{"cabecera", New ReportItem With {.Value = "OT 7"}}}
        Assert.Equal("OT 7", Reporte.GetItemValue(items, "cabecera"))
        items("cabecera").Value = "OT 8"
        Assert.Equal("OT 7", Reporte.GetItemValue(items, "cabecera"))
        ' A new context drops the value kept for the first request, so the changed item OT 8 is
        ' read. Within one context the first value, OT 7, stays.
        Sesion(Nothing)
        Assert.Equal("OT 8", Reporte.GetItemValue(items, "cabecera"))
    End Sub

End Class
