Imports AgenStructures
Imports ArchivStructures

Public Class frmPrincipal

    ''' <summary>
    ''' WithEvents lets the handlers below receive this instance's download events. The one instance
    ''' serves every button.
    ''' </summary>
    Private WithEvents Estructura As New FileStructure
    Private Datos As New DatosCommander
    ' The system under update, and its listing once SisVersion.comnet is read.
    Private Sistema As GestionSistema
    Private Listado As List(Of InfoArchivo)

    Private Sub frmPrincipal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Sistemas.xml is read from the program's own folder. A missing or malformed file throws
        ' here, before either combo is filled.
        Using lector As New IO.StreamReader(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sistemas.xml"))
            Datos = CType(New Xml.Serialization.XmlSerializer(GetType(DatosCommander)).Deserialize(lector), DatosCommander)
        End Using
        ' Items go in the order of Datos.Sistemas, so SistemaElegido can map the selected index
        ' straight back to the list.
        For Each s As GestionSistema In Datos.Sistemas
            cboSistema.Items.Add(s.TipoSistema.Tipo & " - " & s.Path_Sistema)
        Next
        For Each t As TipoSistema In Datos.Tipos
            cboTipo.Items.Add(t.Tipo)
        Next
        ' Commander is always offered as a publish type, after the types from Sistemas.xml.
        cboTipo.Items.Add("Commander")
        If cboSistema.Items.Count > 0 Then cboSistema.SelectedIndex = 0
    End Sub

    Private Sub Mensaje(texto As String)
        lstMensajes.Items.Add(texto)
        lstMensajes.TopIndex = lstMensajes.Items.Count - 1
    End Sub

    Private Function SistemaElegido() As GestionSistema
        ' This needs a selection. With SelectedIndex -1 the list indexer throws.
        Return Datos.Sistemas(cboSistema.SelectedIndex)
    End Function

    Private Sub btnPublicar_Click(sender As Object, e As EventArgs) Handles btnPublicar.Click
        Try
            ' The four steps work on the same output folder, and each one needs the step before
            ' it. An exception at any step skips the rest and is shown as a message.
            IO.Directory.CreateDirectory(txtSalida.Text)
            Estructura.BorrarArchivos_RutaActualizacion(txtSalida.Text)
            Estructura.CrearVersion(txtEntrada.Text, txtSalida.Text)
            Estructura.CrearArchivoSalida(txtSalida.Text, Estructura.CrearListaArchivos(txtSalida.Text), cboTipo.Text, txtVersion.Text, txtRutaWeb.Text, txtNombreSalida.Text)
        Catch ex As Exception
            Mensaje("Error: " & ex.Message)
        End Try
    End Sub

    Private Sub btnActualizar_Click(sender As Object, e As EventArgs) Handles btnActualizar.Click
        ' Sistema is kept in a field because the download events that follow need it. Clearing
        ' Listado makes the first FinDescarga read the listing that was just downloaded.
        Sistema = SistemaElegido()
        Listado = Nothing
        ' ID 0 marks the listing download. FinDescarga recognises it by Listado being Nothing.
        Estructura.DescargarArchivo(Sistema.Path_Sistema, txtRutaWeb.Text, New InfoArchivo With {.nombre = "SisVersion.comnet"}, 0)
    End Sub

    ' Download 0 is the listing; download i + 1 is the listing's file i. Each one that ends starts the next
    ' file that differs, and the last one unpacks them.
    Private Sub Estructura_FinDescarga(notificacion As String, ID_Archivo As Integer) Handles Estructura.FinDescarga
        If Listado Is Nothing Then
            ' Listado is built once, when the listing completes. It stays set for the rest of this
            ' update, so later completions resume the loop instead of reading the listing again.
            Listado = Estructura.Coincidencias(Sistema.Path_Sistema, Estructura.LeerListadoPath(Sistema.Path_Sistema), Sistema.TipoSistema.ArchivoIni)
        End If
        ' Entry i travels as ID i + 1, so starting at ID_Archivo skips the entry just fetched.
        ' Example: after download 0 the scan starts at entry 0; after download 3 it starts at
        ' entry 3.
        For i As Integer = ID_Archivo To Listado.Count - 1
            ' AndAlso means entries not marked Distinto are never requested. A False return from
            ' DescargarArchivo moves on to the next entry.
            If Listado(i).Distinto AndAlso Estructura.DescargarArchivo(Sistema.Path_Sistema, txtRutaWeb.Text, Listado(i), i + 1) Then
                Exit Sub
            End If
        Next
        ' This is reached only when no further download was started, so unpacking waits for the
        ' last file.
        Estructura.ExtraerArchivos(Sistema.Path_Sistema, Listado)
        Listado = Nothing
        Mensaje("Actualizado a la versión " & Estructura.GetVersionLeidaWeb)
    End Sub

    Private Sub Estructura_ErrorDescarga(sender As Object, e As ComponentModel.AsyncCompletedEventArgs, ID_Archivo As Integer) Handles Estructura.ErrorDescarga
        ' Clearing Listado abandons the update: no further file is fetched and nothing is
        ' unpacked.
        Listado = Nothing
        Mensaje("Error de descarga: " & Estructura.GetErrorDescarga.ToString)
    End Sub

    Private Sub Estructura_ProgresoDescarga(e As Net.DownloadProgressChangedEventArgs, ID_Archivo As Integer) Handles Estructura.ProgresoDescarga
        barProgreso.Value = e.ProgressPercentage
    End Sub

    Private Sub Estructura_Notificacion(notificacion As String) Handles Estructura.Notificacion
        Mensaje(notificacion)
    End Sub

    Private Sub btnCancelar_Click(sender As Object, e As EventArgs) Handles btnCancelar.Click
        Estructura.CancelarDescarga()
    End Sub

    Private Sub btnEliminar_Click(sender As Object, e As EventArgs) Handles btnEliminar.Click
        Dim s As GestionSistema = SistemaElegido()
        Estructura.EliminarListadoArchivo(s.Path_Sistema, s.TipoSistema.ArchivoIni)
        Mensaje("Archivos eliminados de " & s.Path_Sistema)
    End Sub

    Private Sub btnVerificar_Click(sender As Object, e As EventArgs) Handles btnVerificar.Click
        Dim s As GestionSistema = SistemaElegido()
        Dim versiones As New Versiones With {.MinVersion = txtMinVersion.Text, .VersionActual = txtVersionActual.Text, .InstallerVersion = txtVersionInstalador.Text}
        Mensaje("Versión instalada: " & Estructura.GetVersionInstalada(s))
        Mensaje("Resultado: " & New VersionInfo().CompararVersiones(s.Path_Sistema, txtInstalador.Text, s.TipoSistema.ArchivoExe, versiones).ToString)
    End Sub

    Private Sub btnIniciar_Click(sender As Object, e As EventArgs) Handles btnIniciar.Click
        Dim ini As New ArchivosIni
        Dim s As GestionSistema = SistemaElegido()
        ini.SetSistema = s
        Try
            ' escribirEnDisco receives every type from Sistemas.xml. Any error it raises is shown
            ' as a message, not thrown.
            ini.escribirEnDisco(Datos.Tipos)
            Mensaje("Iniciando " & s.TipoSistema.ArchivoExe)
        Catch ex As Exception
            Mensaje("Error: " & ex.Message)
        End Try
    End Sub

End Class
