<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicencia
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLicencia))
        Me.contLicencia = New System.Windows.Forms.GroupBox
        Me.txtClaveSeguridad = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAsociadoA = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNumeroSerie = New System.Windows.Forms.TextBox
        Me.lblPoswinPort = New System.Windows.Forms.Label
        Me.butCancelar = New System.Windows.Forms.Button
        Me.butComprobar = New System.Windows.Forms.Button
        Me.contLicencia.SuspendLayout()
        Me.SuspendLayout()
        '
        'contLicencia
        '
        Me.contLicencia.Controls.Add(Me.txtClaveSeguridad)
        Me.contLicencia.Controls.Add(Me.Label2)
        Me.contLicencia.Controls.Add(Me.txtAsociadoA)
        Me.contLicencia.Controls.Add(Me.Label1)
        Me.contLicencia.Controls.Add(Me.txtNumeroSerie)
        Me.contLicencia.Controls.Add(Me.lblPoswinPort)
        Me.contLicencia.Location = New System.Drawing.Point(13, 13)
        Me.contLicencia.Name = "contLicencia"
        Me.contLicencia.Size = New System.Drawing.Size(431, 183)
        Me.contLicencia.TabIndex = 0
        Me.contLicencia.TabStop = False
        Me.contLicencia.Text = "Licencia"
        '
        'txtClaveSeguridad
        '
        Me.txtClaveSeguridad.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtClaveSeguridad.Location = New System.Drawing.Point(173, 125)
        Me.txtClaveSeguridad.Name = "txtClaveSeguridad"
        Me.txtClaveSeguridad.Size = New System.Drawing.Size(220, 29)
        Me.txtClaveSeguridad.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(141, 19)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Clave de Seguridad"
        '
        'txtAsociadoA
        '
        Me.txtAsociadoA.CausesValidation = False
        Me.txtAsociadoA.Enabled = False
        Me.txtAsociadoA.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAsociadoA.Location = New System.Drawing.Point(173, 82)
        Me.txtAsociadoA.MaxLength = 17
        Me.txtAsociadoA.Name = "txtAsociadoA"
        Me.txtAsociadoA.ReadOnly = True
        Me.txtAsociadoA.Size = New System.Drawing.Size(220, 29)
        Me.txtAsociadoA.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(22, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 19)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Asociado a"
        '
        'txtNumeroSerie
        '
        Me.txtNumeroSerie.Font = New System.Drawing.Font("Courier New", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumeroSerie.Location = New System.Drawing.Point(173, 40)
        Me.txtNumeroSerie.MaxLength = 17
        Me.txtNumeroSerie.Name = "txtNumeroSerie"
        Me.txtNumeroSerie.Size = New System.Drawing.Size(220, 29)
        Me.txtNumeroSerie.TabIndex = 8
        '
        'lblPoswinPort
        '
        Me.lblPoswinPort.AutoSize = True
        Me.lblPoswinPort.Location = New System.Drawing.Point(22, 40)
        Me.lblPoswinPort.Name = "lblPoswinPort"
        Me.lblPoswinPort.Size = New System.Drawing.Size(125, 19)
        Me.lblPoswinPort.TabIndex = 7
        Me.lblPoswinPort.Text = "Número de Serie"
        '
        'butCancelar
        '
        Me.butCancelar.Location = New System.Drawing.Point(13, 215)
        Me.butCancelar.Name = "butCancelar"
        Me.butCancelar.Size = New System.Drawing.Size(134, 34)
        Me.butCancelar.TabIndex = 1
        Me.butCancelar.Text = "Cancelar"
        Me.butCancelar.UseVisualStyleBackColor = True
        '
        'butComprobar
        '
        Me.butComprobar.Location = New System.Drawing.Point(310, 215)
        Me.butComprobar.Name = "butComprobar"
        Me.butComprobar.Size = New System.Drawing.Size(134, 34)
        Me.butComprobar.TabIndex = 2
        Me.butComprobar.Text = "Comprobar"
        Me.butComprobar.UseVisualStyleBackColor = True
        '
        'frmLicencia
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(461, 269)
        Me.ControlBox = False
        Me.Controls.Add(Me.butComprobar)
        Me.Controls.Add(Me.butCancelar)
        Me.Controls.Add(Me.contLicencia)
        Me.Font = New System.Drawing.Font("Ubuntu", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmLicencia"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Datos de la licencia de uso."
        Me.contLicencia.ResumeLayout(False)
        Me.contLicencia.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents contLicencia As System.Windows.Forms.GroupBox
    Friend WithEvents txtClaveSeguridad As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtAsociadoA As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtNumeroSerie As System.Windows.Forms.TextBox
    Friend WithEvents lblPoswinPort As System.Windows.Forms.Label
    Friend WithEvents butCancelar As System.Windows.Forms.Button
    Friend WithEvents butComprobar As System.Windows.Forms.Button
End Class
