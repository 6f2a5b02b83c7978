<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVspMedir
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                Try
                    Vsp1.Dispose()
                Catch ex As Exception
                End Try
                Try
                    Vsp2.Dispose()
                Catch ex As Exception
                End Try
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVspMedir))
        Me.LV_Rutas = New FormVspMedir.RutaListView()
        Me.CH_Iconos = New System.Windows.Forms.ColumnHeader()
        Me.CH_Sensor = New System.Windows.Forms.ColumnHeader()
        Me.CH_Melrerix = New System.Windows.Forms.ColumnHeader()
        Me.CH_Canal = New System.Windows.Forms.ColumnHeader()
        Me.CH_Maquina = New System.Windows.Forms.ColumnHeader()
        Me.CH_Punto = New System.Windows.Forms.ColumnHeader()
        Me.CH_Aceleracion = New System.Windows.Forms.ColumnHeader()
        Me.CH_Velocidad = New System.Windows.Forms.ColumnHeader()
        Me.CH_Envolvente = New System.Windows.Forms.ColumnHeader()
        Me.IL_Iconos = New System.Windows.Forms.ImageList(Me.components)
        Me.SB_Melrerixs = New System.Windows.Forms.ToolStrip()
        Me.L_Vsp1Text = New System.Windows.Forms.ToolStripLabel()
        Me.L_Vsp1Status = New System.Windows.Forms.ToolStripLabel()
        Me.L_VspSeparador = New System.Windows.Forms.ToolStripSeparator()
        Me.L_Vsp2Text = New System.Windows.Forms.ToolStripLabel()
        Me.L_Vsp2Status = New System.Windows.Forms.ToolStripLabel()
        Me.IL_SensorStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.IL_CheckBox = New System.Windows.Forms.ImageList(Me.components)
        Me.P_Botones = New System.Windows.Forms.Panel()
        Me.B_Cancelar = New System.Windows.Forms.Button()
        Me.PB_Dalnolix = New System.Windows.Forms.PictureBox()
        Me.B_Imprimir = New System.Windows.Forms.Button()
        Me.B_Medir = New System.Windows.Forms.Button()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.SB_Duracion = New System.Windows.Forms.ToolStrip()
        Me.L_Duracion1Text = New System.Windows.Forms.ToolStripLabel()
        Me.L_Duracion1Value = New System.Windows.Forms.ToolStripLabel()
        Me.L_DuracionSep = New System.Windows.Forms.ToolStripSeparator()
        Me.L_Duracion2Text = New System.Windows.Forms.ToolStripLabel()
        Me.L_Duracion2Value = New System.Windows.Forms.ToolStripLabel()
        Me.SB_Melrerixs.SuspendLayout()
        Me.P_Botones.SuspendLayout()
        CType(Me.PB_Dalnolix, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SB_Duracion.SuspendLayout()
        Me.SuspendLayout()
        '
        'LV_Rutas
        '
        Me.LV_Rutas.CheckBoxes = True
        Me.LV_Rutas.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH_Iconos, Me.CH_Sensor, Me.CH_Melrerix, Me.CH_Canal, Me.CH_Maquina, Me.CH_Punto, Me.CH_Aceleracion, Me.CH_Velocidad, Me.CH_Envolvente})
        Me.LV_Rutas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV_Rutas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV_Rutas.FullRowSelect = True
        Me.LV_Rutas.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV_Rutas.HideSelection = False
        Me.LV_Rutas.LargeImageList = Me.IL_Iconos
        Me.LV_Rutas.Location = New System.Drawing.Point(0, 80)
        Me.LV_Rutas.MultiSelect = False
        Me.LV_Rutas.Name = "LV_Rutas"
        Me.LV_Rutas.OwnerDraw = True
        Me.LV_Rutas.Size = New System.Drawing.Size(984, 417)
        Me.LV_Rutas.SmallImageList = Me.IL_Iconos
        Me.LV_Rutas.TabIndex = 2
        Me.LV_Rutas.UseCompatibleStateImageBehavior = False
        Me.LV_Rutas.View = System.Windows.Forms.View.Details
        '
        'CH_Iconos
        '
        Me.CH_Iconos.Text = "MEDIR"
        '
        'CH_Sensor
        '
        Me.CH_Sensor.Text = "SENSOR"
        Me.CH_Sensor.Width = 80
        '
        'CH_Melrerix
        '
        Me.CH_Melrerix.Text = "VSP#"
        '
        'CH_Canal
        '
        Me.CH_Canal.Text = "CH#"
        '
        'CH_Maquina
        '
        Me.CH_Maquina.Text = "MÁQUINA"
        Me.CH_Maquina.Width = 160
        '
        'CH_Punto
        '
        Me.CH_Punto.Text = "PUNTO"
        Me.CH_Punto.Width = 160
        '
        'CH_Aceleracion
        '
        Me.CH_Aceleracion.Text = "ACELERACIÓN [g]"
        Me.CH_Aceleracion.Width = 120
        '
        'CH_Velocidad
        '
        Me.CH_Velocidad.Text = "VELOCIDAD [mm/s]"
        Me.CH_Velocidad.Width = 120
        '
        'CH_Envolvente
        '
        Me.CH_Envolvente.Text = "ENVOLVENTE [gE]"
        Me.CH_Envolvente.Width = 120
        '
        'IL_Iconos
        '
        Me.IL_Iconos.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL_Iconos.ImageSize = New System.Drawing.Size(24, 24)
        Me.IL_Iconos.TransparentColor = System.Drawing.Color.Transparent
        '
        'SB_Melrerixs
        '
        Me.SB_Melrerixs.AutoSize = False
        Me.SB_Melrerixs.CanOverflow = False
        Me.SB_Melrerixs.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SB_Melrerixs.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.SB_Melrerixs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.L_Vsp1Text, Me.L_Vsp1Status, Me.L_VspSeparador, Me.L_Vsp2Text, Me.L_Vsp2Status})
        Me.SB_Melrerixs.Location = New System.Drawing.Point(0, 0)
        Me.SB_Melrerixs.Name = "SB_Melrerixs"
        Me.SB_Melrerixs.Size = New System.Drawing.Size(984, 40)
        Me.SB_Melrerixs.TabIndex = 0
        '
        'L_Vsp1Text
        '
        Me.L_Vsp1Text.AutoSize = False
        Me.L_Vsp1Text.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.L_Vsp1Text.Name = "L_Vsp1Text"
        Me.L_Vsp1Text.Size = New System.Drawing.Size(96, 37)
        Me.L_Vsp1Text.Text = "Melrerix 1:"
        Me.L_Vsp1Text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Vsp1Status
        '
        Me.L_Vsp1Status.AutoSize = False
        Me.L_Vsp1Status.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Vsp1Status.Name = "L_Vsp1Status"
        Me.L_Vsp1Status.Size = New System.Drawing.Size(87, 37)
        Me.L_Vsp1Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_VspSeparador
        '
        Me.L_VspSeparador.Name = "L_VspSeparador"
        Me.L_VspSeparador.Size = New System.Drawing.Size(6, 40)
        '
        'L_Vsp2Text
        '
        Me.L_Vsp2Text.AutoSize = False
        Me.L_Vsp2Text.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.L_Vsp2Text.Name = "L_Vsp2Text"
        Me.L_Vsp2Text.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.L_Vsp2Text.Size = New System.Drawing.Size(96, 37)
        Me.L_Vsp2Text.Text = "Melrerix 2:"
        Me.L_Vsp2Text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Vsp2Status
        '
        Me.L_Vsp2Status.AutoSize = False
        Me.L_Vsp2Status.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Vsp2Status.Name = "L_Vsp2Status"
        Me.L_Vsp2Status.Size = New System.Drawing.Size(87, 37)
        Me.L_Vsp2Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IL_SensorStatus
        '
        Me.IL_SensorStatus.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL_SensorStatus.ImageSize = New System.Drawing.Size(24, 24)
        Me.IL_SensorStatus.TransparentColor = System.Drawing.Color.Transparent
        '
        'IL_CheckBox
        '
        Me.IL_CheckBox.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL_CheckBox.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL_CheckBox.TransparentColor = System.Drawing.Color.Transparent
        '
        'P_Botones
        '
        Me.P_Botones.Controls.Add(Me.B_Cancelar)
        Me.P_Botones.Controls.Add(Me.PB_Dalnolix)
        Me.P_Botones.Controls.Add(Me.B_Imprimir)
        Me.P_Botones.Controls.Add(Me.B_Medir)
        Me.P_Botones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Botones.Location = New System.Drawing.Point(0, 497)
        Me.P_Botones.Name = "P_Botones"
        Me.P_Botones.Size = New System.Drawing.Size(984, 64)
        Me.P_Botones.TabIndex = 3
        '
        'B_Cancelar
        '
        Me.B_Cancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancelar.Location = New System.Drawing.Point(852, 12)
        Me.B_Cancelar.Name = "B_Cancelar"
        Me.B_Cancelar.Size = New System.Drawing.Size(120, 40)
        Me.B_Cancelar.TabIndex = 1
        Me.B_Cancelar.Text = "Cancelar"
        Me.B_Cancelar.UseVisualStyleBackColor = True
        '
        'PB_Dalnolix
        '
        Me.PB_Dalnolix.Image = CType(resources.GetObject("PB_Dalnolix.Image"), System.Drawing.Image)
        Me.PB_Dalnolix.Location = New System.Drawing.Point(382, 20)
        Me.PB_Dalnolix.Name = "PB_Dalnolix"
        Me.PB_Dalnolix.Size = New System.Drawing.Size(120, 32)
        Me.PB_Dalnolix.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PB_Dalnolix.TabIndex = 8
        Me.PB_Dalnolix.TabStop = False
        Me.PB_Dalnolix.Visible = False
        '
        'B_Imprimir
        '
        Me.B_Imprimir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.B_Imprimir.Location = New System.Drawing.Point(12, 12)
        Me.B_Imprimir.Name = "B_Imprimir"
        Me.B_Imprimir.Size = New System.Drawing.Size(120, 40)
        Me.B_Imprimir.TabIndex = 2
        Me.B_Imprimir.Text = "Imprimir"
        Me.B_Imprimir.UseVisualStyleBackColor = True
        '
        'B_Medir
        '
        Me.B_Medir.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Medir.Location = New System.Drawing.Point(726, 12)
        Me.B_Medir.Name = "B_Medir"
        Me.B_Medir.Size = New System.Drawing.Size(120, 40)
        Me.B_Medir.TabIndex = 0
        Me.B_Medir.Text = "Medir"
        Me.B_Medir.UseVisualStyleBackColor = True
        '
        'PrintPreviewDialog
        '
        Me.PrintPreviewDialog.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog.Enabled = True
        Me.PrintPreviewDialog.Icon = CType(resources.GetObject("PrintPreviewDialog.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog.Name = "PrintPreviewDialog"
        Me.PrintPreviewDialog.Visible = False
        '
        'SB_Duracion
        '
        Me.SB_Duracion.AutoSize = False
        Me.SB_Duracion.CanOverflow = False
        Me.SB_Duracion.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SB_Duracion.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.SB_Duracion.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.L_Duracion1Text, Me.L_Duracion1Value, Me.L_DuracionSep, Me.L_Duracion2Text, Me.L_Duracion2Value})
        Me.SB_Duracion.Location = New System.Drawing.Point(0, 40)
        Me.SB_Duracion.Name = "SB_Duracion"
        Me.SB_Duracion.Size = New System.Drawing.Size(984, 40)
        Me.SB_Duracion.TabIndex = 1
        '
        'L_Duracion1Text
        '
        Me.L_Duracion1Text.AutoSize = False
        Me.L_Duracion1Text.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.L_Duracion1Text.Name = "L_Duracion1Text"
        Me.L_Duracion1Text.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.L_Duracion1Text.Size = New System.Drawing.Size(96, 37)
        Me.L_Duracion1Text.Text = "Duración:"
        Me.L_Duracion1Text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Duracion1Value
        '
        Me.L_Duracion1Value.AutoSize = False
        Me.L_Duracion1Value.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Duracion1Value.Name = "L_Duracion1Value"
        Me.L_Duracion1Value.Size = New System.Drawing.Size(87, 37)
        Me.L_Duracion1Value.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_DuracionSep
        '
        Me.L_DuracionSep.Name = "L_DuracionSep"
        Me.L_DuracionSep.Size = New System.Drawing.Size(6, 40)
        '
        'L_Duracion2Text
        '
        Me.L_Duracion2Text.AutoSize = False
        Me.L_Duracion2Text.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.L_Duracion2Text.Name = "L_Duracion2Text"
        Me.L_Duracion2Text.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.L_Duracion2Text.Size = New System.Drawing.Size(96, 37)
        Me.L_Duracion2Text.Text = "Duración:"
        Me.L_Duracion2Text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Duracion2Value
        '
        Me.L_Duracion2Value.AutoSize = False
        Me.L_Duracion2Value.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Duracion2Value.Name = "L_Duracion2Value"
        Me.L_Duracion2Value.Size = New System.Drawing.Size(87, 37)
        Me.L_Duracion2Value.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormVspMedir
        '
        Me.AcceptButton = Me.B_Medir
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancelar
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.LV_Rutas)
        Me.Controls.Add(Me.SB_Duracion)
        Me.Controls.Add(Me.P_Botones)
        Me.Controls.Add(Me.SB_Melrerixs)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormVspMedir"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Medición de la Ruta"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SB_Melrerixs.ResumeLayout(False)
        Me.SB_Melrerixs.PerformLayout()
        Me.P_Botones.ResumeLayout(False)
        CType(Me.PB_Dalnolix, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SB_Duracion.ResumeLayout(False)
        Me.SB_Duracion.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents LV_Rutas As RutaListView
    Private WithEvents CH_Melrerix As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Canal As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Sensor As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Maquina As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Punto As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Aceleracion As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Velocidad As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Envolvente As System.Windows.Forms.ColumnHeader
    Private WithEvents SB_Melrerixs As System.Windows.Forms.ToolStrip
    Private WithEvents L_Vsp1Text As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_Vsp1Status As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_VspSeparador As System.Windows.Forms.ToolStripSeparator
    Private WithEvents L_Vsp2Text As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_Vsp2Status As System.Windows.Forms.ToolStripLabel
    Private WithEvents IL_SensorStatus As System.Windows.Forms.ImageList
    Private WithEvents CH_Iconos As System.Windows.Forms.ColumnHeader
    Private WithEvents IL_Iconos As System.Windows.Forms.ImageList
    Private WithEvents IL_CheckBox As System.Windows.Forms.ImageList
    Private WithEvents P_Botones As System.Windows.Forms.Panel
    Private WithEvents B_Medir As System.Windows.Forms.Button
    Private WithEvents B_Imprimir As System.Windows.Forms.Button
    Private WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Private WithEvents PrintPreviewDialog As System.Windows.Forms.PrintPreviewDialog
    Private WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Private WithEvents PB_Dalnolix As System.Windows.Forms.PictureBox
    Private WithEvents Timer As System.Windows.Forms.Timer
    Private WithEvents B_Cancelar As System.Windows.Forms.Button

    Private WithEvents SB_Duracion As System.Windows.Forms.ToolStrip
    Private WithEvents L_Duracion1Text As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_Duracion1Value As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_DuracionSep As System.Windows.Forms.ToolStripSeparator
    Private WithEvents L_Duracion2Text As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_Duracion2Value As System.Windows.Forms.ToolStripLabel
End Class
