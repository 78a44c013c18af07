''' <summary>
''' What the tests share: a folder of their own, a web server on 127.0.0.1 and a wait that keeps the
''' window's messages going.
''' </summary>
Friend Module Ayudas

    Function CarpetaNueva() As String
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "commander-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(carpeta)
        Return carpeta
    End Function

    ''' <summary>
    ''' A build folder: a program, a library, a text and a settings file.
    ''' </summary>
    Function CarpetaDeVersion() As String
        Dim entrada As String = CarpetaNueva()
        IO.File.WriteAllText(IO.Path.Combine(entrada, "prog.exe"), New String("p"c, 500))
        IO.File.WriteAllText(IO.Path.Combine(entrada, "lib.dll"), New String("l"c, 300))
        IO.File.WriteAllText(IO.Path.Combine(entrada, "notas.txt"), "notas")
        IO.File.WriteAllText(IO.Path.Combine(entrada, "config.ini"), "[x]")
        Return entrada
    End Function

    Function Esperar(condicion As Func(Of Boolean)) As Boolean
        Dim limite As Date = Now.AddSeconds(20)
        Do Until condicion() OrElse Now > limite
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return condicion()
    End Function

    ''' <summary>
    ''' Serves the files of a folder; with no folder it answers nothing, so a download waits.
    ''' </summary>
    Friend Class Servidor
        Implements IDisposable
        Private ReadOnly Oyente As New Net.HttpListener
        Public ReadOnly Url As String

        Sub New(carpeta As String)
            Dim puerto As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            puerto.Start()
            Url = "http://127.0.0.1:" & CType(puerto.LocalEndpoint, Net.IPEndPoint).Port
            puerto.Stop()
            Oyente.Prefixes.Add(Url & "/")
            Oyente.Start()
            Threading.Tasks.Task.Run(Sub() Atender(carpeta))
        End Sub

        Private Sub Atender(carpeta As String)
            Try
                Do
                    Dim pedido As Net.HttpListenerContext = Oyente.GetContext()
                    If carpeta Is Nothing Then Continue Do
                    Dim archivo As String = IO.Path.Combine(carpeta, pedido.Request.Url.AbsolutePath.TrimStart("/"c))
                    If IO.File.Exists(archivo) Then
                        Dim datos As Byte() = IO.File.ReadAllBytes(archivo)
                        pedido.Response.OutputStream.Write(datos, 0, datos.Length)
                    Else
                        pedido.Response.StatusCode = 404
                    End If
                    pedido.Response.Close()
                Loop
            Catch ex As Exception
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Oyente.Close()
        End Sub
    End Class

End Module
