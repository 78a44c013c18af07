Imports AgenStructures

Public Class PruebasVentana

    Private Ventana As frmPrincipal

    ''' <summary>
    ''' Sistemas.xml is written into the program folder, where the window's Load reads it. Show
    ''' raises Load, so the file must exist first.
    ''' </summary>
    Private Sub Abrir(ParamArray sistemas As GestionSistema())
        Dim datos As New DatosCommander
        datos.Sistemas.AddRange(sistemas)
        ' StreamWriter overwrites any earlier file, so each test sees only its own systems.
        Using escritor As New IO.StreamWriter(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sistemas.xml"))
            Call New Xml.Serialization.XmlSerializer(GetType(DatosCommander)).Serialize(escritor, datos)
        End Using
        Ventana = New frmPrincipal
        Ventana.Show()
    End Sub

    <TearDown>
    Public Sub Cerrar()
        ' TearDown runs even after a failed assertion, so no window is left open.
        Ventana.Close()
    End Sub

    ''' <summary>
    ''' Fills the publish fields and clicks. The version and web path are the same for every test.
    ''' </summary>
    Private Sub Publicar(entrada As String, salida As String, tipo As String, nombre As String)
        Ventana.txtEntrada.Text = entrada
        Ventana.txtSalida.Text = salida
        Ventana.cboTipo.Text = tipo
        Ventana.txtVersion.Text = "2.1.0.0"
        Ventana.txtRutaWeb.Text = "http://web/sistema"
        Ventana.txtNombreSalida.Text = nombre
        Ventana.btnPublicar.PerformClick()
    End Sub

    Private Function Mostrado(texto As String) As Boolean
        ' Waits up to 20 seconds, pumping messages so download events can reach the window.
        Return Esperar(Function() Ventana.lstMensajes.Items.Contains(texto))
    End Function

    <Test>
    Public Sub PublicaLosArchivosConSuNombreYTamano()
        Abrir()
        Dim entrada As String = CarpetaDeVersion(), salida As String = IO.Path.Combine(entrada, "salida")
        ' With an empty output name, the listing is written as SisVersion.comnet.
        Publicar(entrada, salida, "Boleteria", "")
        Dim tam = Function(nombre As String) New IO.FileInfo(IO.Path.Combine(salida, nombre)).Length
        Dim lineas As String() = IO.File.ReadAllLines(IO.Path.Combine(salida, "SisVersion.comnet"))
        Assert.That(lineas(0), [Is].EqualTo("Boleteria" & vbTab & "2.1.0.0"))
        ' Each line holds the stored name, the extension, the stored size, the original size, a
        ' flag, the original name and an empty field. The exe and dll are gzipped with their
        ' original size and name, the txt stays plain with empty fields, and config.ini gets no
        ' line.
        Assert.That(lineas.Skip(1), [Is].EquivalentTo({
            String.Join(vbTab & "|" & vbTab, "prog.exe.gz", "gz", tam("prog.exe.gz"), "500", "0", "prog.exe", ""),
            String.Join(vbTab & "|" & vbTab, "lib.dll.gz", "gz", tam("lib.dll.gz"), "300", "0", "lib.dll", ""),
            String.Join(vbTab & "|" & vbTab, "notas.txt", "txt", "5", "", "0", "", "")}))
        ' The output holds only the packed files, the text and the listing. The originals and
        ' config.ini are not copied.
        Assert.That(IO.Directory.GetFiles(salida).Select(Function(f) IO.Path.GetFileName(f)),
            [Is].EquivalentTo({"prog.exe.gz", "lib.dll.gz", "notas.txt", "SisVersion.comnet"}))
        Assert.That(Mostrado("Finalizado"))
    End Sub

    <Test>
    Public Sub PublicaLaInstalacionDeCommanderConLaRutaCifrada()
        Abrir()
        Dim entrada As String = CarpetaDeVersion(), salida As String = IO.Path.Combine(entrada, "salida")
        IO.File.Move(IO.Path.Combine(entrada, "prog.exe"), IO.Path.Combine(entrada, "Commander.exe"))
        ' Publishing as Commander with a name writes the listing under that name instead of
        ' SisVersion.comnet.
        Publicar(entrada, salida, "Commander", "Instalacion.comnet")
        Dim lineas As String() = IO.File.ReadAllLines(IO.Path.Combine(salida, "Instalacion.comnet"))
        Dim cabecera As String() = Split(lineas(0), vbTab & "|" & vbTab)
        ' The first two header fields together read ->2.1.0.0. The third is Base64 longer than one
        ' 16-byte IV, so cipher text follows the IV, and the web path never appears in clear.
        Assert.That(cabecera(0) & cabecera(1), [Is].EqualTo("->2.1.0.0"))
        Assert.That(Convert.FromBase64String(cabecera(2)).Length, [Is].GreaterThan(16))
        Assert.That(lineas(0), Does.Not.Contain("http:"))
        ' The Commander.exe line has 1 in its fifth field and six fields in all.
        Assert.That(lineas, Has.Member(String.Join(vbTab & "|" & vbTab, "Commander.exe.gz", "gz",
            New IO.FileInfo(IO.Path.Combine(salida, "Commander.exe.gz")).Length, "500", "1", "")))
        Assert.That(IO.File.Exists(IO.Path.Combine(salida, "SisVersion.comnet")), [Is].False)
    End Sub

    <Test>
    Public Sub ActualizaDesdeLaRutaWebLoQueDifiere()
        Dim entrada As String = CarpetaDeVersion(), salida As String = IO.Path.Combine(entrada, "salida")
        Dim sistema As New GestionSistema With {.ID = 1, .Path_Sistema = IO.Directory.CreateDirectory(IO.Path.Combine(CarpetaNueva(), "sistema")).FullName}
        sistema.TipoSistema = New TipoSistema With {.Tipo = "Boleteria", .ArchivoIni = "config.ini", .ArchivoExe = "prog.exe"}
        Abrir(sistema)
        Publicar(entrada, salida, "Boleteria", "")
        ' The published config.ini differs from the local one, and two extra entries are appended:
        ' config.ini and one that points above the folder.
        IO.File.WriteAllText(IO.Path.Combine(salida, "config.ini"), "[publicado]")
        IO.File.AppendAllText(IO.Path.Combine(salida, "SisVersion.comnet"),
            String.Join(vbTab & "|" & vbTab, "config.ini", "ini", "11", "", "0", "", "") & vbCrLf &
            String.Join(vbTab & "|" & vbTab, "../fuera.txt", "txt", "5", "", "0", "", "") & vbCrLf)
        ' Both local files differ from the published ones, yet the test expects them untouched.
        ' Only prog.exe and lib.dll are replaced.
        IO.File.WriteAllText(IO.Path.Combine(sistema.Path_Sistema, "notas.txt"), "local")
        IO.File.WriteAllText(IO.Path.Combine(sistema.Path_Sistema, "config.ini"), "[local]")
        Using servidor As New Servidor(salida)
            Ventana.txtRutaWeb.Text = servidor.Url
            Ventana.btnActualizar.PerformClick()
            ' The message appears only after the listing and every differing file have been
            ' downloaded and unpacked.
            Assert.That(Mostrado("Actualizado a la versión 2.1.0.0"))
        End Using
        For Each archivo As String In {"prog.exe", "lib.dll"}
            Assert.That(IO.File.ReadAllText(IO.Path.Combine(sistema.Path_Sistema, archivo)), [Is].EqualTo(IO.File.ReadAllText(IO.Path.Combine(entrada, archivo))))
        Next
        Assert.That(IO.File.ReadAllText(IO.Path.Combine(sistema.Path_Sistema, "notas.txt")), [Is].EqualTo("local"))
        Assert.That(IO.File.ReadAllText(IO.Path.Combine(sistema.Path_Sistema, "config.ini")), [Is].EqualTo("[local]"))
        ' Nothing is written above the system folder.
        Assert.That(IO.File.Exists(IO.Path.Combine(sistema.Path_Sistema, "..", "fuera.txt")), [Is].False)
    End Sub

    <Test>
    Public Sub UnaRutaSinListadoTerminaLaActualizacionEnErrorYDejaElListadoInstalado()
        Dim sistema As New GestionSistema With {.ID = 1, .Path_Sistema = CarpetaNueva()}
        Dim listado As String = IO.Path.Combine(sistema.Path_Sistema, "SisVersion.comnet")
        IO.File.WriteAllText(listado, "Boleteria" & vbTab & "1.0.0.0" & vbCrLf)
        Abrir(sistema)
        ' The server's folder has no listing, so the request gets a 404.
        Using servidor As New Servidor(CarpetaNueva())
            Ventana.txtRutaWeb.Text = servidor.Url
            Ventana.btnActualizar.PerformClick()
            ' A 404 makes the listing download fail. The installed listing survives because the
            ' download was written to the .parcial file.
            Assert.That(Mostrado("Error de descarga: Fallida"))
        End Using
        Assert.That(IO.File.ReadAllText(listado), [Is].EqualTo("Boleteria" & vbTab & "1.0.0.0" & vbCrLf))
    End Sub

End Class
