<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrincipal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.butConectar = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.butSocket = New System.Windows.Forms.Button()
        Me.cboChannelPort = New System.Windows.Forms.ComboBox()
        Me.lblMiIp = New System.Windows.Forms.Label()
        Me.butLeeINI = New System.Windows.Forms.Button()
        Me.butBD = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Status = New System.Windows.Forms.StatusStrip()
        Me.Version = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Caja = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ControlVisorMando1 = New raldavo.comandas.ControlVisorMando()
        Me.ControlVisorMando6 = New raldavo.comandas.ControlVisorMando()
        Me.ControlVisorMando5 = New raldavo.comandas.ControlVisorMando()
        Me.ControlVisorMando4 = New raldavo.comandas.ControlVisorMando()
        Me.ControlVisorMando3 = New raldavo.comandas.ControlVisorMando()
        Me.ControlVisorMando2 = New raldavo.comandas.ControlVisorMando()
        Me.lblVisorOperador = New System.Windows.Forms.Label()
        Me.Licencia = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.Status.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPort
        '
        Me.txtPort.Font = New System.Drawing.Font("Ubuntu", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPort.Location = New System.Drawing.Point(156, 99)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(40, 25)
        Me.txtPort.TabIndex = 1
        Me.txtPort.Text = "85"
        Me.txtPort.Visible = False
        '
        'butConectar
        '
        Me.butConectar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butConectar.Font = New System.Drawing.Font("Ubuntu", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butConectar.Location = New System.Drawing.Point(8, 131)
        Me.butConectar.Name = "butConectar"
        Me.butConectar.Size = New System.Drawing.Size(201, 45)
        Me.butConectar.TabIndex = 2
        Me.butConectar.Text = "Conectar"
        Me.butConectar.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.butSocket)
        Me.GroupBox1.Controls.Add(Me.cboChannelPort)
        Me.GroupBox1.Controls.Add(Me.lblMiIp)
        Me.GroupBox1.Controls.Add(Me.txtPort)
        Me.GroupBox1.Controls.Add(Me.butConectar)
        Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(793, 202)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(216, 233)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "TCP/IP"
        '
        'butSocket
        '
        Me.butSocket.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butSocket.Font = New System.Drawing.Font("Ubuntu", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butSocket.Location = New System.Drawing.Point(8, 181)
        Me.butSocket.Name = "butSocket"
        Me.butSocket.Size = New System.Drawing.Size(201, 45)
        Me.butSocket.TabIndex = 14
        Me.butSocket.Text = "Comunicación con PosWin"
        Me.butSocket.UseCompatibleTextRendering = True
        Me.butSocket.UseVisualStyleBackColor = True
        '
        'cboChannelPort
        '
        Me.cboChannelPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboChannelPort.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboChannelPort.Font = New System.Drawing.Font("Ubuntu", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboChannelPort.FormattingEnabled = True
        Me.cboChannelPort.Location = New System.Drawing.Point(8, 95)
        Me.cboChannelPort.Name = "cboChannelPort"
        Me.cboChannelPort.Size = New System.Drawing.Size(199, 28)
        Me.cboChannelPort.TabIndex = 13
        '
        'lblMiIp
        '
        Me.lblMiIp.AutoSize = True
        Me.lblMiIp.Font = New System.Drawing.Font("Ubuntu", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMiIp.Location = New System.Drawing.Point(13, 18)
        Me.lblMiIp.Name = "lblMiIp"
        Me.lblMiIp.Size = New System.Drawing.Size(74, 25)
        Me.lblMiIp.TabIndex = 5
        Me.lblMiIp.Text = "0.0.0.0"
        '
        'butLeeINI
        '
        Me.butLeeINI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butLeeINI.Font = New System.Drawing.Font("Ubuntu", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butLeeINI.Location = New System.Drawing.Point(8, 74)
        Me.butLeeINI.Name = "butLeeINI"
        Me.butLeeINI.Size = New System.Drawing.Size(201, 45)
        Me.butLeeINI.TabIndex = 12
        Me.butLeeINI.Text = "Configuración"
        Me.butLeeINI.UseVisualStyleBackColor = True
        '
        'butBD
        '
        Me.butBD.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butBD.Font = New System.Drawing.Font("Ubuntu", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butBD.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.butBD.Location = New System.Drawing.Point(8, 21)
        Me.butBD.Name = "butBD"
        Me.butBD.Size = New System.Drawing.Size(201, 45)
        Me.butBD.TabIndex = 2
        Me.butBD.Text = "Refrescar Datos"
        Me.butBD.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(793, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(216, 100)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 20
        Me.PictureBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.butBD)
        Me.GroupBox2.Controls.Add(Me.butLeeINI)
        Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(793, 434)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(216, 132)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        '
        'Status
        '
        Me.Status.Font = New System.Drawing.Font("Ubuntu", 9.749999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Version, Me.Caja, Me.Licencia})
        Me.Status.Location = New System.Drawing.Point(0, 574)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(1014, 22)
        Me.Status.SizingGrip = False
        Me.Status.TabIndex = 23
        Me.Status.Text = "StatusStrip1"
        '
        'Version
        '
        Me.Version.Name = "Version"
        Me.Version.Size = New System.Drawing.Size(57, 17)
        Me.Version.Text = "Versión:"
        '
        'Caja
        '
        Me.Caja.Name = "Caja"
        Me.Caja.Size = New System.Drawing.Size(37, 17)
        Me.Caja.Text = "Caja:"
        '
        'ControlVisorMando1
        '
        Me.ControlVisorMando1.BackColor = System.Drawing.Color.Transparent
        Me.ControlVisorMando1.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlVisorMando1.Location = New System.Drawing.Point(10, 15)
        Me.ControlVisorMando1.Margin = New System.Windows.Forms.Padding(4)
        Me.ControlVisorMando1.Name = "ControlVisorMando1"
        Me.ControlVisorMando1.NumeroDeMando = CType(0, Byte)
        Me.ControlVisorMando1.Size = New System.Drawing.Size(256, 271)
        Me.ControlVisorMando1.TabIndex = 19
        '
        'ControlVisorMando6
        '
        Me.ControlVisorMando6.BackColor = System.Drawing.Color.Transparent
        Me.ControlVisorMando6.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlVisorMando6.Location = New System.Drawing.Point(530, 295)
        Me.ControlVisorMando6.Margin = New System.Windows.Forms.Padding(4)
        Me.ControlVisorMando6.Name = "ControlVisorMando6"
        Me.ControlVisorMando6.NumeroDeMando = CType(0, Byte)
        Me.ControlVisorMando6.Size = New System.Drawing.Size(256, 271)
        Me.ControlVisorMando6.TabIndex = 18
        '
        'ControlVisorMando5
        '
        Me.ControlVisorMando5.BackColor = System.Drawing.Color.Transparent
        Me.ControlVisorMando5.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlVisorMando5.Location = New System.Drawing.Point(270, 295)
        Me.ControlVisorMando5.Margin = New System.Windows.Forms.Padding(4)
        Me.ControlVisorMando5.Name = "ControlVisorMando5"
        Me.ControlVisorMando5.NumeroDeMando = CType(0, Byte)
        Me.ControlVisorMando5.Size = New System.Drawing.Size(256, 271)
        Me.ControlVisorMando5.TabIndex = 17
        '
        'ControlVisorMando4
        '
        Me.ControlVisorMando4.BackColor = System.Drawing.Color.Transparent
        Me.ControlVisorMando4.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlVisorMando4.Location = New System.Drawing.Point(10, 295)
        Me.ControlVisorMando4.Margin = New System.Windows.Forms.Padding(4)
        Me.ControlVisorMando4.Name = "ControlVisorMando4"
        Me.ControlVisorMando4.NumeroDeMando = CType(0, Byte)
        Me.ControlVisorMando4.Size = New System.Drawing.Size(256, 271)
        Me.ControlVisorMando4.TabIndex = 16
        '
        'ControlVisorMando3
        '
        Me.ControlVisorMando3.BackColor = System.Drawing.Color.Transparent
        Me.ControlVisorMando3.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlVisorMando3.Location = New System.Drawing.Point(530, 15)
        Me.ControlVisorMando3.Margin = New System.Windows.Forms.Padding(4)
        Me.ControlVisorMando3.Name = "ControlVisorMando3"
        Me.ControlVisorMando3.NumeroDeMando = CType(0, Byte)
        Me.ControlVisorMando3.Size = New System.Drawing.Size(256, 271)
        Me.ControlVisorMando3.TabIndex = 15
        '
        'ControlVisorMando2
        '
        Me.ControlVisorMando2.BackColor = System.Drawing.Color.Transparent
        Me.ControlVisorMando2.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ControlVisorMando2.Location = New System.Drawing.Point(270, 15)
        Me.ControlVisorMando2.Margin = New System.Windows.Forms.Padding(4)
        Me.ControlVisorMando2.Name = "ControlVisorMando2"
        Me.ControlVisorMando2.NumeroDeMando = CType(0, Byte)
        Me.ControlVisorMando2.Size = New System.Drawing.Size(256, 271)
        Me.ControlVisorMando2.TabIndex = 14
        '
        'lblVisorOperador
        '
        Me.lblVisorOperador.Location = New System.Drawing.Point(794, 119)
        Me.lblVisorOperador.Name = "lblVisorOperador"
        Me.lblVisorOperador.Size = New System.Drawing.Size(215, 80)
        Me.lblVisorOperador.TabIndex = 24
        '
        'Licencia
        '
        Me.Licencia.Name = "Licencia"
        Me.Licencia.Size = New System.Drawing.Size(0, 17)
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1014, 596)
        Me.Controls.Add(Me.lblVisorOperador)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ControlVisorMando1)
        Me.Controls.Add(Me.ControlVisorMando6)
        Me.Controls.Add(Me.ControlVisorMando5)
        Me.Controls.Add(Me.ControlVisorMando4)
        Me.Controls.Add(Me.ControlVisorMando3)
        Me.Controls.Add(Me.ControlVisorMando2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Font = New System.Drawing.Font("Ubuntu", 9.749999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.Text = "Comandas 5.0"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.Status.ResumeLayout(False)
        Me.Status.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents butConectar As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents butBD As System.Windows.Forms.Button
    Friend WithEvents lblMiIp As System.Windows.Forms.Label
    Friend WithEvents ControlVisorMando2 As raldavo.comandas.ControlVisorMando
    Friend WithEvents ControlVisorMando3 As raldavo.comandas.ControlVisorMando
    Friend WithEvents ControlVisorMando4 As raldavo.comandas.ControlVisorMando
    Friend WithEvents ControlVisorMando5 As raldavo.comandas.ControlVisorMando
    Friend WithEvents ControlVisorMando6 As raldavo.comandas.ControlVisorMando
    Friend WithEvents ControlVisorMando1 As raldavo.comandas.ControlVisorMando
    Friend WithEvents butLeeINI As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cboChannelPort As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Status As System.Windows.Forms.StatusStrip
    Friend WithEvents Version As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Caja As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents butSocket As System.Windows.Forms.Button
    Friend WithEvents lblVisorOperador As System.Windows.Forms.Label
    Friend WithEvents Licencia As System.Windows.Forms.ToolStripStatusLabel

End Class
