Imports AgenStructures
Imports ArchivStructures

''' <summary>
''' The jobs that the window hands to one class: cancel a download, remove a system's files, check versions.
''' </summary>
Public Class PruebasSistema

    <Test>
    Public Sub CancelarUnaDescargaTerminaEnErrorDescargaSinDejarElArchivo()
        ' Servidor(Nothing) never answers, so the download stays pending until it is cancelled.
        Dim estructura As New FileStructure, destino As String = CarpetaNueva(), terminada As Boolean
        AddHandler estructura.ErrorDescarga, Sub(s, e, id) terminada = True
        Using servidor As New Servidor(Nothing)
            estructura.DescargarArchivo(destino, servidor.Url, New InfoArchivo With {.nombre = "lento.txt"}, 1)
            ' The pause lets the request reach the server before it is cancelled.
            Threading.Thread.Sleep(300)
            estructura.CancelarDescarga()
            Assert.That(Esperar(Function() terminada))
        End Using
        ' A cancelled download ends as Cancelada and leaves no file, partial or whole, in the
        ' target folder.
        Assert.That(estructura.GetErrorDescarga, [Is].EqualTo(CmDownloader.DaemonDownloader.ResultadoDescarga.Cancelada))
        Assert.That(IO.Directory.GetFiles(destino), [Is].Empty)
    End Sub

    <Test>
    Public Sub EliminaLosArchivosListadosYSusDescomprimidosDentroDeLaCarpeta()
        Dim carpeta As String = IO.Directory.CreateDirectory(IO.Path.Combine(CarpetaNueva(), "sistema")).FullName
        ' Builds one listing line: the fields are joined by tab, bar, tab, with the stored name
        ' first and the unpacked name sixth.
        Dim linea = Function(nombre As String, desc As String) String.Join(vbTab & "|" & vbTab, nombre, "gz", "1", "1", "0", desc, "") & vbCrLf
        ' The listing names a packed file with its unpacked name, a plain file, and an entry that
        ' points above the folder.
        IO.File.WriteAllText(IO.Path.Combine(carpeta, "SisVersion.comnet"), "Boleteria" & vbTab & "2.1.0.0" & vbCrLf &
            linea("prog.exe.gz", "prog.exe") & linea("notas.txt", "") & linea("../fuera.txt", ""))
        ' Listed and unlisted files are created, including sistema.ini and one file one level up.
        For Each archivo As String In {"prog.exe.gz", "prog.exe", "notas.txt", "sistema.ini", "otro.dat", "../fuera.txt"}
            IO.File.WriteAllText(IO.Path.Combine(carpeta, archivo), "x")
        Next
        Call New FileStructure().EliminarListadoArchivo(carpeta, "sistema.ini")
        ' The listed files, the unpacked name and sistema.ini, the name passed in, are removed.
        ' The listing and otro.dat stay, and the file above the folder is left alone.
        Assert.That(IO.Directory.GetFiles(carpeta).Select(Function(f) IO.Path.GetFileName(f)), [Is].EquivalentTo({"SisVersion.comnet", "otro.dat"}))
        Assert.That(IO.File.Exists(IO.Path.Combine(carpeta, "../fuera.txt")))
    End Sub

    <Test>
    Public Sub VerificaLaVersionInstaladaContraLaMinimaLaActualYLaDelInstalador()
        Dim carpeta As String = CarpetaNueva()
        For Each archivo As String In {"app.exe", "instalador.exe"}
            IO.File.Copy(GetType(PruebasSistema).Assembly.Location, IO.Path.Combine(carpeta, archivo))
        Next
        Dim sistema As New GestionSistema With {.Path_Sistema = carpeta}
        sistema.TipoSistema.ArchivoExe = "app.exe"
        Assert.That(New FileStructure().GetVersionInstalada(sistema), [Is].EqualTo("1.0.0.0"))
        Dim comparar = Function(instalador As String, minima As String, actual As String) New VersionInfo().CompararVersiones(carpeta, "instalador.exe", "app.exe",
            New Versiones With {.InstallerVersion = instalador, .MinVersion = minima, .VersionActual = actual})
        Assert.That(comparar("1.0.0.0", "1.0.0.0", "1.0.0.0"), [Is].EqualTo(TipoActualizacion.Ok))
        Assert.That(comparar("1.0.0.1", "1.0.0.0", "1.0.0.0"), [Is].EqualTo(TipoActualizacion.NoOK))
        Assert.That(comparar("1.0.0.0", "1.0.1.0", "1.0.0.0"), [Is].EqualTo(TipoActualizacion.ActualizarMin))
        Assert.That(comparar("1.0.0.0", "1.0.0.0", "1.2.0.0"), [Is].EqualTo(TipoActualizacion.InstalerMay))
        Assert.That(comparar("", "1.0.0.0", "1.0.0.0"), [Is].EqualTo(TipoActualizacion.Ok))
        IO.File.Delete(IO.Path.Combine(carpeta, "instalador.exe"))
        Assert.That(comparar("", "1.0.0.0", "1.0.0.0"), [Is].EqualTo(TipoActualizacion.NoOK))
    End Sub

End Class
