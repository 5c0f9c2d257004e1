<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfig))
        Me.contConfiguracion = New System.Windows.Forms.GroupBox()
        Me.chkArranqueDesdeTpv = New System.Windows.Forms.CheckBox()
        Me.butLecturaINI = New System.Windows.Forms.Button()
        Me.chkSpeed = New System.Windows.Forms.CheckBox()
        Me.txtPoswinPort = New System.Windows.Forms.TextBox()
        Me.lblPoswinPort = New System.Windows.Forms.Label()
        Me.txtPoswinIP = New System.Windows.Forms.TextBox()
        Me.lblPoswinIP = New System.Windows.Forms.Label()
        Me.butCarpetaImagenes = New System.Windows.Forms.Button()
        Me.txtCarpetaImagenes = New System.Windows.Forms.TextBox()
        Me.lblCarpetaDeImagenes = New System.Windows.Forms.Label()
        Me.contMesas = New System.Windows.Forms.GroupBox()
        Me.rdoMesasDiferentesPorMando = New System.Windows.Forms.RadioButton()
        Me.rdoListaMesasAutomatica = New System.Windows.Forms.RadioButton()
        Me.tabMesasMandos = New System.Windows.Forms.TabControl()
        Me.Mando1 = New System.Windows.Forms.TabPage()
        Me.txtMesasMando1 = New System.Windows.Forms.TextBox()
        Me.Mando2 = New System.Windows.Forms.TabPage()
        Me.txtMesasMando2 = New System.Windows.Forms.TextBox()
        Me.Mando3 = New System.Windows.Forms.TabPage()
        Me.txtMesasMando3 = New System.Windows.Forms.TextBox()
        Me.Mando4 = New System.Windows.Forms.TabPage()
        Me.txtMesasMando4 = New System.Windows.Forms.TextBox()
        Me.Mando5 = New System.Windows.Forms.TabPage()
        Me.txtMesasMando5 = New System.Windows.Forms.TextBox()
        Me.Mando6 = New System.Windows.Forms.TabPage()
        Me.txtMesasMando6 = New System.Windows.Forms.TextBox()
        Me.butLeerMesasPoswin = New System.Windows.Forms.Button()
        Me.txtMesasTodas = New System.Windows.Forms.TextBox()
        Me.lblMesas = New System.Windows.Forms.Label()
        Me.butAccesoLicencia = New System.Windows.Forms.Button()
        Me.butSalir = New System.Windows.Forms.Button()
        Me.contConfiguracion.SuspendLayout()
        Me.contMesas.SuspendLayout()
        Me.tabMesasMandos.SuspendLayout()
        Me.Mando1.SuspendLayout()
        Me.Mando2.SuspendLayout()
        Me.Mando3.SuspendLayout()
        Me.Mando4.SuspendLayout()
        Me.Mando5.SuspendLayout()
        Me.Mando6.SuspendLayout()
        Me.SuspendLayout()
        '
        'contConfiguracion
        '
        Me.contConfiguracion.Controls.Add(Me.chkArranqueDesdeTpv)
        Me.contConfiguracion.Controls.Add(Me.butLecturaINI)
        Me.contConfiguracion.Controls.Add(Me.chkSpeed)
        Me.contConfiguracion.Controls.Add(Me.txtPoswinPort)
        Me.contConfiguracion.Controls.Add(Me.lblPoswinPort)
        Me.contConfiguracion.Controls.Add(Me.txtPoswinIP)
        Me.contConfiguracion.Controls.Add(Me.lblPoswinIP)
        Me.contConfiguracion.Controls.Add(Me.butCarpetaImagenes)
        Me.contConfiguracion.Controls.Add(Me.txtCarpetaImagenes)
        Me.contConfiguracion.Controls.Add(Me.lblCarpetaDeImagenes)
        Me.contConfiguracion.Location = New System.Drawing.Point(13, 13)
        Me.contConfiguracion.Name = "contConfiguracion"
        Me.contConfiguracion.Size = New System.Drawing.Size(712, 242)
        Me.contConfiguracion.TabIndex = 0
        Me.contConfiguracion.TabStop = False
        Me.contConfiguracion.Text = "Configuración"
        '
        'chkArranqueDesdeTpv
        '
        Me.chkArranqueDesdeTpv.AutoSize = True
        Me.chkArranqueDesdeTpv.Location = New System.Drawing.Point(194, 125)
        Me.chkArranqueDesdeTpv.Name = "chkArranqueDesdeTpv"
        Me.chkArranqueDesdeTpv.Size = New System.Drawing.Size(273, 21)
        Me.chkArranqueDesdeTpv.TabIndex = 7
        Me.chkArranqueDesdeTpv.Text = "Arranque de este servidor desde PosWin"
        Me.chkArranqueDesdeTpv.UseVisualStyleBackColor = True
        '
        'butLecturaINI
        '
        Me.butLecturaINI.Location = New System.Drawing.Point(194, 190)
        Me.butLecturaINI.Name = "butLecturaINI"
        Me.butLecturaINI.Size = New System.Drawing.Size(407, 37)
        Me.butLecturaINI.TabIndex = 9
        Me.butLecturaINI.Text = "Lectura del fichero de configuración"
        Me.butLecturaINI.UseVisualStyleBackColor = True
        '
        'chkSpeed
        '
        Me.chkSpeed.AutoSize = True
        Me.chkSpeed.Location = New System.Drawing.Point(194, 155)
        Me.chkSpeed.Name = "chkSpeed"
        Me.chkSpeed.Size = New System.Drawing.Size(170, 21)
        Me.chkSpeed.TabIndex = 8
        Me.chkSpeed.Text = "Velocidad alta del visor"
        Me.chkSpeed.UseVisualStyleBackColor = True
        '
        'txtPoswinPort
        '
        Me.txtPoswinPort.Location = New System.Drawing.Point(194, 95)
        Me.txtPoswinPort.Name = "txtPoswinPort"
        Me.txtPoswinPort.Size = New System.Drawing.Size(96, 22)
        Me.txtPoswinPort.TabIndex = 6
        '
        'lblPoswinPort
        '
        Me.lblPoswinPort.AutoSize = True
        Me.lblPoswinPort.Location = New System.Drawing.Point(21, 98)
        Me.lblPoswinPort.Name = "lblPoswinPort"
        Me.lblPoswinPort.Size = New System.Drawing.Size(81, 17)
        Me.lblPoswinPort.TabIndex = 5
        Me.lblPoswinPort.Text = "PosWin Port"
        '
        'txtPoswinIP
        '
        Me.txtPoswinIP.Location = New System.Drawing.Point(194, 65)
        Me.txtPoswinIP.Name = "txtPoswinIP"
        Me.txtPoswinIP.Size = New System.Drawing.Size(205, 22)
        Me.txtPoswinIP.TabIndex = 4
        '
        'lblPoswinIP
        '
        Me.lblPoswinIP.AutoSize = True
        Me.lblPoswinIP.Location = New System.Drawing.Point(21, 68)
        Me.lblPoswinIP.Name = "lblPoswinIP"
        Me.lblPoswinIP.Size = New System.Drawing.Size(65, 17)
        Me.lblPoswinIP.TabIndex = 3
        Me.lblPoswinIP.Text = "PosWin IP"
        '
        'butCarpetaImagenes
        '
        Me.butCarpetaImagenes.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butCarpetaImagenes.Location = New System.Drawing.Point(607, 35)
        Me.butCarpetaImagenes.Name = "butCarpetaImagenes"
        Me.butCarpetaImagenes.Size = New System.Drawing.Size(75, 24)
        Me.butCarpetaImagenes.TabIndex = 2
        Me.butCarpetaImagenes.Text = "Buscar"
        Me.butCarpetaImagenes.UseVisualStyleBackColor = True
        '
        'txtCarpetaImagenes
        '
        Me.txtCarpetaImagenes.Location = New System.Drawing.Point(194, 35)
        Me.txtCarpetaImagenes.Name = "txtCarpetaImagenes"
        Me.txtCarpetaImagenes.Size = New System.Drawing.Size(407, 22)
        Me.txtCarpetaImagenes.TabIndex = 1
        '
        'lblCarpetaDeImagenes
        '
        Me.lblCarpetaDeImagenes.AutoSize = True
        Me.lblCarpetaDeImagenes.Location = New System.Drawing.Point(21, 38)
        Me.lblCarpetaDeImagenes.Name = "lblCarpetaDeImagenes"
        Me.lblCarpetaDeImagenes.Size = New System.Drawing.Size(138, 17)
        Me.lblCarpetaDeImagenes.TabIndex = 0
        Me.lblCarpetaDeImagenes.Text = "Carpeta de imagenes"
        '
        'contMesas
        '
        Me.contMesas.Controls.Add(Me.rdoMesasDiferentesPorMando)
        Me.contMesas.Controls.Add(Me.rdoListaMesasAutomatica)
        Me.contMesas.Controls.Add(Me.tabMesasMandos)
        Me.contMesas.Controls.Add(Me.butLeerMesasPoswin)
        Me.contMesas.Controls.Add(Me.txtMesasTodas)
        Me.contMesas.Controls.Add(Me.lblMesas)
        Me.contMesas.Location = New System.Drawing.Point(13, 261)
        Me.contMesas.Name = "contMesas"
        Me.contMesas.Size = New System.Drawing.Size(712, 219)
        Me.contMesas.TabIndex = 1
        Me.contMesas.TabStop = False
        Me.contMesas.Text = "Mesas Accesibles"
        '
        'rdoMesasDiferentesPorMando
        '
        Me.rdoMesasDiferentesPorMando.AutoSize = True
        Me.rdoMesasDiferentesPorMando.Location = New System.Drawing.Point(78, 96)
        Me.rdoMesasDiferentesPorMando.Name = "rdoMesasDiferentesPorMando"
        Me.rdoMesasDiferentesPorMando.Size = New System.Drawing.Size(461, 21)
        Me.rdoMesasDiferentesPorMando.TabIndex = 14
        Me.rdoMesasDiferentesPorMando.Text = "Cada mando tiene su lista de mesas personalizada (separada por comas)"
        Me.rdoMesasDiferentesPorMando.UseVisualStyleBackColor = True
        '
        'rdoListaMesasAutomatica
        '
        Me.rdoListaMesasAutomatica.AutoSize = True
        Me.rdoListaMesasAutomatica.Checked = True
        Me.rdoListaMesasAutomatica.Location = New System.Drawing.Point(78, 65)
        Me.rdoListaMesasAutomatica.Name = "rdoListaMesasAutomatica"
        Me.rdoListaMesasAutomatica.Size = New System.Drawing.Size(272, 21)
        Me.rdoListaMesasAutomatica.TabIndex = 13
        Me.rdoListaMesasAutomatica.TabStop = True
        Me.rdoListaMesasAutomatica.Text = "Lista de mesas automática según PosWin"
        Me.rdoListaMesasAutomatica.UseVisualStyleBackColor = True
        '
        'tabMesasMandos
        '
        Me.tabMesasMandos.Controls.Add(Me.Mando1)
        Me.tabMesasMandos.Controls.Add(Me.Mando2)
        Me.tabMesasMandos.Controls.Add(Me.Mando3)
        Me.tabMesasMandos.Controls.Add(Me.Mando4)
        Me.tabMesasMandos.Controls.Add(Me.Mando5)
        Me.tabMesasMandos.Controls.Add(Me.Mando6)
        Me.tabMesasMandos.Location = New System.Drawing.Point(7, 119)
        Me.tabMesasMandos.Name = "tabMesasMandos"
        Me.tabMesasMandos.SelectedIndex = 0
        Me.tabMesasMandos.Size = New System.Drawing.Size(683, 100)
        Me.tabMesasMandos.TabIndex = 11
        '
        'Mando1
        '
        Me.Mando1.Controls.Add(Me.txtMesasMando1)
        Me.Mando1.Location = New System.Drawing.Point(4, 26)
        Me.Mando1.Name = "Mando1"
        Me.Mando1.Padding = New System.Windows.Forms.Padding(3)
        Me.Mando1.Size = New System.Drawing.Size(675, 70)
        Me.Mando1.TabIndex = 0
        Me.Mando1.Text = "Mando 1"
        Me.Mando1.UseVisualStyleBackColor = True
        '
        'txtMesasMando1
        '
        Me.txtMesasMando1.Location = New System.Drawing.Point(6, 24)
        Me.txtMesasMando1.Name = "txtMesasMando1"
        Me.txtMesasMando1.Size = New System.Drawing.Size(663, 22)
        Me.txtMesasMando1.TabIndex = 10
        '
        'Mando2
        '
        Me.Mando2.Controls.Add(Me.txtMesasMando2)
        Me.Mando2.Location = New System.Drawing.Point(4, 26)
        Me.Mando2.Name = "Mando2"
        Me.Mando2.Padding = New System.Windows.Forms.Padding(3)
        Me.Mando2.Size = New System.Drawing.Size(675, 70)
        Me.Mando2.TabIndex = 1
        Me.Mando2.Text = "Mando 2"
        Me.Mando2.UseVisualStyleBackColor = True
        '
        'txtMesasMando2
        '
        Me.txtMesasMando2.Location = New System.Drawing.Point(6, 24)
        Me.txtMesasMando2.Name = "txtMesasMando2"
        Me.txtMesasMando2.Size = New System.Drawing.Size(663, 22)
        Me.txtMesasMando2.TabIndex = 11
        '
        'Mando3
        '
        Me.Mando3.Controls.Add(Me.txtMesasMando3)
        Me.Mando3.Location = New System.Drawing.Point(4, 26)
        Me.Mando3.Name = "Mando3"
        Me.Mando3.Size = New System.Drawing.Size(675, 70)
        Me.Mando3.TabIndex = 2
        Me.Mando3.Text = "Mando 3"
        Me.Mando3.UseVisualStyleBackColor = True
        '
        'txtMesasMando3
        '
        Me.txtMesasMando3.Location = New System.Drawing.Point(6, 24)
        Me.txtMesasMando3.Name = "txtMesasMando3"
        Me.txtMesasMando3.Size = New System.Drawing.Size(663, 22)
        Me.txtMesasMando3.TabIndex = 11
        '
        'Mando4
        '
        Me.Mando4.Controls.Add(Me.txtMesasMando4)
        Me.Mando4.Location = New System.Drawing.Point(4, 26)
        Me.Mando4.Name = "Mando4"
        Me.Mando4.Size = New System.Drawing.Size(675, 70)
        Me.Mando4.TabIndex = 3
        Me.Mando4.Text = "Mando 4"
        Me.Mando4.UseVisualStyleBackColor = True
        '
        'txtMesasMando4
        '
        Me.txtMesasMando4.Location = New System.Drawing.Point(6, 24)
        Me.txtMesasMando4.Name = "txtMesasMando4"
        Me.txtMesasMando4.Size = New System.Drawing.Size(663, 22)
        Me.txtMesasMando4.TabIndex = 11
        '
        'Mando5
        '
        Me.Mando5.Controls.Add(Me.txtMesasMando5)
        Me.Mando5.Location = New System.Drawing.Point(4, 26)
        Me.Mando5.Name = "Mando5"
        Me.Mando5.Size = New System.Drawing.Size(675, 70)
        Me.Mando5.TabIndex = 4
        Me.Mando5.Text = "Mando 5"
        Me.Mando5.UseVisualStyleBackColor = True
        '
        'txtMesasMando5
        '
        Me.txtMesasMando5.Location = New System.Drawing.Point(6, 24)
        Me.txtMesasMando5.Name = "txtMesasMando5"
        Me.txtMesasMando5.Size = New System.Drawing.Size(663, 22)
        Me.txtMesasMando5.TabIndex = 11
        '
        'Mando6
        '
        Me.Mando6.Controls.Add(Me.txtMesasMando6)
        Me.Mando6.Location = New System.Drawing.Point(4, 26)
        Me.Mando6.Name = "Mando6"
        Me.Mando6.Size = New System.Drawing.Size(675, 70)
        Me.Mando6.TabIndex = 5
        Me.Mando6.Text = "Mando 6"
        Me.Mando6.UseVisualStyleBackColor = True
        '
        'txtMesasMando6
        '
        Me.txtMesasMando6.Location = New System.Drawing.Point(6, 24)
        Me.txtMesasMando6.Name = "txtMesasMando6"
        Me.txtMesasMando6.Size = New System.Drawing.Size(663, 22)
        Me.txtMesasMando6.TabIndex = 11
        '
        'butLeerMesasPoswin
        '
        Me.butLeerMesasPoswin.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butLeerMesasPoswin.Location = New System.Drawing.Point(607, 33)
        Me.butLeerMesasPoswin.Name = "butLeerMesasPoswin"
        Me.butLeerMesasPoswin.Size = New System.Drawing.Size(75, 24)
        Me.butLeerMesasPoswin.TabIndex = 5
        Me.butLeerMesasPoswin.Text = "Leer"
        Me.butLeerMesasPoswin.UseVisualStyleBackColor = True
        '
        'txtMesasTodas
        '
        Me.txtMesasTodas.Location = New System.Drawing.Point(78, 35)
        Me.txtMesasTodas.Name = "txtMesasTodas"
        Me.txtMesasTodas.Size = New System.Drawing.Size(523, 22)
        Me.txtMesasTodas.TabIndex = 4
        '
        'lblMesas
        '
        Me.lblMesas.AutoSize = True
        Me.lblMesas.Location = New System.Drawing.Point(4, 35)
        Me.lblMesas.Name = "lblMesas"
        Me.lblMesas.Size = New System.Drawing.Size(43, 17)
        Me.lblMesas.TabIndex = 3
        Me.lblMesas.Text = "Todas"
        '
        'butAccesoLicencia
        '
        Me.butAccesoLicencia.Location = New System.Drawing.Point(13, 500)
        Me.butAccesoLicencia.Name = "butAccesoLicencia"
        Me.butAccesoLicencia.Size = New System.Drawing.Size(187, 45)
        Me.butAccesoLicencia.TabIndex = 2
        Me.butAccesoLicencia.Text = "Licencia del Programa"
        Me.butAccesoLicencia.UseVisualStyleBackColor = True
        '
        'butSalir
        '
        Me.butSalir.Location = New System.Drawing.Point(538, 500)
        Me.butSalir.Name = "butSalir"
        Me.butSalir.Size = New System.Drawing.Size(187, 45)
        Me.butSalir.TabIndex = 3
        Me.butSalir.Text = "Salir"
        Me.butSalir.UseVisualStyleBackColor = True
        '
        'frmConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(747, 557)
        Me.ControlBox = False
        Me.Controls.Add(Me.butSalir)
        Me.Controls.Add(Me.butAccesoLicencia)
        Me.Controls.Add(Me.contMesas)
        Me.Controls.Add(Me.contConfiguracion)
        Me.Font = New System.Drawing.Font("Ubuntu", 9.749999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "frmConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuración del Servidor de comandas"
        Me.contConfiguracion.ResumeLayout(False)
        Me.contConfiguracion.PerformLayout()
        Me.contMesas.ResumeLayout(False)
        Me.contMesas.PerformLayout()
        Me.tabMesasMandos.ResumeLayout(False)
        Me.Mando1.ResumeLayout(False)
        Me.Mando1.PerformLayout()
        Me.Mando2.ResumeLayout(False)
        Me.Mando2.PerformLayout()
        Me.Mando3.ResumeLayout(False)
        Me.Mando3.PerformLayout()
        Me.Mando4.ResumeLayout(False)
        Me.Mando4.PerformLayout()
        Me.Mando5.ResumeLayout(False)
        Me.Mando5.PerformLayout()
        Me.Mando6.ResumeLayout(False)
        Me.Mando6.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents contConfiguracion As System.Windows.Forms.GroupBox
    Friend WithEvents butLecturaINI As System.Windows.Forms.Button
    Friend WithEvents chkSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents txtPoswinPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPoswinPort As System.Windows.Forms.Label
    Friend WithEvents txtPoswinIP As System.Windows.Forms.TextBox
    Friend WithEvents lblPoswinIP As System.Windows.Forms.Label
    Friend WithEvents butCarpetaImagenes As System.Windows.Forms.Button
    Friend WithEvents txtCarpetaImagenes As System.Windows.Forms.TextBox
    Friend WithEvents lblCarpetaDeImagenes As System.Windows.Forms.Label
    Friend WithEvents contMesas As System.Windows.Forms.GroupBox
    Friend WithEvents txtMesasMando1 As System.Windows.Forms.TextBox
    Friend WithEvents butLeerMesasPoswin As System.Windows.Forms.Button
    Friend WithEvents txtMesasTodas As System.Windows.Forms.TextBox
    Friend WithEvents lblMesas As System.Windows.Forms.Label
    Friend WithEvents tabMesasMandos As System.Windows.Forms.TabControl
    Friend WithEvents Mando1 As System.Windows.Forms.TabPage
    Friend WithEvents Mando2 As System.Windows.Forms.TabPage
    Friend WithEvents txtMesasMando2 As System.Windows.Forms.TextBox
    Friend WithEvents Mando3 As System.Windows.Forms.TabPage
    Friend WithEvents txtMesasMando3 As System.Windows.Forms.TextBox
    Friend WithEvents Mando4 As System.Windows.Forms.TabPage
    Friend WithEvents txtMesasMando4 As System.Windows.Forms.TextBox
    Friend WithEvents Mando5 As System.Windows.Forms.TabPage
    Friend WithEvents txtMesasMando5 As System.Windows.Forms.TextBox
    Friend WithEvents Mando6 As System.Windows.Forms.TabPage
    Friend WithEvents txtMesasMando6 As System.Windows.Forms.TextBox
    Friend WithEvents butAccesoLicencia As System.Windows.Forms.Button
    Friend WithEvents butSalir As System.Windows.Forms.Button
    Friend WithEvents rdoMesasDiferentesPorMando As System.Windows.Forms.RadioButton
    Friend WithEvents rdoListaMesasAutomatica As System.Windows.Forms.RadioButton
    Friend WithEvents chkArranqueDesdeTpv As System.Windows.Forms.CheckBox
End Class
