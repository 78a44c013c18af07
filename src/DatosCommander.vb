Imports AgenStructures

''' <summary>
''' What Sistemas.xml, beside Commander.exe, holds: the systems that Commander offers and the system types.
''' </summary>
Public Class DatosCommander
    Public Sistemas As New List(Of GestionSistema)
    Public Tipos As New List(Of TipoSistema)
End Class
