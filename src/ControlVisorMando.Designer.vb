<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlVisorMando
    Inherits System.Windows.Forms.UserControl

    'UserControl1 reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabMando = New System.Windows.Forms.TabPage()
        Me.lblParam = New System.Windows.Forms.Label()
        Me.lblNumTicket = New System.Windows.Forms.Label()
        Me.lblImpresion = New System.Windows.Forms.Label()
        Me.lblCobraMesa = New System.Windows.Forms.Label()
        Me.lblEstadoMesa = New System.Windows.Forms.Label()
        Me.lblGrabaMesa = New System.Windows.Forms.Label()
        Me.lblLeeMesa = New System.Windows.Forms.Label()
        Me.lblMesasAbiertas = New System.Windows.Forms.Label()
        Me.lblActualizaFiles = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.TabConfig = New System.Windows.Forms.TabPage()
        Me.chkSEGCambiarImportes = New System.Windows.Forms.CheckBox()
        Me.chkSEGInvitacionTotal = New System.Windows.Forms.CheckBox()
        Me.chkSEGAnularLineas = New System.Windows.Forms.CheckBox()
        Me.chkAgruparPlus = New System.Windows.Forms.CheckBox()
        Me.chkPLUMantener = New System.Windows.Forms.CheckBox()
        Me.chkPLULista = New System.Windows.Forms.CheckBox()
        Me.chkFAMMantener = New System.Windows.Forms.CheckBox()
        Me.chkFAMLista = New System.Windows.Forms.CheckBox()
        Me.TabControl.SuspendLayout()
        Me.TabMando.SuspendLayout()
        Me.TabConfig.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabMando)
        Me.TabControl.Controls.Add(Me.TabConfig)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(256, 271)
        Me.TabControl.TabIndex = 0
        '
        'TabMando
        '
        Me.TabMando.BackColor = System.Drawing.Color.FromArgb(CType(CType(181, Byte), Integer), CType(CType(182, Byte), Integer), CType(CType(148, Byte), Integer))
        Me.TabMando.Controls.Add(Me.lblParam)
        Me.TabMando.Controls.Add(Me.lblNumTicket)
        Me.TabMando.Controls.Add(Me.lblImpresion)
        Me.TabMando.Controls.Add(Me.lblCobraMesa)
        Me.TabMando.Controls.Add(Me.lblEstadoMesa)
        Me.TabMando.Controls.Add(Me.lblGrabaMesa)
        Me.TabMando.Controls.Add(Me.lblLeeMesa)
        Me.TabMando.Controls.Add(Me.lblMesasAbiertas)
        Me.TabMando.Controls.Add(Me.lblActualizaFiles)
        Me.TabMando.Controls.Add(Me.lblStatus)
        Me.TabMando.Location = New System.Drawing.Point(4, 25)
        Me.TabMando.Name = "TabMando"
        Me.TabMando.Padding = New System.Windows.Forms.Padding(3)
        Me.TabMando.Size = New System.Drawing.Size(248, 242)
        Me.TabMando.TabIndex = 0
        Me.TabMando.Text = "Mando 1"
        '
        'lblParam
        '
        Me.lblParam.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblParam.BackColor = System.Drawing.Color.Transparent
        Me.lblParam.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblParam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblParam.Location = New System.Drawing.Point(7, 30)
        Me.lblParam.Name = "lblParam"
        Me.lblParam.Size = New System.Drawing.Size(235, 18)
        Me.lblParam.TabIndex = 9
        Me.lblParam.Text = "LECTURA PARÁMETROS"
        '
        'lblNumTicket
        '
        Me.lblNumTicket.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNumTicket.BackColor = System.Drawing.Color.Transparent
        Me.lblNumTicket.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumTicket.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblNumTicket.Location = New System.Drawing.Point(7, 207)
        Me.lblNumTicket.Name = "lblNumTicket"
        Me.lblNumTicket.Size = New System.Drawing.Size(235, 17)
        Me.lblNumTicket.TabIndex = 8
        Me.lblNumTicket.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblImpresion
        '
        Me.lblImpresion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblImpresion.BackColor = System.Drawing.Color.Transparent
        Me.lblImpresion.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImpresion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblImpresion.Location = New System.Drawing.Point(7, 185)
        Me.lblImpresion.Name = "lblImpresion"
        Me.lblImpresion.Size = New System.Drawing.Size(235, 17)
        Me.lblImpresion.TabIndex = 7
        Me.lblImpresion.Text = "IMPRESIÓN"
        '
        'lblCobraMesa
        '
        Me.lblCobraMesa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCobraMesa.BackColor = System.Drawing.Color.Transparent
        Me.lblCobraMesa.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCobraMesa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblCobraMesa.Location = New System.Drawing.Point(7, 163)
        Me.lblCobraMesa.Name = "lblCobraMesa"
        Me.lblCobraMesa.Size = New System.Drawing.Size(235, 17)
        Me.lblCobraMesa.TabIndex = 6
        Me.lblCobraMesa.Text = "COBRA MESA"
        '
        'lblEstadoMesa
        '
        Me.lblEstadoMesa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEstadoMesa.BackColor = System.Drawing.Color.Transparent
        Me.lblEstadoMesa.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstadoMesa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblEstadoMesa.Location = New System.Drawing.Point(7, 141)
        Me.lblEstadoMesa.Name = "lblEstadoMesa"
        Me.lblEstadoMesa.Size = New System.Drawing.Size(235, 17)
        Me.lblEstadoMesa.TabIndex = 5
        Me.lblEstadoMesa.Text = "ESTADO MESA"
        '
        'lblGrabaMesa
        '
        Me.lblGrabaMesa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGrabaMesa.BackColor = System.Drawing.Color.Transparent
        Me.lblGrabaMesa.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGrabaMesa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblGrabaMesa.Location = New System.Drawing.Point(7, 119)
        Me.lblGrabaMesa.Name = "lblGrabaMesa"
        Me.lblGrabaMesa.Size = New System.Drawing.Size(235, 17)
        Me.lblGrabaMesa.TabIndex = 4
        Me.lblGrabaMesa.Text = "GRABA MESA"
        '
        'lblLeeMesa
        '
        Me.lblLeeMesa.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLeeMesa.BackColor = System.Drawing.Color.Transparent
        Me.lblLeeMesa.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeeMesa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblLeeMesa.Location = New System.Drawing.Point(7, 97)
        Me.lblLeeMesa.Name = "lblLeeMesa"
        Me.lblLeeMesa.Size = New System.Drawing.Size(235, 17)
        Me.lblLeeMesa.TabIndex = 3
        Me.lblLeeMesa.Text = "LEE MESA"
        '
        'lblMesasAbiertas
        '
        Me.lblMesasAbiertas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMesasAbiertas.BackColor = System.Drawing.Color.Transparent
        Me.lblMesasAbiertas.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMesasAbiertas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblMesasAbiertas.Location = New System.Drawing.Point(7, 75)
        Me.lblMesasAbiertas.Name = "lblMesasAbiertas"
        Me.lblMesasAbiertas.Size = New System.Drawing.Size(235, 17)
        Me.lblMesasAbiertas.TabIndex = 2
        Me.lblMesasAbiertas.Text = "MESAS ABIERTAS"
        '
        'lblActualizaFiles
        '
        Me.lblActualizaFiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblActualizaFiles.BackColor = System.Drawing.Color.Transparent
        Me.lblActualizaFiles.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblActualizaFiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblActualizaFiles.Location = New System.Drawing.Point(7, 53)
        Me.lblActualizaFiles.Name = "lblActualizaFiles"
        Me.lblActualizaFiles.Size = New System.Drawing.Size(235, 17)
        Me.lblActualizaFiles.TabIndex = 1
        Me.lblActualizaFiles.Text = "ACTUALIZACIÓN FICHEROS"
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(7, 7)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(235, 18)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "ESTADO WIFI"
        '
        'TabConfig
        '
        Me.TabConfig.Controls.Add(Me.chkSEGCambiarImportes)
        Me.TabConfig.Controls.Add(Me.chkSEGInvitacionTotal)
        Me.TabConfig.Controls.Add(Me.chkSEGAnularLineas)
        Me.TabConfig.Controls.Add(Me.chkAgruparPlus)
        Me.TabConfig.Controls.Add(Me.chkPLUMantener)
        Me.TabConfig.Controls.Add(Me.chkPLULista)
        Me.TabConfig.Controls.Add(Me.chkFAMMantener)
        Me.TabConfig.Controls.Add(Me.chkFAMLista)
        Me.TabConfig.Location = New System.Drawing.Point(4, 25)
        Me.TabConfig.Name = "TabConfig"
        Me.TabConfig.Padding = New System.Windows.Forms.Padding(3)
        Me.TabConfig.Size = New System.Drawing.Size(248, 242)
        Me.TabConfig.TabIndex = 1
        Me.TabConfig.Text = "Configuración"
        Me.TabConfig.UseVisualStyleBackColor = True
        '
        'chkSEGCambiarImportes
        '
        Me.chkSEGCambiarImportes.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSEGCambiarImportes.Location = New System.Drawing.Point(7, 217)
        Me.chkSEGCambiarImportes.Name = "chkSEGCambiarImportes"
        Me.chkSEGCambiarImportes.Size = New System.Drawing.Size(232, 23)
        Me.chkSEGCambiarImportes.TabIndex = 9
        Me.chkSEGCambiarImportes.Text = "Cambio de IMPORTES"
        Me.chkSEGCambiarImportes.UseVisualStyleBackColor = True
        '
        'chkSEGInvitacionTotal
        '
        Me.chkSEGInvitacionTotal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSEGInvitacionTotal.Location = New System.Drawing.Point(7, 187)
        Me.chkSEGInvitacionTotal.Name = "chkSEGInvitacionTotal"
        Me.chkSEGInvitacionTotal.Size = New System.Drawing.Size(232, 23)
        Me.chkSEGInvitacionTotal.TabIndex = 8
        Me.chkSEGInvitacionTotal.Text = "INVITACIÓN al Total"
        Me.chkSEGInvitacionTotal.UseVisualStyleBackColor = True
        '
        'chkSEGAnularLineas
        '
        Me.chkSEGAnularLineas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSEGAnularLineas.Location = New System.Drawing.Point(7, 157)
        Me.chkSEGAnularLineas.Name = "chkSEGAnularLineas"
        Me.chkSEGAnularLineas.Size = New System.Drawing.Size(232, 23)
        Me.chkSEGAnularLineas.TabIndex = 7
        Me.chkSEGAnularLineas.Text = "ANULAR Lineas"
        Me.chkSEGAnularLineas.UseVisualStyleBackColor = True
        '
        'chkAgruparPlus
        '
        Me.chkAgruparPlus.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAgruparPlus.Location = New System.Drawing.Point(7, 127)
        Me.chkAgruparPlus.Name = "chkAgruparPlus"
        Me.chkAgruparPlus.Size = New System.Drawing.Size(232, 23)
        Me.chkAgruparPlus.TabIndex = 4
        Me.chkAgruparPlus.Text = "AGRUPAR PLUs"
        Me.chkAgruparPlus.UseVisualStyleBackColor = True
        '
        'chkPLUMantener
        '
        Me.chkPLUMantener.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPLUMantener.Location = New System.Drawing.Point(7, 97)
        Me.chkPLUMantener.Name = "chkPLUMantener"
        Me.chkPLUMantener.Size = New System.Drawing.Size(232, 23)
        Me.chkPLUMantener.TabIndex = 3
        Me.chkPLUMantener.Text = "PLU Mantener en pantalla"
        Me.chkPLUMantener.UseVisualStyleBackColor = True
        '
        'chkPLULista
        '
        Me.chkPLULista.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPLULista.Location = New System.Drawing.Point(7, 67)
        Me.chkPLULista.Name = "chkPLULista"
        Me.chkPLULista.Size = New System.Drawing.Size(232, 23)
        Me.chkPLULista.TabIndex = 2
        Me.chkPLULista.Text = "PLU ver en formato Lista"
        Me.chkPLULista.UseVisualStyleBackColor = True
        '
        'chkFAMMantener
        '
        Me.chkFAMMantener.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFAMMantener.Location = New System.Drawing.Point(7, 37)
        Me.chkFAMMantener.Name = "chkFAMMantener"
        Me.chkFAMMantener.Size = New System.Drawing.Size(232, 23)
        Me.chkFAMMantener.TabIndex = 1
        Me.chkFAMMantener.Text = "FAMILIA Mantener en pantalla"
        Me.chkFAMMantener.UseVisualStyleBackColor = True
        '
        'chkFAMLista
        '
        Me.chkFAMLista.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFAMLista.Location = New System.Drawing.Point(7, 7)
        Me.chkFAMLista.Name = "chkFAMLista"
        Me.chkFAMLista.Size = New System.Drawing.Size(232, 23)
        Me.chkFAMLista.TabIndex = 0
        Me.chkFAMLista.Text = "FAMILIA ver en formato Lista"
        Me.chkFAMLista.UseVisualStyleBackColor = True
        '
        'ControlVisorMando
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.Controls.Add(Me.TabControl)
        Me.Font = New System.Drawing.Font("Ubuntu", 8.999999!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ControlVisorMando"
        Me.Size = New System.Drawing.Size(256, 271)
        Me.TabControl.ResumeLayout(False)
        Me.TabMando.ResumeLayout(False)
        Me.TabConfig.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabMando As System.Windows.Forms.TabPage
    Friend WithEvents lblActualizaFiles As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents TabConfig As System.Windows.Forms.TabPage
    Friend WithEvents lblNumTicket As System.Windows.Forms.Label
    Friend WithEvents lblImpresion As System.Windows.Forms.Label
    Friend WithEvents lblCobraMesa As System.Windows.Forms.Label
    Friend WithEvents lblEstadoMesa As System.Windows.Forms.Label
    Friend WithEvents lblGrabaMesa As System.Windows.Forms.Label
    Friend WithEvents lblLeeMesa As System.Windows.Forms.Label
    Friend WithEvents lblMesasAbiertas As System.Windows.Forms.Label
    Friend WithEvents chkFAMLista As System.Windows.Forms.CheckBox
    Friend WithEvents chkSEGInvitacionTotal As System.Windows.Forms.CheckBox
    Friend WithEvents chkSEGAnularLineas As System.Windows.Forms.CheckBox
    Friend WithEvents chkAgruparPlus As System.Windows.Forms.CheckBox
    Friend WithEvents chkPLUMantener As System.Windows.Forms.CheckBox
    Friend WithEvents chkPLULista As System.Windows.Forms.CheckBox
    Friend WithEvents chkFAMMantener As System.Windows.Forms.CheckBox
    Friend WithEvents lblParam As System.Windows.Forms.Label
    Friend WithEvents chkSEGCambiarImportes As System.Windows.Forms.CheckBox

End Class
