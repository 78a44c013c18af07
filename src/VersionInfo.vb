' Decides whether an installed application and its installer match the versions held in a
' Versiones value. CompararVersiones reads both executables' file versions through
' GetInstallerVersion, compares them part by part with CompVersion, and returns the first outcome
' that applies. A version that cannot be read is carried as the string 0.0.0.-1.
Imports System.Diagnostics
Imports ArchivStructures

Public Class VersionInfo
    Public Function CompararVersiones(ByVal ApplicationPath As String, _
                                      ByVal InstallerName As String, _
                                      ByVal ApplicationName As String, ByVal Version As ArchivStructures.Versiones) As ArchivStructures.TipoActualizacion
        Dim res As Integer
        ' Holds only flags: an empty field in Version becomes Ok, which skips its check, and any
        ' other value becomes Verificar.
        Dim grilla As New ArchivStructures.Versiones
        Dim versionInstalador As String = GetInstallerVersion(ApplicationPath, InstallerName)

        If Version.MinVersion = "" Then
            grilla.MinVersion = "Ok"
        Else
            grilla.MinVersion = "Verificar"
        End If
        If Version.MaxVersion = "" Then
            grilla.MaxVersion = "Ok"
        Else
            grilla.MaxVersion = "Verificar"
        End If
        If Version.InstallerVersion = "" Then
            grilla.InstallerVersion = "Ok"
        Else
            grilla.InstallerVersion = "Verificar"
        End If
        If Version.VersionActual = "" Then
            grilla.VersionActual = "Ok"
        Else
            grilla.VersionActual = "Verificar"
        End If

        If VerificarV(grilla.InstallerVersion) And versionInstalador <> "0.0.0.-1" Then
            res = CompVersion(versionInstalador, Version.InstallerVersion)
            If res = 1 Or res = 2 Then
                Return TipoActualizacion.NoOK
            End If
        End If

        ' Only a set MinVersion enables both application checks; an unreadable application reads
        ' as 0.0.0.-1, which lies below any four-part minimum and so returns ActualizarMin.
        If VerificarV(grilla.MinVersion) Then
            Dim versionAplicacion As String = GetInstallerVersion(ApplicationPath, ApplicationName)
            res = CompVersion(versionAplicacion, Version.MinVersion)
            If res = 1 Then
                Return TipoActualizacion.ActualizarMin
            End If
            res = CompVersion(versionAplicacion, Version.VersionActual)
            If res = 1 Or res = 2 Then
                Return TipoActualizacion.InstalerMay
            End If
        End If

        ' An unreadable installer fails here even when no installer version was required.
        If versionInstalador = "0.0.0.-1" Then
            Return TipoActualizacion.NoOK
        End If

        Return TipoActualizacion.Ok
    End Function

    Private Function CompVersion(ByVal version1 As String, ByVal VersionCom As String) As Integer
        Try
            Dim actual, install As String()
            actual = Split(version1, ".")
            install = Split(VersionCom, ".")
            If Val(actual(0)) < Val(install(0)) Then
                Return 1
            ElseIf Val(actual(0)) > Val(install(0)) Then
                Return 2
            ElseIf Val(actual(1)) < Val(install(1)) Then
                Return 1
            ElseIf Val(actual(1)) > Val(install(1)) Then
                Return 2
            ElseIf Val(actual(2)) < Val(install(2)) Then
                Return 1
            ElseIf Val(actual(2)) > Val(install(2)) Then
                Return 2
            ElseIf Val(actual(3)) < Val(install(3)) Then
                Return 1
            ElseIf Val(actual(3)) > Val(install(3)) Then
                Return 2
            Else
                Return 0
            End If
        Catch ex As Exception
            Return 3
        End Try
    End Function


    Private ReadOnly Property VerificarV(ByVal res As String) As Boolean

        Get

            ' Only ok, in any letter case, turns a check off; any other text turns it on.
            Select Case LCase(res)

                Case "ok"
                    Return False
                Case "verificar"
                    Return True
                Case Else
                    Return True
            End Select
        End Get

    End Property

    Private Function GetInstallerVersion(ByVal PathDir As String, ByVal InstalerName As String) As String


        Return GetActualVersion(PathDir & "\" & InstalerName)

    End Function

    Private Function GetActualVersion(ByVal archivo As String) As String
        Try
            ' Any failure, such as a missing file or no version resource, returns 0.0.0.-1;
            ' Version.ToString writes only the parts present.
            Return Version.Parse(FileVersionInfo.GetVersionInfo(archivo).FileVersion).ToString


        Catch ex As Exception
            Return "0.0.0.-1"
        End Try

    End Function


End Class
