<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblEntrada = New System.Windows.Forms.Label()
        Me.txtEntrada = New System.Windows.Forms.TextBox()
        Me.lblSalida = New System.Windows.Forms.Label()
        Me.txtSalida = New System.Windows.Forms.TextBox()
        Me.lblTipo = New System.Windows.Forms.Label()
        Me.cboTipo = New System.Windows.Forms.ComboBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.txtVersion = New System.Windows.Forms.TextBox()
        Me.lblRutaWeb = New System.Windows.Forms.Label()
        Me.txtRutaWeb = New System.Windows.Forms.TextBox()
        Me.lblNombreSalida = New System.Windows.Forms.Label()
        Me.txtNombreSalida = New System.Windows.Forms.TextBox()
        Me.btnPublicar = New System.Windows.Forms.Button()
        Me.lblSistema = New System.Windows.Forms.Label()
        Me.cboSistema = New System.Windows.Forms.ComboBox()
        Me.btnActualizar = New System.Windows.Forms.Button()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnEliminar = New System.Windows.Forms.Button()
        Me.btnIniciar = New System.Windows.Forms.Button()
        Me.lblInstalador = New System.Windows.Forms.Label()
        Me.txtInstalador = New System.Windows.Forms.TextBox()
        Me.lblMinVersion = New System.Windows.Forms.Label()
        Me.txtMinVersion = New System.Windows.Forms.TextBox()
        Me.lblVersionActual = New System.Windows.Forms.Label()
        Me.txtVersionActual = New System.Windows.Forms.TextBox()
        Me.lblVersionInstalador = New System.Windows.Forms.Label()
        Me.txtVersionInstalador = New System.Windows.Forms.TextBox()
        Me.btnVerificar = New System.Windows.Forms.Button()
        Me.barProgreso = New System.Windows.Forms.ProgressBar()
        Me.lstMensajes = New System.Windows.Forms.ListBox()
        Me.SuspendLayout()
        '
        'lblEntrada
        '
        Me.lblEntrada.AutoSize = True
        Me.lblEntrada.Location = New System.Drawing.Point(12, 15)
        Me.lblEntrada.Name = "lblEntrada"
        Me.lblEntrada.Text = "Carpeta de entrada"
        '
        'txtEntrada
        '
        Me.txtEntrada.Location = New System.Drawing.Point(150, 12)
        Me.txtEntrada.Name = "txtEntrada"
        Me.txtEntrada.Size = New System.Drawing.Size(460, 20)
        '
        'lblSalida
        '
        Me.lblSalida.AutoSize = True
        Me.lblSalida.Location = New System.Drawing.Point(12, 42)
        Me.lblSalida.Name = "lblSalida"
        Me.lblSalida.Text = "Carpeta de salida"
        '
        'txtSalida
        '
        Me.txtSalida.Location = New System.Drawing.Point(150, 39)
        Me.txtSalida.Name = "txtSalida"
        Me.txtSalida.Size = New System.Drawing.Size(460, 20)
        '
        'lblTipo
        '
        Me.lblTipo.AutoSize = True
        Me.lblTipo.Location = New System.Drawing.Point(12, 69)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Text = "Tipo de sistema"
        '
        'cboTipo
        '
        Me.cboTipo.Location = New System.Drawing.Point(150, 66)
        Me.cboTipo.Name = "cboTipo"
        Me.cboTipo.Size = New System.Drawing.Size(460, 21)
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(12, 96)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Text = "Versión"
        '
        'txtVersion
        '
        Me.txtVersion.Location = New System.Drawing.Point(150, 93)
        Me.txtVersion.Name = "txtVersion"
        Me.txtVersion.Size = New System.Drawing.Size(460, 20)
        '
        'lblRutaWeb
        '
        Me.lblRutaWeb.AutoSize = True
        Me.lblRutaWeb.Location = New System.Drawing.Point(12, 123)
        Me.lblRutaWeb.Name = "lblRutaWeb"
        Me.lblRutaWeb.Text = "Ruta web"
        '
        'txtRutaWeb
        '
        Me.txtRutaWeb.Location = New System.Drawing.Point(150, 120)
        Me.txtRutaWeb.Name = "txtRutaWeb"
        Me.txtRutaWeb.Size = New System.Drawing.Size(460, 20)
        '
        'lblNombreSalida
        '
        Me.lblNombreSalida.AutoSize = True
        Me.lblNombreSalida.Location = New System.Drawing.Point(12, 150)
        Me.lblNombreSalida.Name = "lblNombreSalida"
        Me.lblNombreSalida.Text = "Archivo de salida"
        '
        'txtNombreSalida
        '
        Me.txtNombreSalida.Location = New System.Drawing.Point(150, 147)
        Me.txtNombreSalida.Name = "txtNombreSalida"
        Me.txtNombreSalida.Size = New System.Drawing.Size(460, 20)
        '
        'btnPublicar
        '
        Me.btnPublicar.Location = New System.Drawing.Point(150, 174)
        Me.btnPublicar.Name = "btnPublicar"
        Me.btnPublicar.Size = New System.Drawing.Size(110, 23)
        Me.btnPublicar.Text = "Publicar"
        '
        'lblSistema
        '
        Me.lblSistema.AutoSize = True
        Me.lblSistema.Location = New System.Drawing.Point(12, 216)
        Me.lblSistema.Name = "lblSistema"
        Me.lblSistema.Text = "Sistema"
        '
        'cboSistema
        '
        Me.cboSistema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSistema.Location = New System.Drawing.Point(150, 213)
        Me.cboSistema.Name = "cboSistema"
        Me.cboSistema.Size = New System.Drawing.Size(460, 21)
        '
        'btnActualizar
        '
        Me.btnActualizar.Location = New System.Drawing.Point(150, 240)
        Me.btnActualizar.Name = "btnActualizar"
        Me.btnActualizar.Size = New System.Drawing.Size(110, 23)
        Me.btnActualizar.Text = "Actualizar"
        '
        'btnCancelar
        '
        Me.btnCancelar.Location = New System.Drawing.Point(267, 240)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(110, 23)
        Me.btnCancelar.Text = "Cancelar descarga"
        '
        'btnEliminar
        '
        Me.btnEliminar.Location = New System.Drawing.Point(384, 240)
        Me.btnEliminar.Name = "btnEliminar"
        Me.btnEliminar.Size = New System.Drawing.Size(110, 23)
        Me.btnEliminar.Text = "Eliminar archivos"
        '
        'btnIniciar
        '
        Me.btnIniciar.Location = New System.Drawing.Point(501, 240)
        Me.btnIniciar.Name = "btnIniciar"
        Me.btnIniciar.Size = New System.Drawing.Size(110, 23)
        Me.btnIniciar.Text = "Iniciar"
        '
        'lblInstalador
        '
        Me.lblInstalador.AutoSize = True
        Me.lblInstalador.Location = New System.Drawing.Point(12, 282)
        Me.lblInstalador.Name = "lblInstalador"
        Me.lblInstalador.Text = "Instalador"
        '
        'txtInstalador
        '
        Me.txtInstalador.Location = New System.Drawing.Point(150, 279)
        Me.txtInstalador.Name = "txtInstalador"
        Me.txtInstalador.Size = New System.Drawing.Size(460, 20)
        '
        'lblMinVersion
        '
        Me.lblMinVersion.AutoSize = True
        Me.lblMinVersion.Location = New System.Drawing.Point(12, 309)
        Me.lblMinVersion.Name = "lblMinVersion"
        Me.lblMinVersion.Text = "Versión mínima"
        '
        'txtMinVersion
        '
        Me.txtMinVersion.Location = New System.Drawing.Point(150, 306)
        Me.txtMinVersion.Name = "txtMinVersion"
        Me.txtMinVersion.Size = New System.Drawing.Size(460, 20)
        '
        'lblVersionActual
        '
        Me.lblVersionActual.AutoSize = True
        Me.lblVersionActual.Location = New System.Drawing.Point(12, 336)
        Me.lblVersionActual.Name = "lblVersionActual"
        Me.lblVersionActual.Text = "Versión actual"
        '
        'txtVersionActual
        '
        Me.txtVersionActual.Location = New System.Drawing.Point(150, 333)
        Me.txtVersionActual.Name = "txtVersionActual"
        Me.txtVersionActual.Size = New System.Drawing.Size(460, 20)
        '
        'lblVersionInstalador
        '
        Me.lblVersionInstalador.AutoSize = True
        Me.lblVersionInstalador.Location = New System.Drawing.Point(12, 363)
        Me.lblVersionInstalador.Name = "lblVersionInstalador"
        Me.lblVersionInstalador.Text = "Versión del instalador"
        '
        'txtVersionInstalador
        '
        Me.txtVersionInstalador.Location = New System.Drawing.Point(150, 360)
        Me.txtVersionInstalador.Name = "txtVersionInstalador"
        Me.txtVersionInstalador.Size = New System.Drawing.Size(460, 20)
        '
        'btnVerificar
        '
        Me.btnVerificar.Location = New System.Drawing.Point(150, 387)
        Me.btnVerificar.Name = "btnVerificar"
        Me.btnVerificar.Size = New System.Drawing.Size(110, 23)
        Me.btnVerificar.Text = "Verificar versiones"
        '
        'barProgreso
        '
        Me.barProgreso.Location = New System.Drawing.Point(12, 426)
        Me.barProgreso.Name = "barProgreso"
        Me.barProgreso.Size = New System.Drawing.Size(598, 20)
        '
        'lstMensajes
        '
        Me.lstMensajes.Location = New System.Drawing.Point(12, 455)
        Me.lstMensajes.Name = "lstMensajes"
        Me.lstMensajes.Size = New System.Drawing.Size(598, 160)
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(622, 627)
        Me.Controls.Add(Me.lblEntrada)
        Me.Controls.Add(Me.txtEntrada)
        Me.Controls.Add(Me.lblSalida)
        Me.Controls.Add(Me.txtSalida)
        Me.Controls.Add(Me.lblTipo)
        Me.Controls.Add(Me.cboTipo)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.lblRutaWeb)
        Me.Controls.Add(Me.txtRutaWeb)
        Me.Controls.Add(Me.lblNombreSalida)
        Me.Controls.Add(Me.txtNombreSalida)
        Me.Controls.Add(Me.btnPublicar)
        Me.Controls.Add(Me.lblSistema)
        Me.Controls.Add(Me.cboSistema)
        Me.Controls.Add(Me.btnActualizar)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnEliminar)
        Me.Controls.Add(Me.btnIniciar)
        Me.Controls.Add(Me.lblInstalador)
        Me.Controls.Add(Me.txtInstalador)
        Me.Controls.Add(Me.lblMinVersion)
        Me.Controls.Add(Me.txtMinVersion)
        Me.Controls.Add(Me.lblVersionActual)
        Me.Controls.Add(Me.txtVersionActual)
        Me.Controls.Add(Me.lblVersionInstalador)
        Me.Controls.Add(Me.txtVersionInstalador)
        Me.Controls.Add(Me.btnVerificar)
        Me.Controls.Add(Me.barProgreso)
        Me.Controls.Add(Me.lstMensajes)
        Me.Name = "frmPrincipal"
        Me.Text = "Commander"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblEntrada As System.Windows.Forms.Label
    Friend WithEvents txtEntrada As System.Windows.Forms.TextBox
    Friend WithEvents lblSalida As System.Windows.Forms.Label
    Friend WithEvents txtSalida As System.Windows.Forms.TextBox
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents cboTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents txtVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblRutaWeb As System.Windows.Forms.Label
    Friend WithEvents txtRutaWeb As System.Windows.Forms.TextBox
    Friend WithEvents lblNombreSalida As System.Windows.Forms.Label
    Friend WithEvents txtNombreSalida As System.Windows.Forms.TextBox
    Friend WithEvents btnPublicar As System.Windows.Forms.Button
    Friend WithEvents lblSistema As System.Windows.Forms.Label
    Friend WithEvents cboSistema As System.Windows.Forms.ComboBox
    Friend WithEvents btnActualizar As System.Windows.Forms.Button
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnEliminar As System.Windows.Forms.Button
    Friend WithEvents btnIniciar As System.Windows.Forms.Button
    Friend WithEvents lblInstalador As System.Windows.Forms.Label
    Friend WithEvents txtInstalador As System.Windows.Forms.TextBox
    Friend WithEvents lblMinVersion As System.Windows.Forms.Label
    Friend WithEvents txtMinVersion As System.Windows.Forms.TextBox
    Friend WithEvents lblVersionActual As System.Windows.Forms.Label
    Friend WithEvents txtVersionActual As System.Windows.Forms.TextBox
    Friend WithEvents lblVersionInstalador As System.Windows.Forms.Label
    Friend WithEvents txtVersionInstalador As System.Windows.Forms.TextBox
    Friend WithEvents btnVerificar As System.Windows.Forms.Button
    Friend WithEvents barProgreso As System.Windows.Forms.ProgressBar
    Friend WithEvents lstMensajes As System.Windows.Forms.ListBox

End Class
