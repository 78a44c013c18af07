Imports AgenStructures

Public Class PruebasIni

    ''' <summary>
    ''' The system's exe is a shell script that, run in its folder, copies sistema.ini to
    ''' iniciado.txt. A test can then read the ini that was written when the program started.
    ''' </summary>
    Private Function Sistema(carpeta As String, id As Integer, tipo As String) As GestionSistema
        Dim programa As String = IO.Path.Combine(carpeta, "inicio.sh")
        IO.File.WriteAllText(programa, "#!/bin/sh" & vbLf & "cd ""$(dirname ""$0"")"" && cp sistema.ini iniciado.txt" & vbLf)
        ' WaitForExit makes sure the script is executable before the system is used.
        Process.Start("chmod", "+x " & programa).WaitForExit()
        Dim s As New GestionSistema With {.ID = id, .Path_Sistema = carpeta}
        s.TipoSistema = New TipoSistema With {.Tipo = tipo, .ArchivoIni = "sistema.ini", .ArchivoExe = "inicio.sh"}
        s.DatosSistema = New DatosSistema With {.AgenciaDefecto = "AG1", .CodigoAgencia = "15", .CodigoEmpresa = "7"}
        s.CBODBC1 = New ConexStructure.FuenteODBC With {.Nombre = "SERVIDOR1", .BASEDefecto = "VENTAS"}
        Return s
    End Function

    ''' <summary>
    ''' Boleteria gets IdIni 3 and Cerrado gets 99. The result is iniciado.txt's text, or Nothing if
    ''' the script did not run within the wait.
    ''' </summary>
    Private Function Iniciar(s As GestionSistema) As String
        Dim tipos As New List(Of TipoSistema) From {
            New TipoSistema With {.Tipo = "Boleteria", .IdIni = 3},
            New TipoSistema With {.Tipo = "Cerrado", .IdIni = 99}}
        Dim ini As New ArchivosIni
        ini.SetSistema = s
        ini.escribirEnDisco(tipos)
        Dim iniciado As String = IO.Path.Combine(s.Path_Sistema, "iniciado.txt")
        Esperar(Function() IO.File.Exists(iniciado))
        ' The pause after the file appears lets cp finish writing before the file is read.
        Threading.Thread.Sleep(200)
        Return If(IO.File.Exists(iniciado), IO.File.ReadAllText(iniciado), Nothing)
    End Function

    <Test>
    Public Sub EscribeElIniDeSuTipoEIniciaElPrograma()
        Dim leido As String = Iniciar(Sistema(CarpetaNueva(), 1, "Boleteria"))
        ' The expected text shows which field feeds each key: CodigoEmpresa and CodigoAgencia go
        ' under [Agencia], AgenciaDefecto becomes EmpresaPorDefecto, and the ODBC Nombre appears
        ' under both [Servidor] and [FuenteODBC].
        Assert.That(leido, [Is].EqualTo("[Agencia]" & vbCrLf & "CodigoEmpresa = 7" & vbCrLf & "Agencia = 15" & vbCrLf &
            "EmpresaPorDefecto = AG1" & vbCrLf & "[Servidor]" & vbCrLf & "Nombre = SERVIDOR1" & vbCrLf &
            "[FuenteODBC]" & vbCrLf & "Nombre = SERVIDOR1" & vbCrLf & "Base = VENTAS" & vbCrLf))
    End Sub

    <Test>
    Public Sub UnTipoSinDisenoEscribeUnIniVacioYUnIdNuloOElDiseno99NoHacenNada()
        ' A type that is not in the list still starts the program, but with an empty ini.
        Assert.That(Iniciar(Sistema(CarpetaNueva(), 1, "Desconocido")), [Is].Empty)
        Dim sinId As GestionSistema = Sistema(CarpetaNueva(), 0, "Boleteria")
        Dim cerrado As GestionSistema = Sistema(CarpetaNueva(), 1, "Cerrado")
        ' Neither ID 0 nor the Cerrado type with IdIni 99 may write the ini or start the program,
        ' so only inicio.sh is left after the pause.
        For Each s As GestionSistema In {sinId, cerrado}
            Dim ini As New ArchivosIni
            ini.SetSistema = s
            ini.escribirEnDisco(New List(Of TipoSistema) From {New TipoSistema With {.Tipo = "Cerrado", .IdIni = 99}})
            Threading.Thread.Sleep(300)
            Assert.That(IO.Directory.GetFiles(s.Path_Sistema).Select(Function(f) IO.Path.GetFileName(f)), [Is].EquivalentTo({"inicio.sh"}))
        Next
    End Sub

End Class
