<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVspProgress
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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVspProgress))
        Me.LV_Analisis = New Dalnolix.Route.OnLine.App.FormVspProgress.AnalisisListView()
        Me.CH_Paso = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Melrerix = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Canal = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Maquina = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Punto = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Variable = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Espectro = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_FormaDeOnda = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CH_Progreso = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.IL_Iconos = New System.Windows.Forms.ImageList(Me.components)
        Me.SB_Melrerixs = New System.Windows.Forms.ToolStrip()
        Me.L_Vsp1Text = New System.Windows.Forms.ToolStripLabel()
        Me.PB_Vsp1Progress = New System.Windows.Forms.ToolStripProgressBar()
        Me.L_Vsp1Status = New System.Windows.Forms.ToolStripLabel()
        Me.L_VspSeparador = New System.Windows.Forms.ToolStripSeparator()
        Me.L_Vsp2Text = New System.Windows.Forms.ToolStripLabel()
        Me.PB_Vsp2Progress = New System.Windows.Forms.ToolStripProgressBar()
        Me.L_Vsp2Status = New System.Windows.Forms.ToolStripLabel()
        Me.IL_SensorStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.IL_CheckBox = New System.Windows.Forms.ImageList(Me.components)
        Me.P_Botones = New System.Windows.Forms.Panel()
        Me.B_Aceptar = New System.Windows.Forms.Button()
        Me.P_Separador = New System.Windows.Forms.Panel()
        Me.B_Cancelar = New System.Windows.Forms.Button()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.SB_Progreso = New System.Windows.Forms.ToolStrip()
        Me.L_TiempoText = New System.Windows.Forms.ToolStripLabel()
        Me.L_TiempoValue = New System.Windows.Forms.ToolStripLabel()
        Me.L_PrgSeparador = New System.Windows.Forms.ToolStripSeparator()
        Me.L_AnalisisText = New System.Windows.Forms.ToolStripLabel()
        Me.L_AnalisisValue = New System.Windows.Forms.ToolStripLabel()
        Me.SB_Melrerixs.SuspendLayout()
        Me.P_Botones.SuspendLayout()
        Me.SB_Progreso.SuspendLayout()
        Me.SuspendLayout()
        '
        'LV_Analisis
        '
        Me.LV_Analisis.CheckBoxes = True
        Me.LV_Analisis.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH_Paso, Me.CH_Melrerix, Me.CH_Canal, Me.CH_Maquina, Me.CH_Punto, Me.CH_Variable, Me.CH_Espectro, Me.CH_FormaDeOnda, Me.CH_Progreso})
        Me.LV_Analisis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV_Analisis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV_Analisis.FullRowSelect = True
        Me.LV_Analisis.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV_Analisis.HideSelection = False
        Me.LV_Analisis.LargeImageList = Me.IL_Iconos
        Me.LV_Analisis.Location = New System.Drawing.Point(0, 80)
        Me.LV_Analisis.MultiSelect = False
        Me.LV_Analisis.Name = "LV_Analisis"
        Me.LV_Analisis.OwnerDraw = True
        Me.LV_Analisis.Size = New System.Drawing.Size(1173, 617)
        Me.LV_Analisis.SmallImageList = Me.IL_Iconos
        Me.LV_Analisis.TabIndex = 2
        Me.LV_Analisis.UseCompatibleStateImageBehavior = False
        Me.LV_Analisis.View = System.Windows.Forms.View.Details
        '
        'CH_Paso
        '
        Me.CH_Paso.Text = "PASO"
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
        'CH_Variable
        '
        Me.CH_Variable.Text = "VARIABLE"
        Me.CH_Variable.Width = 120
        '
        'CH_Espectro
        '
        Me.CH_Espectro.Text = "ESPECTRO"
        Me.CH_Espectro.Width = 140
        '
        'CH_FormaDeOnda
        '
        Me.CH_FormaDeOnda.Text = "FORMA DE ONDA"
        Me.CH_FormaDeOnda.Width = 140
        '
        'CH_Progreso
        '
        Me.CH_Progreso.Text = "PROGRESO"
        Me.CH_Progreso.Width = 320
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
        Me.SB_Melrerixs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.L_Vsp1Text, Me.PB_Vsp1Progress, Me.L_Vsp1Status, Me.L_VspSeparador, Me.L_Vsp2Text, Me.PB_Vsp2Progress, Me.L_Vsp2Status})
        Me.SB_Melrerixs.Location = New System.Drawing.Point(0, 0)
        Me.SB_Melrerixs.Name = "SB_Melrerixs"
        Me.SB_Melrerixs.Size = New System.Drawing.Size(1173, 40)
        Me.SB_Melrerixs.TabIndex = 0
        '
        'L_Vsp1Text
        '
        Me.L_Vsp1Text.AutoSize = False
        Me.L_Vsp1Text.Name = "L_Vsp1Text"
        Me.L_Vsp1Text.Size = New System.Drawing.Size(96, 37)
        Me.L_Vsp1Text.Text = "Melrerix 1:"
        Me.L_Vsp1Text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PB_Vsp1Progress
        '
        Me.PB_Vsp1Progress.AutoSize = False
        Me.PB_Vsp1Progress.Name = "PB_Vsp1Progress"
        Me.PB_Vsp1Progress.Padding = New System.Windows.Forms.Padding(4, 8, 4, 8)
        Me.PB_Vsp1Progress.Size = New System.Drawing.Size(100, 37)
        '
        'L_Vsp1Status
        '
        Me.L_Vsp1Status.AutoSize = False
        Me.L_Vsp1Status.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Vsp1Status.Name = "L_Vsp1Status"
        Me.L_Vsp1Status.Size = New System.Drawing.Size(80, 37)
        Me.L_Vsp1Status.Text = "0%"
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
        Me.L_Vsp2Text.Name = "L_Vsp2Text"
        Me.L_Vsp2Text.Size = New System.Drawing.Size(96, 37)
        Me.L_Vsp2Text.Text = "Melrerix 2:"
        Me.L_Vsp2Text.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PB_Vsp2Progress
        '
        Me.PB_Vsp2Progress.AutoSize = False
        Me.PB_Vsp2Progress.Name = "PB_Vsp2Progress"
        Me.PB_Vsp2Progress.Padding = New System.Windows.Forms.Padding(4, 8, 4, 8)
        Me.PB_Vsp2Progress.Size = New System.Drawing.Size(100, 37)
        '
        'L_Vsp2Status
        '
        Me.L_Vsp2Status.AutoSize = False
        Me.L_Vsp2Status.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Vsp2Status.Name = "L_Vsp2Status"
        Me.L_Vsp2Status.Size = New System.Drawing.Size(80, 37)
        Me.L_Vsp2Status.Text = "0%"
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
        Me.P_Botones.Controls.Add(Me.B_Aceptar)
        Me.P_Botones.Controls.Add(Me.P_Separador)
        Me.P_Botones.Controls.Add(Me.B_Cancelar)
        Me.P_Botones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Botones.Location = New System.Drawing.Point(0, 697)
        Me.P_Botones.Name = "P_Botones"
        Me.P_Botones.Size = New System.Drawing.Size(1173, 64)
        Me.P_Botones.TabIndex = 3
        '
        'B_Aceptar
        '
        Me.B_Aceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Aceptar.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.B_Aceptar.Enabled = False
        Me.B_Aceptar.Location = New System.Drawing.Point(925, 12)
        Me.B_Aceptar.Name = "B_Aceptar"
        Me.B_Aceptar.Size = New System.Drawing.Size(115, 40)
        Me.B_Aceptar.TabIndex = 0
        Me.B_Aceptar.Text = "Aceptar"
        Me.B_Aceptar.UseVisualStyleBackColor = True
        '
        'P_Separador
        '
        Me.P_Separador.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.P_Separador.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Separador.Location = New System.Drawing.Point(0, 0)
        Me.P_Separador.Name = "P_Separador"
        Me.P_Separador.Size = New System.Drawing.Size(1173, 1)
        Me.P_Separador.TabIndex = 2
        '
        'B_Cancelar
        '
        Me.B_Cancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancelar.Location = New System.Drawing.Point(1046, 12)
        Me.B_Cancelar.Name = "B_Cancelar"
        Me.B_Cancelar.Size = New System.Drawing.Size(115, 40)
        Me.B_Cancelar.TabIndex = 1
        Me.B_Cancelar.Text = "Cancelar"
        Me.B_Cancelar.UseVisualStyleBackColor = True
        '
        'Timer
        '
        Me.Timer.Interval = 1000
        '
        'SB_Progreso
        '
        Me.SB_Progreso.AutoSize = False
        Me.SB_Progreso.CanOverflow = False
        Me.SB_Progreso.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SB_Progreso.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.SB_Progreso.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.L_TiempoText, Me.L_TiempoValue, Me.L_PrgSeparador, Me.L_AnalisisText, Me.L_AnalisisValue})
        Me.SB_Progreso.Location = New System.Drawing.Point(0, 40)
        Me.SB_Progreso.Name = "SB_Progreso"
        Me.SB_Progreso.Size = New System.Drawing.Size(1173, 40)
        Me.SB_Progreso.TabIndex = 1
        '
        'L_TiempoText
        '
        Me.L_TiempoText.AutoSize = False
        Me.L_TiempoText.Name = "L_TiempoText"
        Me.L_TiempoText.Size = New System.Drawing.Size(160, 37)
        Me.L_TiempoText.Text = "Tiempo de Medición:"
        Me.L_TiempoText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_TiempoValue
        '
        Me.L_TiempoValue.AutoSize = False
        Me.L_TiempoValue.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_TiempoValue.Name = "L_TiempoValue"
        Me.L_TiempoValue.Size = New System.Drawing.Size(80, 37)
        Me.L_TiempoValue.Text = "00:00"
        Me.L_TiempoValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_PrgSeparador
        '
        Me.L_PrgSeparador.Name = "L_PrgSeparador"
        Me.L_PrgSeparador.Size = New System.Drawing.Size(6, 40)
        '
        'L_AnalisisText
        '
        Me.L_AnalisisText.AutoSize = False
        Me.L_AnalisisText.Name = "L_AnalisisText"
        Me.L_AnalisisText.Size = New System.Drawing.Size(160, 37)
        Me.L_AnalisisText.Text = "Análisis Medidos:"
        Me.L_AnalisisText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_AnalisisValue
        '
        Me.L_AnalisisValue.AutoSize = False
        Me.L_AnalisisValue.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_AnalisisValue.Name = "L_AnalisisValue"
        Me.L_AnalisisValue.Size = New System.Drawing.Size(80, 37)
        Me.L_AnalisisValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FormVspProgress
        '
        Me.AcceptButton = Me.B_Aceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancelar
        Me.ClientSize = New System.Drawing.Size(1173, 761)
        Me.Controls.Add(Me.LV_Analisis)
        Me.Controls.Add(Me.SB_Progreso)
        Me.Controls.Add(Me.SB_Melrerixs)
        Me.Controls.Add(Me.P_Botones)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FormVspProgress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Progreso de la Medición"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SB_Melrerixs.ResumeLayout(False)
        Me.SB_Melrerixs.PerformLayout()
        Me.P_Botones.ResumeLayout(False)
        Me.SB_Progreso.ResumeLayout(False)
        Me.SB_Progreso.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents LV_Analisis As Dalnolix.Route.OnLine.App.FormVspProgress.AnalisisListView
    Private WithEvents CH_Maquina As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Punto As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Variable As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Espectro As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_FormaDeOnda As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Progreso As System.Windows.Forms.ColumnHeader
    Private WithEvents SB_Melrerixs As System.Windows.Forms.ToolStrip
    Private WithEvents L_Vsp1Text As System.Windows.Forms.ToolStripLabel
    Private WithEvents PB_Vsp1Progress As System.Windows.Forms.ToolStripProgressBar
    Private WithEvents L_Vsp1Status As System.Windows.Forms.ToolStripLabel
    Private WithEvents IL_SensorStatus As System.Windows.Forms.ImageList
    Private WithEvents IL_Iconos As System.Windows.Forms.ImageList
    Private WithEvents IL_CheckBox As System.Windows.Forms.ImageList
    Private WithEvents P_Botones As System.Windows.Forms.Panel
    Private WithEvents B_Cancelar As System.Windows.Forms.Button
    Private WithEvents P_Separador As System.Windows.Forms.Panel
    Private WithEvents CH_Paso As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Melrerix As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Canal As System.Windows.Forms.ColumnHeader
    Private WithEvents Timer As System.Windows.Forms.Timer
    Private WithEvents B_Aceptar As System.Windows.Forms.Button
    Private WithEvents SB_Progreso As System.Windows.Forms.ToolStrip
    Private WithEvents L_TiempoText As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_TiempoValue As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_PrgSeparador As System.Windows.Forms.ToolStripSeparator
    Private WithEvents L_AnalisisText As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_AnalisisValue As System.Windows.Forms.ToolStripLabel
    Private WithEvents L_VspSeparador As System.Windows.Forms.ToolStripSeparator
    Private WithEvents L_Vsp2Text As System.Windows.Forms.ToolStripLabel
    Private WithEvents PB_Vsp2Progress As System.Windows.Forms.ToolStripProgressBar
    Private WithEvents L_Vsp2Status As System.Windows.Forms.ToolStripLabel
End Class
