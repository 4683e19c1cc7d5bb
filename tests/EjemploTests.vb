' Starts the example with the README's command and stops what it started when the tests end.
Public Class Servidor : Implements IDisposable

    ''' <summary>
    ''' The cookie container keeps the session cookie between requests, so session state set by one
    ''' postback is still there on later requests; relative paths resolve under the demo folder.
    ''' </summary>
    Public ReadOnly Cliente As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {
        .BaseAddress = New Uri("http://127.0.0.1:8080/modulos/demo/")}
    Private ReadOnly proceso As Process

    Public Sub New()
        ' The working directory is four levels above the test binaries' folder, which is where
        ' example/serve is looked up.
        proceso = Process.Start(New ProcessStartInfo("bash", "example/serve") With {.UseShellExecute = False,
            .WorkingDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../..")})
        ' Polls Default.aspx once a second for up to 120 tries; while the server is not yet
        ' listening, .Result throws an AggregateException, which is ignored until a success status
        ' arrives.
        For i = 1 To 120
            Try
                If Cliente.GetAsync("Default.aspx").Result.IsSuccessStatusCode Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        ' The process is killed before throwing so a failed start leaves nothing running, since a
        ' constructor that throws yields no fixture to dispose later.
        Dispose()
        Throw New TimeoutException("example/serve")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' kill sends its default signal to the bash process; the second wait makes sure it has
        ' exited before the fixture is gone.
        Process.Start("kill", proceso.Id.ToString()).WaitForExit()
        proceso.WaitForExit()
    End Sub

End Class

''' <summary>
''' IClassFixture shares one Servidor among all tests in this class, so the server starts only once.
''' </summary>
Public Class EjemploTests : Implements IClassFixture(Of Servidor)

    Private ReadOnly cliente As HttpClient

    Public Sub New(servidor As Servidor)
        cliente = servidor.Cliente
    End Sub

    Private Function Pagina() As String
        ' Decoding turns encoded characters, such as the apostrophes inside the onclick and
        ' onmouseover handlers, back into plain text the assertions can match.
        Return WebUtility.HtmlDecode(cliente.GetStringAsync("Default.aspx").Result)
    End Function

    Private Shared Function Etiqueta(html As String, id As String) As String
        ' Gives the first input tag whose id attribute equals id, or an empty string if there is
        ' none; id goes into the pattern unescaped.
        Return Regex.Match(html, "<input [^>]*id=""" & id & """[^>]*>").Value
    End Function

    ''' <summary>
    ''' Simulates an image-button click. The name.x and name.y coordinates are how ASP.NET tells
    ''' which image button was pressed, and the hidden __VIEWSTATE and __EVENTVALIDATION are copied
    ''' from a freshly loaded page so the postback validates.
    ''' </summary>
    Private Function Clic(boton As String, opciones As String, nombre As String, cabecera As String) As String
        Dim html = Pagina()
        Dim datos As New Dictionary(Of String, String) From {{"opciones", opciones}, {"nombre", nombre},
            {"cabecera", cabecera}, {boton & ".x", "3"}, {boton & ".y", "4"}}
        For Each campo In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' A missing hidden field is posted as an empty string, because a failed match has an
            ' empty group value.
            datos(campo) = Regex.Match(Etiqueta(html, campo), "value=""([^""]*)").Groups(1).Value
        Next
        Return cliente.PostAsync("Default.aspx", New FormUrlEncodedContent(datos)).Result.Content.ReadAsStringAsync().Result
    End Function

    <Fact>
    Public Sub BotonesSeDibujan()
        Dim html = Pagina()
        Dim guardar = Etiqueta(html, "guardar")
        Assert.Contains("title=""Guardar los cambios""", guardar)
        Assert.Contains("onmouseover=""MM_swapImage('guardar','','../../img/botones_rol/guardar.gif',1);""", guardar)
        Assert.Contains("onmouseout=""MM_swapImgRestore();""", guardar)
        Assert.Contains("onclick=""return custompb('datos','guardar','guardar');""", guardar)
        Assert.Contains("title=""buscar""", Etiqueta(html, "buscar"))
        Dim borrar = Etiqueta(html, "borrar")
        Assert.Contains("src=""../../img/botones_dis/borrar.gif""", borrar)
        Assert.Contains("cursor:default", borrar)
        Assert.DoesNotContain("onmouse", borrar)
    End Sub

    <Fact>
    Public Sub ClicMuestraElReporte()
        Assert.Contains("opcion=5 imagen=http://127.0.0.1:8080/images/reportes/logo.jpg cabecera=OT 9",
            Clic("guardar", "orden.2|tipo.5", "tipo", "OT 9"))
        ' A new request shows OT 10 rather than the OT 9 kept from the earlier request.
        Assert.Contains("cabecera=OT 10", Clic("guardar", "orden.2|tipo.5", "tipo", "OT 10"))
    End Sub

    <Fact>
    Public Sub ClicEnBotonDeshabilitadoAlInicioNoEnviaNada()
        Assert.Equal("", Clic("enviar", "orden.2", "orden", "OT 1"))
    End Sub

End Class
