Namespace Global.CmDownloader

    ''' <summary>
    ''' Downloads WebDescarga into Folio\ArchivoDescarga without blocking the caller, and tells by its
    ''' events how it goes.
    ''' </summary>
    Public Class DaemonDownloader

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
        Public Folio As String
        Public WebDescarga As String
        Private Resultado As ResultadoDescarga = ResultadoDescarga.SinDescarga
        Private WithEvents Cliente As Net.WebClient

        ReadOnly Property GetResultado As ResultadoDescarga
            Get
                Return Resultado
            End Get
        End Property

        Public Sub IniciarDescarga(ByVal id As Integer)
            Cliente = New Net.WebClient
            Cliente.DownloadFileAsync(New Uri(WebDescarga), IO.Path.Combine(Folio, ArchivoDescarga), id)
        End Sub

        Public Sub CancelarDescarga()
            If Cliente IsNot Nothing Then
                Cliente.CancelAsync()
            End If
        End Sub

        Private Sub Cliente_DownloadProgressChanged(sender As Object, e As Net.DownloadProgressChangedEventArgs) Handles Cliente.DownloadProgressChanged
            RaiseEvent progreso(Me, e)
        End Sub

        Private Sub Cliente_DownloadFileCompleted(sender As Object, e As ComponentModel.AsyncCompletedEventArgs) Handles Cliente.DownloadFileCompleted
            If e.Cancelled Then
                Resultado = ResultadoDescarga.Cancelada
            ElseIf e.Error IsNot Nothing Then
                Resultado = ResultadoDescarga.Fallida
            Else
                Resultado = ResultadoDescarga.Finalizada
                RaiseEvent finalizado(Me, EventArgs.Empty)
                Exit Sub
            End If
            RaiseEvent ErrorDescarga(Me, e)
        End Sub

    End Class

End Namespace
