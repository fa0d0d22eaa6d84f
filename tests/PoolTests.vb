Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports MySqlConnector
Imports Xunit

' Runs against the site that start.sh serves, as a browser pointed at it would: www.torneos.example
' goes to 127.0.0.1:8080, and the stand-in login.aspx signs the user in.
Public Class PoolTests
    ''' <summary>
    ''' Ticks give each run its own suffix, so user names and periods written by earlier runs never
    ''' collide with this one; Filas swaps "$" for it in queries and back in results, which keeps
    ''' the expected strings fixed.
    ''' </summary>
    Private ReadOnly Cliente As HttpClient
    Private ReadOnly Sufijo As String = DateTime.Now.Ticks.ToString()

    Public Sub New()
        Dim handler As New SocketsHttpHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}
        handler.ConnectCallback = Function(c, t) New ValueTask(Of Stream)(New Sockets.TcpClient("127.0.0.1", 8080).GetStream())
        Cliente = New HttpClient(handler) With {.BaseAddress = New Uri("http://www.torneos.example/")}
    End Sub

    Private Function Entrar() As String
        ' Only the session cookie this request sets matters, so the response is dropped; the next
        ' GET then returns the form instead of a redirect.
        Cliente.GetAsync("login.aspx?Pagina=pool.aspx&Usuario=ana").Result.Dispose()
        Return Cliente.GetStringAsync("pool.aspx").Result
    End Function

    ' Posts the form as the browser does, with the hidden fields of the page given.
    Private Function Enviar(pagina As String, boton As String, pool As String, periodo As String) As String
        Dim campos As New Dictionary(Of String, String) From {{"txt_Pool", pool}, {"txt_Periodo", periodo}, {boton, boton}}
        ' Copies the double-underscore hidden fields (such as view state) from the page, so
        ' repeated posts built from the same page all send its original values.
        For Each m As Match In Regex.Matches(pagina, "name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            campos(m.Groups(1).Value) = m.Groups(2).Value
        Next
        Return Cliente.PostAsync("pool.aspx", New FormUrlEncodedContent(campos)).Result.Content.ReadAsStringAsync().Result
    End Function

    Private Function Filas(sql As String) As String
        Using cn As New MySqlConnection("Server=localhost;Database=BBO;User ID=bbo;Password=bbo")
            cn.Open()
            ' Only the first two columns are read, joined as "col0=col1 " with a trailing space,
            ' so an empty result compares equal to "".
            Dim lector = New MySqlCommand(sql.Replace("$", Sufijo), cn).ExecuteReader()
            Dim texto As String = ""
            While lector.Read()
                texto &= lector(0) & "=" & lector(1) & " "
            End While
            Return texto.Replace(Sufijo, "$")
        End Using
    End Function

    <Fact>
    Public Sub Sin_sesion_va_al_login_y_vuelve_al_formulario()
        Dim r = Cliente.GetAsync("pool.aspx").Result
        ' Auto-redirect is off, so the 302 and its Location can be checked directly.
        Assert.Equal(HttpStatusCode.Found, r.StatusCode)
        Assert.Equal("http://www.torneos.example/login.aspx?Pagina=pool.aspx", r.Headers.Location.ToString())
        Dim html = Entrar()
        Assert.Contains("txt_Pool", html)
        Assert.Contains("txt_Periodo", html)
        Assert.Contains("btn_Aceptar", html)
    End Sub

    <Fact>
    Public Sub Aceptar_puntua_la_primera_mano_suma_y_totaliza()
        Dim lineas = {"nt|", "nt|", "^B1|^Exa$|^Jxb$", "^B1|^Exc$|^Jxd$", "otra", "",
                      "^B1|^Ea$|^Jb$", "^B2|^Ec$|^Jd$", "^B3|^Ee$|^Jf$", "^B4|^Eg$|^Jh$", "^B5|^Ei$|^Jj$",
                      "^B6|^Ek$|^Jl$", "^B10|^Em$|^Jn$", "^B11|^Eo$|^Jp$",
                      "nt|", "^B1|^Eya$|^Jyb$", "^B1|^Eyc$|^Jyd$", "^B1|^Eye$|^Jyf$"}
        ' The relative path climbs from the test output folder to src/BBO, where the site reads
        ' Archivo.lin.
        Directory.CreateDirectory("../../../../src/BBO")
        File.WriteAllLines("../../../../src/BBO/Archivo.lin", lineas.Select(Function(l) l.Replace("$", Sufijo)))
        Dim pagina = Entrar()

        Enviar(pagina, "btn_Aceptar", "p1", "x" & Sufijo)
        Enviar(pagina, "btn_Aceptar", "p2", "x" & Sufijo)
        Enviar(pagina, "btn_Aceptar", "p1", "y" & Sufijo)

        ' The rows ordered by user must match these points for period x, listed in pairs.
        Assert.Equal("a$=20 b$=20 c$=14 d$=14 e$=10 f$=10 g$=8 h$=8 i$=6 j$=6 k$=4 l$=4 m$=4 n$=4 o$=0 p$=0 ", Filas("SELECT Usuario, Puntos FROM Puntos WHERE Periodo = 'x$' ORDER BY Usuario"))
        ' 30 is a's 20 under period x plus 10 from its other Puntos rows.
        Assert.Equal("a$=30 b$=30 ", Filas("SELECT Usuario, Puntos FROM Total WHERE Usuario IN ('a$', 'b$') ORDER BY Usuario"))
        ' Users from lines whose names start with x or y must receive no points.
        Assert.Equal("", Filas("SELECT Usuario, Puntos FROM Puntos WHERE Usuario LIKE 'x_$' OR Usuario LIKE 'y_$'"))

        ' Repeating pool p1 with period x breaks the unique key, and the database message appears
        ' in lbl_mensaje.
        Assert.Contains("<span id=""lbl_mensaje"">Duplicate entry", Enviar(pagina, "btn_Aceptar", "p1", "x" & Sufijo))
        ' The failed insert leaves a's points unchanged.
        Assert.Equal("a$=20 ", Filas("SELECT Usuario, Puntos FROM Puntos WHERE Periodo = 'x$' AND Usuario = 'a$'"))
    End Sub

    <Fact>
    Public Sub Cancelar_no_registra_nada()
        Enviar(Entrar(), "btn_Cancelar", "c" & Sufijo, "z")
        ' Cancel must not add a Torneo row for this pool.
        Assert.Equal("", Filas("SELECT Pool, Periodo FROM Torneo WHERE Pool = 'c$'"))
    End Sub
End Class
