Namespace Global.ArchivStructures

    ''' <summary>
    ''' One file of a published version, as SisVersion.comnet lists it.
    ''' </summary>
    Public Class InfoArchivo
        Public nombre As String
        Public tipo As String
        Public volumen As String
        Public volumenDesc As String
        Public nombreDesc As String
        Public comprimido As Integer
        Public EsCommander As Integer
        ''' <summary>
        ''' frmPrincipal downloads only the entries that have this set, so an entry left False is
        ''' skipped on update.
        ''' </summary>
        Public Distinto As Boolean
        Public info As IO.FileInfo
    End Class

    Public Class Versiones
        ''' <summary>
        ''' All four start as empty strings rather than Nothing. frmPrincipal fills MinVersion,
        ''' VersionActual and InstallerVersion from its text boxes.
        ''' </summary>
        Public MinVersion As String = ""
        Public MaxVersion As String = ""
        Public InstallerVersion As String = ""
        Public VersionActual As String = ""
    End Class

    Public Enum TipoActualizacion
        Ok
        NoOK
        ActualizarMin
        InstalerMay
    End Enum

End Namespace
