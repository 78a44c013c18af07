Namespace Global.CmDownloader

    ''' <summary>
    ''' Downloads WebDescarga into Carpeta\ArchivoDescarga without blocking the caller, and tells by its
    ''' events how it goes. The file is written beside it as NAME.parcial and takes its place only once
    ''' whole, so a failed download leaves the file that was there.
    ''' </summary>
    Public Class DaemonDownloader

        ''' <summary>
        ''' Resultado starts as SinDescarga. IniciarDescarga does not reset it, so it keeps the
        ''' previous outcome until the next download completes.
        ''' </summary>
        Public Enum ResultadoDescarga
            SinDescarga
            Finalizada
            Fallida
            Cancelada
        End Enum

        Public Event progreso(ByVal sender As Object, ByVal e As Net.DownloadProgressChangedEventArgs)
        Public Event finalizado(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ErrorDescarga(ByVal sender As Object, ByVal e As ComponentModel.AsyncCompletedEventArgs)

        Public ArchivoDescarga As String
        Public Carpeta As String
        Public WebDescarga As String
        Private Resultado As ResultadoDescarga = ResultadoDescarga.SinDescarga
        Private Destino As String
        Private WithEvents Cliente As Net.WebClient

        ReadOnly Property GetResultado As ResultadoDescarga
            Get
                Return Resultado
            End Get
        End Property

        ''' <summary>
        ''' DownloadFileAsync returns at once and carries id as its user token. Each call makes a
        ''' new WebClient, so CancelarDescarga reaches only the latest one.
        ''' </summary>
        Public Sub IniciarDescarga(ByVal id As Integer)
            Destino = IO.Path.Combine(Carpeta, ArchivoDescarga)
            Cliente = New Net.WebClient
            Cliente.DownloadFileAsync(New Uri(WebDescarga), Destino & ".parcial", id)
        End Sub

        ''' <summary>
        ''' Cancelling is asynchronous: the outcome arrives later through DownloadFileCompleted with
        ''' Cancelled set, which records Cancelada and raises ErrorDescarga.
        ''' </summary>
        Public Sub CancelarDescarga()
            If Cliente IsNot Nothing Then
                Cliente.CancelAsync()
            End If
        End Sub

        ''' <summary>
        ''' sender becomes this downloader, while the WebClient's own arguments, with their
        ''' ProgressPercentage, are passed on unchanged.
        ''' </summary>
        Private Sub Cliente_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles Cliente.DownloadProgressChanged
            RaiseEvent progreso(Me, e)
        End Sub

        Private Sub Cliente_DownloadFileCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs) Handles Cliente.DownloadFileCompleted
            ' File.Delete does nothing if the partial file was never created. Only the partial
            ' file is removed, so the file at Destino stays as it was.
            If e.Cancelled OrElse e.Error IsNot Nothing Then
                IO.File.Delete(Destino & ".parcial")
                Resultado = If(e.Cancelled, ResultadoDescarga.Cancelada, ResultadoDescarga.Fallida)
                RaiseEvent ErrorDescarga(Me, e)
            Else
                ' File.Move throws when the target exists, so the old file is deleted first.
                ' File.Delete raises no error when there is no old file.
                IO.File.Delete(Destino)
                IO.File.Move(Destino & ".parcial", Destino)
                Resultado = ResultadoDescarga.Finalizada
                RaiseEvent finalizado(Me, EventArgs.Empty)
            End If
        End Sub

    End Class

End Namespace
