Imports System.IO.Path
Imports System.IO
Imports System.Net
Imports System.ComponentModel
Imports GZipFiles
Imports CmDownloader
Imports ArchivStructures
Imports AgenStructures

Public Class FileStructure
    Public Event Notificacion(ByVal notificacion As String)
    Public Event ErrorDescarga(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs, ByVal ID_Archivo As Integer)
    Public Event FinDescarga(ByVal notificacion As String, ByVal ID_Archivo As Integer)
    Public Event ProgresoDescarga(ByVal e As DownloadProgressChangedEventArgs, ByVal ID_Archivo As Integer)
    Dim Versionleida As String = "0.0.0.0"
    WithEvents Descargas As New DaemonDownloader
    ''' <summary>
    ''' Only one id is kept, so the three download event handlers at the end of the class always
    ''' report the id passed to the most recent DescargarArchivo call.
    ''' </summary>
    Dim ID_Archivo_descarga As Integer
    Dim encriptador As New Encriptacion
    Public Sub CancelarDescarga()
        Descargas.CancelarDescarga()
    End Sub
    ReadOnly Property GetVersionLeidaWeb() As String
        Get
            Return Versionleida
        End Get
    End Property
    ReadOnly Property GetErrorDescarga As DaemonDownloader.ResultadoDescarga
        Get
            Return Descargas.GetResultado
        End Get
    End Property
    ''' <summary>
    ''' Builds the path as Path_Sistema + "\" + ArchivoExe; a missing or unversioned executable
    ''' yields "0.0" through GetFileVersionInfo.
    ''' </summary>
    ReadOnly Property GetVersionInstalada(ByVal sistema As GestionSistema) As String
        Get
            Dim RutaArchivo As String = sistema.Path_Sistema + "\" + sistema.TipoSistema.ArchivoExe
            Return GetFileVersionInfo(RutaArchivo).ToString
        End Get
    End Property

    ''' <summary>
    ''' Any failure gives an empty Version: a missing file, a null FileVersion or a string
    ''' Version.Parse rejects. Its ToString is "0.0".
    ''' </summary>
    Public Function GetFileVersionInfo(filename As String) As Version
        Try
            Return Version.Parse(FileVersionInfo.GetVersionInfo(filename).FileVersion)
        Catch ex As Exception
            Return New Version
        End Try
    End Function

    ''' <summary>
    ''' Returns the path without its last segment, for example "C:\a\b\f.exe" becomes "C:\a\b".
    ''' </summary>
    Function Directorio(ByVal Archivo As String) As String
        Try
            Dim paths() As String = Split(Archivo, DirectorySeparatorChar)
            Dim max, i As Integer
            max = paths.Length
            Dim p As String = ""
            For i = 0 To max - 2
                p = p + paths(i) + DirectorySeparatorChar
            Next
            ' Drops the trailing separator. With no separator in the input, p is empty, Mid gets
            ' length -1 and throws, so the Catch returns "".
            p = Mid(p, 1, Len(p) - 1)
            Return p
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Like Directorio but drops two segments, for example "C:\out\v1\f.gz" becomes "C:\out". Fewer
    ''' than two separators end in the same Catch and return "".
    ''' </summary>
    Function DirectorioAnt(ByVal Archivo As String) As String
        Try
            Dim paths() As String = Split(Archivo, DirectorySeparatorChar)
            Dim max, i As Integer
            max = paths.Length
            Dim p As String = ""
            For i = 0 To max - 3
                p = p + paths(i) + DirectorySeparatorChar
            Next
            p = Mid(p, 1, Len(p) - 1)
            Return p
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Copies the top-level files of PathEntrada into PathSalida. It then gzips each copied .exe or
    ''' .dll and deletes the uncompressed copy, so the output folder holds those files only in
    ''' compressed form.
    ''' </summary>
    Public Sub CrearVersion(ByVal PathEntrada As String, ByVal PathSalida As String)

        Dim ListadoArchivosCopiar As New List(Of String)
        Dim ListadoArchivosPegar As New List(Of String)
        ' GetFiles lists only the top level here, so subfolders of PathEntrada are not copied.
        ' Cortado is the bare file name.
        For Each Direccion As String In My.Computer.FileSystem.GetFiles(PathEntrada)
            Dim Cortado As String = Replace(Direccion, Directorio(Direccion) + DirectorySeparatorChar, "")

            ListadoArchivosCopiar.Add(Direccion)
            ListadoArchivosPegar.Add(PathSalida + "\" + Cortado)
        Next


        Try
            Directory.CreateDirectory(PathSalida)
        Catch ex As Exception

        End Try

        RaiseEvent Notificacion("Archivos encontrados: " + CStr(ListadoArchivosCopiar.Count))
        Application.DoEvents()
        Dim SubCont As Integer = 0
        For i As Integer = 0 To ListadoArchivosCopiar.Count - 1

            ' Any earlier copy at the destination is removed first; a failed delete is ignored,
            ' and the FileCopy below then decides the outcome.
            Try
                IO.File.Delete(ListadoArchivosPegar(i))
            Catch ex As Exception

            End Try
            Application.DoEvents()
            FileCopy(ListadoArchivosCopiar(i), ListadoArchivosPegar(i))
            SubCont += 1
            ' Progress is reported every 10 files, so with 25 files the messages read "10 de 25"
            ' and "20 de 25" and nothing for the last 5.
            If SubCont = 10 Then
                RaiseEvent Notificacion("Copiados: " + CStr(i + 1) + " de " + CStr(ListadoArchivosCopiar.Count))
                SubCont = 0
                Application.DoEvents()
            End If

        Next

        RaiseEvent Notificacion("Archivos copiado... Zipeando ejecutables y bibliotecas")
        Dim CantComprimidos As Integer = 0
        Application.DoEvents()
        ' Runs over the destination paths, so only the copies are compressed. Each compressed
        ' original is deleted right after ComprimirArchivo returns.
        For Each archivo As String In ListadoArchivosPegar
            If esComprimible(archivo) Then
                Dim Info As New IO.FileInfo(archivo)
                ZipearArchivo.ComprimirArchivo(Info)
                IO.File.Delete(archivo)
                CantComprimidos += 1
                RaiseEvent Notificacion(CantComprimidos & " Archivo/s zipeados")
                Application.DoEvents()
            End If
        Next
        RaiseEvent Notificacion("Carpeta completada correctamente. " + vbCrLf + CStr(CantComprimidos) + " archivos comprimidos, " + CStr(ListadoArchivosPegar.Count) + " archivos en total")
    End Sub

    ''' <summary>
    ''' Deletes every top-level file in path, one by one. A file that cannot be deleted is skipped
    ''' silently.
    ''' </summary>
    Public Sub BorrarArchivos_RutaActualizacion(ByVal path As String)
        Dim infoArchivo As InfoArchivo
        For Each Direccion As String In My.Computer.FileSystem.GetFiles(path)
            Dim carpeta As String = Directorio(Direccion)
            Dim archivo As String = Replace(Direccion, carpeta + DirectorySeparatorChar, "")
            Dim info As New IO.FileInfo(Direccion)
            Dim volumen As Long = info.Length
            infoArchivo = New InfoArchivo
            With infoArchivo
                .volumen = CStr(volumen)
                .tipo = LCase(Extension(archivo))
                .nombre = archivo
                .info = info
            End With
            Try
                IO.File.Delete(path + "\" + infoArchivo.nombre)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Builds the file list for the output folder. It deletes and leaves out .ini files and
    ''' "impresoras.sitt", and marks .gz entries as compressed with their uncompressed name and
    ''' size.
    ''' </summary>
    Public Function CrearListaArchivos(ByVal PathSalida As String) As List(Of InfoArchivo)
        Dim ListadoArchivos As New List(Of InfoArchivo)
        Dim infoArchivo As InfoArchivo
        RaiseEvent Notificacion("Creando lista de archivo para la salida")
        For Each Direccion As String In My.Computer.FileSystem.GetFiles(PathSalida)
            Dim carpeta As String = Directorio(Direccion)
            Dim archivo As String = Replace(Direccion, carpeta + DirectorySeparatorChar, "")
            Dim info As New System.IO.FileInfo(Direccion)
            Dim volumen As Long = info.Length
            infoArchivo = New InfoArchivo
            With infoArchivo
                .volumen = CStr(volumen)
                .tipo = LCase(Extension(archivo))
                .nombre = archivo
                .info = info
            End With
            ' tipo is already lowercase through Extension, so "X.INI" is also removed.
            If infoArchivo.tipo = "ini" Then
                Try
                    IO.File.Delete(Direccion)
                Catch ex As Exception

                End Try
                Continue For
            End If

            If LCase(infoArchivo.nombre) = "impresoras.sitt" Then
                Try
                    IO.File.Delete(Direccion)
                Catch ex As Exception

                End Try
                Continue For
            End If
            If infoArchivo.tipo = "gz" Then
                infoArchivo.comprimido = 1
            Else
                infoArchivo.comprimido = 0
            End If
            ' The uncompressed size is read from the folder one level above the .gz file. For
            ' "C:\out\v1\commander.exe.gz" that is "C:\out\commander.exe". If that file is absent,
            ' Length throws and the exception leaves this method.
            If infoArchivo.comprimido = 1 Then
                Dim archivoDesc As String = Replace(infoArchivo.nombre, ".gz", "")
                Dim InfoComp As New IO.FileInfo(DirectorioAnt(Direccion) + "\" + archivoDesc)
                Dim volumenDesc As Long = InfoComp.Length
                infoArchivo.nombreDesc = archivoDesc
                ' EsCommander is set only for this name (any case), which makes ExportarAArchivo
                ' write the "1" form of the line for it.
                If LCase(archivoDesc) = "commander.exe" Then
                    infoArchivo.EsCommander = 1
                End If
                infoArchivo.volumenDesc = volumenDesc
            End If
            ListadoArchivos.Add(infoArchivo)
        Next
        Return ListadoArchivos
    End Function

    ''' <summary>
    ''' Writes the installer list for the "Commander" type. The header is "-&gt;", the version and
    ''' the encrypted RutaWeb, each followed by tab|tab. Then comes one ExportarAArchivo line per
    ''' entry.
    ''' </summary>
    Public Sub CrearInstalacionCommander(ByVal salida As String, ByVal listado As List(Of InfoArchivo), ByVal version As String, ByVal RutaWeb As String, ByVal NombreSalida As String)

        Dim RutaEncriptado As String = encriptador.EncriptarCipher(RutaWeb, "CLAVE_CIFRADO")
        RaiseEvent Notificacion("Creando Archivo de salida")
        Application.DoEvents()


        'Archivo de cararcteristicas generales
        Dim nbarch As Integer = FreeFile() 'Archivo de Salida
        FileOpen(nbarch, salida + "\" + NombreSalida, OpenMode.Output, OpenAccess.Write)
        Try
            Print(nbarch, "->" + vbTab & "|" & vbTab + version + vbTab + "|" + vbTab + RutaEncriptado + vbTab & "|" & vbTab & vbCrLf)

            For Each archivo As InfoArchivo In listado
                ' The comparison is case-sensitive, so the list leaves itself out only when the
                ' name matches exactly.
                If archivo.nombre <> NombreSalida Then
                    Print(nbarch, ExportarAArchivo(archivo))
                End If
            Next
        Finally
            FileClose(nbarch)
        End Try
        RaiseEvent Notificacion("Finalizado")
    End Sub

    ''' <summary>
    ''' Any tipoSist other than "Commander" writes SisVersion.comnet with a tab-separated header,
    ''' tipoSist then version. LeerListadoPath later takes the version from the second tab token of
    ''' this header.
    ''' </summary>
    Public Sub CrearArchivoSalida(ByVal salida As String, ByVal listado As List(Of InfoArchivo), ByVal tipoSist As String, ByVal version As String, ByVal RutaWeb As String, ByVal ArchivoSalida As String)
        If tipoSist = "Commander" Then
            CrearInstalacionCommander(salida, listado, version, RutaWeb, ArchivoSalida)
            Exit Sub
        End If
        RaiseEvent Notificacion("Creando Archivo de salida")
        Application.DoEvents()
        Dim nbarch As Integer = FreeFile() 'Archivo de Salida
        FileOpen(nbarch, salida + "\SisVersion.comnet", OpenMode.Output, OpenAccess.Write)
        Try
            Print(nbarch, tipoSist + vbTab + version + vbCrLf)


            For Each archivo As InfoArchivo In listado
                If archivo.nombre <> "SisVersion.comnet" Then
                    Print(nbarch, ExportarAArchivo(archivo))
                End If

            Next
        Finally
            FileClose(nbarch)
        End Try
        RaiseEvent Notificacion("Finalizado")
    End Sub

    ''' <summary>
    ''' Fields are joined by tab|tab and the line ends with a trailing tab|tab and CRLF. The fifth
    ''' field is "0" or "1" from EsCommander, and only the "0" form carries nombreDesc as a sixth
    ''' field.
    ''' </summary>
    Private Function ExportarAArchivo(ByVal archivo As InfoArchivo) As String
        If archivo.EsCommander = 0 Then
            Return archivo.nombre + vbTab & "|" & vbTab + archivo.tipo + vbTab & "|" & vbTab + archivo.volumen + vbTab & "|" & vbTab + archivo.volumenDesc + vbTab & "|" & vbTab + "0" + vbTab + "|" & vbTab + archivo.nombreDesc + vbTab & "|" & vbTab + vbCrLf
        Else
            ' Example:
            ' "commander.exe.gz<TAB>|<TAB>gz<TAB>|<TAB>100<TAB>|<TAB>250<TAB>|<TAB>1<TAB>|<TAB>",
            ' which LeerLinea splits into six tokens, the last one empty.
            Return archivo.nombre + vbTab & "|" & vbTab & archivo.tipo & vbTab & "|" & vbTab & archivo.volumen & vbTab & "|" & vbTab & archivo.volumenDesc & vbTab & "|" & vbTab & "1" & vbTab & "|" & vbTab & vbCrLf
        End If

    End Function
    ''' <summary>
    ''' Matches on the lowercased text after the last dot, so "App.EXE" and "lib.Dll" both qualify.
    ''' </summary>
    Private Function esComprimible(ByVal Archivo As String) As Boolean
        Dim Ext As String = Extension(Archivo)
        If Ext = "exe" Then
            Return True
        ElseIf Ext = "dll" Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns the lowercased text after the last dot. A name with no dot comes back whole, for
    ''' example "README" gives "readme".
    ''' </summary>
    Public Function Extension(ByVal Archivo As String) As String
        Dim partes As String() = Split(Archivo, ".")
        Return LCase(partes(partes.Length - 1))
    End Function

    Public Function LeerTitulo(ByVal linea As String) As String
        Return linea
    End Function
    ''' <summary>
    ''' Reads SisVersion.comnet from Path. The first line is the header and each later line goes
    ''' through LeerLinea. Any failure, such as a missing file or a line with too few tokens, closes
    ''' the file and returns an empty list.
    ''' </summary>
    Public Function LeerListadoPath(ByVal Path As String) As List(Of InfoArchivo)
        Dim resultado As New List(Of InfoArchivo)
        Application.DoEvents()
        Dim nbarch As Integer = FreeFile() 'Archivo de Salida
        Try
            FileOpen(nbarch, Path + "\SisVersion.comnet", OpenMode.Input, OpenAccess.Read)
            Dim linea As String = LineInput(nbarch)
            Dim Tokens = Split(linea, vbTab)
            ' Tokens(1) is the version in the tipoSist<TAB>version header that CrearArchivoSalida
            ' writes.
            Versionleida = Tokens(1)
            RaiseEvent Notificacion(LeerTitulo(linea))
            While Not (EOF(nbarch))
                linea = LineInput(nbarch)
                Dim infoArchivo As InfoArchivo = LeerLinea(linea)
                resultado.Add(infoArchivo)
            End While
            FileClose(nbarch)
            Return resultado
        Catch ex As Exception
            Try
                FileClose(nbarch)
            Catch exr As Exception

            End Try
            Return New List(Of InfoArchivo)
        End Try

    End Function

    ''' <summary>
    ''' The split is on the whole tab|tab separator, not on single tabs. A line with fewer than six
    ''' tokens throws IndexOutOfRange, which callers catch.
    ''' </summary>
    Public Function LeerLinea(ByVal linea As String) As InfoArchivo

        Dim Tokens = Split(linea, vbTab + "|" + vbTab)
        Dim archivo As New InfoArchivo
        With archivo
            .nombre = Tokens(0)
            .tipo = Tokens(1)
            .volumen = Tokens(2)
            ' The fifth field, the EsCommander flag written by ExportarAArchivo, is stored into
            ' comprimido.
            .comprimido = Tokens(4)
            .volumenDesc = Tokens(3)
            .nombreDesc = Tokens(5)
        End With
        Return archivo
    End Function
    ''' <summary>
    ''' Marks each entry Distinto when the file in path is missing, cannot be read or differs in
    ''' length from the listed volumen. The entry named ini (any case) is never marked; Exit Try
    ''' skips the size check but the entry is still added.
    ''' </summary>
    Public Function Coincidencias(ByVal path As String, ByVal archivos As List(Of InfoArchivo), ByVal ini As String) As List(Of InfoArchivo)
        Dim resultado As New List(Of InfoArchivo)
        For Each archivo As InfoArchivo In archivos
            Try
                If LCase(archivo.nombre) = LCase(ini) Then
                    archivo.Distinto = False
                    Exit Try
                End If
                Dim arch_path As String = path + "\" + archivo.nombre
                Dim info As New System.IO.FileInfo(arch_path)
                Dim volumen As Long = info.Length
                If volumen <> CDbl(archivo.volumen) Then
                    archivo.Distinto = True
                Else
                    archivo.Distinto = False
                End If
            Catch ex As Exception
                ' Reached when FileInfo.Length finds no file or CDbl cannot parse volumen, so both
                ' count as different.
                archivo.Distinto = True
            End Try
            resultado.Add(archivo)
        Next
        Return resultado
    End Function
    ''' <summary>
    ''' Decompresses every listed .gz entry that resolves inside path. The first exception stops the
    ''' loop and returns False, and entries already decompressed stay that way.
    ''' </summary>
    Public Function ExtraerArchivos(ByVal path As String, ByVal lista As List(Of InfoArchivo)) As Boolean
        Try
            For Each archivo As InfoArchivo In lista
                If archivo.tipo = "gz" AndAlso DentroDeCarpeta(path, archivo.nombre) Then
                    Dim Info As New IO.FileInfo(path + "\" + archivo.nombre)
                    ZipearArchivo.Descomprimir(Info)
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Starts one download of origen + "/" + nombre into path, without waiting for it to end.
    ''' Results arrive later through the handlers that forward Descargas events.
    ''' </summary>
    Public Function DescargarArchivo(ByVal path As String, ByVal origen As String, ByVal archivo As InfoArchivo, ByVal id_descarga As Integer) As Boolean
        Try
            ' Names that would resolve outside path are refused before any state is changed.
            If Not DentroDeCarpeta(path, archivo.nombre) Then
                Return False
            End If
            ID_Archivo_descarga = id_descarga
            Descargas.ArchivoDescarga = archivo.nombre
            Descargas.Carpeta = path
            Descargas.WebDescarga = origen + "/" + archivo.nombre
            Descargas.IniciarDescarga(id_descarga)
            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function

    ''' <summary>
    ''' True only when carpeta\nombre, fully resolved, lies strictly under carpeta. "..\x.dll"
    ''' resolves out of it and fails, and "." resolves to the folder itself and fails the length
    ''' test.
    ''' </summary>
    Private Function DentroDeCarpeta(ByVal carpeta As String, ByVal nombre As String) As Boolean
        If String.IsNullOrEmpty(nombre) Then Return False
        Try
            ' The trailing "\" keeps "C:\app" from matching a sibling such as "C:\app2\x" in the
            ' prefix test.
            Dim baseCompleta As String = IO.Path.GetFullPath(carpeta + "\")
            Dim destino As String = IO.Path.GetFullPath(carpeta + "\" + nombre)
            Return destino.StartsWith(baseCompleta, StringComparison.OrdinalIgnoreCase) AndAlso destino.Length > baseCompleta.Length
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The three handlers below re-raise Descargas events with the stored download id added.
    ''' </summary>
    Private Sub Descargas_ErrorDescarga(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles Descargas.ErrorDescarga
        RaiseEvent ErrorDescarga(sender, e, ID_Archivo_descarga)
    End Sub

    Private Sub Descargas_finalizado(sender As Object, e As EventArgs) Handles Descargas.finalizado
        RaiseEvent FinDescarga("Finalizado", ID_Archivo_descarga)
    End Sub

    Private Sub Descargas_progreso(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles Descargas.progreso
        RaiseEvent ProgresoDescarga(e, ID_Archivo_descarga)
    End Sub

    ''' <summary>
    ''' Deletes the ini file, then reads SisVersion.comnet and deletes each listed file and its
    ''' decompressed name. If the list cannot be read, it returns after only the ini file has been
    ''' removed.
    ''' </summary>
    Public Sub EliminarListadoArchivo(ByVal Path As String, ByVal ini As String)
        Dim archivos As New List(Of InfoArchivo)
        Application.DoEvents()

        Try
            Dim Arch As String = Path + "\" + ini
            Try
                IO.File.Delete(Arch)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Dim nbarch As Integer = FreeFile() 'Archivo de Salida
        Try
            ' This read repeats the one in LeerListadoPath, so Versionleida is refreshed here as
            ' well.
            FileOpen(nbarch, Path + "\SisVersion.comnet", OpenMode.Input, OpenAccess.Read)
            Dim linea As String = LineInput(nbarch)
            Dim Tokens = Split(linea, vbTab)
            Versionleida = Tokens(1)
            RaiseEvent Notificacion(LeerTitulo(linea))
            While Not (EOF(nbarch))
                linea = LineInput(nbarch)
                Dim infoArchivo As InfoArchivo = LeerLinea(linea)
                archivos.Add(infoArchivo)
            End While
            FileClose(nbarch)
        Catch ex As Exception
            Try
                FileClose(nbarch)
            Catch exr As Exception

            End Try
            Exit Sub
        End Try
        Try
            ' Only names that resolve inside Path are deleted, and each failed delete is ignored.
            ' SisVersion.comnet itself is removed only if it appears in its own list.
            For Each archivo As InfoArchivo In archivos
                Dim Arch As String = Path + "\" + archivo.nombre
                If DentroDeCarpeta(Path, archivo.nombre) Then
                    Try
                        IO.File.Delete(Arch)
                    Catch ex As Exception

                    End Try
                End If
                ' nombreDesc is empty for the "1"-flag lines, so those entries delete only their
                ' listed name.
                If archivo.nombreDesc <> "" AndAlso DentroDeCarpeta(Path, archivo.nombreDesc) Then
                    Arch = Path + "\" + archivo.nombreDesc
                    Try
                        IO.File.Delete(Arch)
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
