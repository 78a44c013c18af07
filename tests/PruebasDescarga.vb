Imports ArchivStructures

Public Class PruebasDescarga

    <Test>
    Public Sub DescargaYDescomprimeUnArchivoDelServidor()
        Dim web As String = CarpetaNueva(), destino As String = CarpetaNueva()
        IO.File.WriteAllText(IO.Path.Combine(web, "a.exe"), "contenido del programa")
        GZipFiles.ZipearArchivo.ComprimirArchivo(New IO.FileInfo(IO.Path.Combine(web, "a.exe")))
        Dim estructura As New FileStructure, fin As Integer = -1
        AddHandler estructura.FinDescarga, Sub(n, id) fin = id
        Using servidor As New Servidor(web)
            Dim archivo As New InfoArchivo With {.nombre = "a.exe.gz", .tipo = "gz"}
            Assert.That(estructura.DescargarArchivo(destino, servidor.Url.TrimEnd("/"c), archivo, 4))
            Assert.That(Esperar(Function() fin = 4))
            Assert.That(estructura.ExtraerArchivos(destino, New List(Of InfoArchivo) From {archivo}))
        End Using
        Assert.That(IO.File.ReadAllText(IO.Path.Combine(destino, "a.exe")), [Is].EqualTo("contenido del programa"))
    End Sub

    <Test>
    Public Sub UnArchivoQueElServidorNoTieneTerminaEnErrorDescarga()
        Dim estructura As New FileStructure, errorId As Integer = -1
        AddHandler estructura.ErrorDescarga, Sub(s, e, id) errorId = id
        Using servidor As New Servidor(CarpetaNueva())
            estructura.DescargarArchivo(CarpetaNueva(), servidor.Url.TrimEnd("/"c), New InfoArchivo With {.nombre = "falta.txt"}, 2)
            Assert.That(Esperar(Function() errorId = 2))
        End Using
        Assert.That(estructura.GetErrorDescarga, [Is].EqualTo(CmDownloader.DaemonDownloader.ResultadoDescarga.Fallida))
    End Sub

End Class
