Public Class PruebasPublicar

    <Test>
    Public Sub PublicaLosArchivosConSuNombreYTamano()
        Dim entrada As String = CarpetaNueva(), salida As String = IO.Path.Combine(entrada, "salida")
        IO.File.WriteAllText(IO.Path.Combine(entrada, "prog.exe"), New String("p"c, 500))
        IO.File.WriteAllText(IO.Path.Combine(entrada, "lib.dll"), New String("l"c, 300))
        IO.File.WriteAllText(IO.Path.Combine(entrada, "notas.txt"), "notas")
        IO.File.WriteAllText(IO.Path.Combine(entrada, "config.ini"), "[x]")
        Dim estructura As New FileStructure
        estructura.CrearVersion(entrada, salida)
        estructura.CrearArchivoSalida(salida, estructura.CrearListaArchivos(salida), "Boleteria", "2.1.0.0", "http://web", "")
        Dim tam = Function(nombre As String) New IO.FileInfo(IO.Path.Combine(salida, nombre)).Length
        Dim lineas As String() = IO.File.ReadAllLines(IO.Path.Combine(salida, "SisVersion.comnet"))
        Assert.That(lineas(0), [Is].EqualTo("Boleteria" & vbTab & "2.1.0.0"))
        Assert.That(lineas.Skip(1), [Is].EquivalentTo({
            String.Join(vbTab & "|" & vbTab, "prog.exe.gz", "gz", tam("prog.exe.gz"), "500", "0", "prog.exe", ""),
            String.Join(vbTab & "|" & vbTab, "lib.dll.gz", "gz", tam("lib.dll.gz"), "300", "0", "lib.dll", ""),
            String.Join(vbTab & "|" & vbTab, "notas.txt", "txt", "5", "", "0", "", "")}))
        Assert.That(IO.Directory.GetFiles(salida).Select(Function(f) IO.Path.GetFileName(f)),
            [Is].EquivalentTo({"prog.exe.gz", "lib.dll.gz", "notas.txt", "SisVersion.comnet"}))
    End Sub

End Class
