<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.MI_Rutas = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Rts_Abrir = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Rts_Guardar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Rts_GuardarComo = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Rts_Cerrar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Rts_Separador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MI_Rts_Medir = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Rts_Separador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MI_Rts_Salir = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Instrumentos = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Ayuda = New System.Windows.Forms.ToolStripMenuItem()
        Me.MI_Ayd_AcercaDe = New System.Windows.Forms.ToolStripMenuItem()
        Me.IL_Iconos = New System.Windows.Forms.ImageList(Me.components)
        Me.LV_Rutas = New Dalnolix.Route.OnLine.App.FormMain.RutaListView()
        Me.CH_Medir = New System.Windows.Forms.ColumnHeader()
        Me.CH_Maquina = New System.Windows.Forms.ColumnHeader()
        Me.CH_Punto = New System.Windows.Forms.ColumnHeader()
        Me.CH_Aceleracion = New System.Windows.Forms.ColumnHeader()
        Me.CH_Velocidad = New System.Windows.Forms.ColumnHeader()
        Me.CH_Envolvente = New System.Windows.Forms.ColumnHeader()
        Me.OFD_FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.SFD_FileSave = New System.Windows.Forms.SaveFileDialog()
        Me.SS_StatusBar = New System.Windows.Forms.StatusStrip()
        Me.P_Rutas = New System.Windows.Forms.Panel()
        Me.TB_Header = New System.Windows.Forms.ToolStrip()
        Me.L_Ruta = New System.Windows.Forms.ToolStripLabel()
        Me.TB_Ruta = New System.Windows.Forms.ToolStripTextBox()
        Me.TBB_HdrSep = New System.Windows.Forms.ToolStripSeparator()
        Me.L_Archivo = New System.Windows.Forms.ToolStripLabel()
        Me.TB_Archivo = New System.Windows.Forms.ToolStripTextBox()
        Me.P_Divisor1 = New System.Windows.Forms.Panel()
        Me.TB_Rutas = New System.Windows.Forms.ToolStrip()
        Me.TBB_Abrir = New System.Windows.Forms.ToolStripButton()
        Me.TBB_Guardar = New System.Windows.Forms.ToolStripButton()
        Me.TBB_Medir = New System.Windows.Forms.ToolStripButton()
        Me.IL_CheckBox = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu.SuspendLayout()
        Me.P_Rutas.SuspendLayout()
        Me.TB_Header.SuspendLayout()
        Me.TB_Rutas.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MI_Rutas, Me.MI_Instrumentos, Me.MI_Ayuda})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(784, 24)
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.Text = "MainMenu"
        '
        'MI_Rutas
        '
        Me.MI_Rutas.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MI_Rts_Abrir, Me.MI_Rts_Guardar, Me.MI_Rts_GuardarComo, Me.MI_Rts_Cerrar, Me.MI_Rts_Separador1, Me.MI_Rts_Medir, Me.MI_Rts_Separador2, Me.MI_Rts_Salir})
        Me.MI_Rutas.Name = "MI_Rutas"
        Me.MI_Rutas.Size = New System.Drawing.Size(48, 20)
        Me.MI_Rutas.Text = "&Rutas"
        '
        'MI_Rts_Abrir
        '
        Me.MI_Rts_Abrir.Name = "MI_Rts_Abrir"
        Me.MI_Rts_Abrir.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.MI_Rts_Abrir.Size = New System.Drawing.Size(201, 22)
        Me.MI_Rts_Abrir.Text = "&Abrir"
        '
        'MI_Rts_Guardar
        '
        Me.MI_Rts_Guardar.Name = "MI_Rts_Guardar"
        Me.MI_Rts_Guardar.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.MI_Rts_Guardar.Size = New System.Drawing.Size(201, 22)
        Me.MI_Rts_Guardar.Text = "&Guardar"
        '
        'MI_Rts_GuardarComo
        '
        Me.MI_Rts_GuardarComo.Name = "MI_Rts_GuardarComo"
        Me.MI_Rts_GuardarComo.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.MI_Rts_GuardarComo.Size = New System.Drawing.Size(201, 22)
        Me.MI_Rts_GuardarComo.Text = "G&uardar como..."
        '
        'MI_Rts_Cerrar
        '
        Me.MI_Rts_Cerrar.Name = "MI_Rts_Cerrar"
        Me.MI_Rts_Cerrar.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.MI_Rts_Cerrar.Size = New System.Drawing.Size(201, 22)
        Me.MI_Rts_Cerrar.Text = "&Cerrar"
        '
        'MI_Rts_Separador1
        '
        Me.MI_Rts_Separador1.Name = "MI_Rts_Separador1"
        Me.MI_Rts_Separador1.Size = New System.Drawing.Size(198, 6)
        '
        'MI_Rts_Medir
        '
        Me.MI_Rts_Medir.Name = "MI_Rts_Medir"
        Me.MI_Rts_Medir.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.MI_Rts_Medir.Size = New System.Drawing.Size(201, 22)
        Me.MI_Rts_Medir.Text = "&Medir"
        '
        'MI_Rts_Separador2
        '
        Me.MI_Rts_Separador2.Name = "MI_Rts_Separador2"
        Me.MI_Rts_Separador2.Size = New System.Drawing.Size(198, 6)
        '
        'MI_Rts_Salir
        '
        Me.MI_Rts_Salir.Name = "MI_Rts_Salir"
        Me.MI_Rts_Salir.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.MI_Rts_Salir.Size = New System.Drawing.Size(201, 22)
        Me.MI_Rts_Salir.Text = "&Salir"
        '
        'MI_Instrumentos
        '
        Me.MI_Instrumentos.Name = "MI_Instrumentos"
        Me.MI_Instrumentos.Size = New System.Drawing.Size(89, 20)
        Me.MI_Instrumentos.Text = "&Instrumentos"
        '
        'MI_Ayuda
        '
        Me.MI_Ayuda.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MI_Ayd_AcercaDe})
        Me.MI_Ayuda.Name = "MI_Ayuda"
        Me.MI_Ayuda.Size = New System.Drawing.Size(53, 20)
        Me.MI_Ayuda.Text = "Ay&uda"
        '
        'MI_Ayd_AcercaDe
        '
        Me.MI_Ayd_AcercaDe.Name = "MI_Ayd_AcercaDe"
        Me.MI_Ayd_AcercaDe.Size = New System.Drawing.Size(138, 22)
        Me.MI_Ayd_AcercaDe.Text = "&Acerca de ..."
        '
        'IL_Iconos
        '
        Me.IL_Iconos.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL_Iconos.ImageSize = New System.Drawing.Size(24, 24)
        Me.IL_Iconos.TransparentColor = System.Drawing.Color.Transparent
        '
        'LV_Rutas
        '
        Me.LV_Rutas.CheckBoxes = True
        Me.LV_Rutas.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH_Medir, Me.CH_Maquina, Me.CH_Punto, Me.CH_Aceleracion, Me.CH_Velocidad, Me.CH_Envolvente})
        Me.LV_Rutas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV_Rutas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV_Rutas.FullRowSelect = True
        Me.LV_Rutas.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV_Rutas.HideSelection = False
        Me.LV_Rutas.LargeImageList = Me.IL_Iconos
        Me.LV_Rutas.Location = New System.Drawing.Point(0, 37)
        Me.LV_Rutas.MultiSelect = False
        Me.LV_Rutas.Name = "LV_Rutas"
        Me.LV_Rutas.OwnerDraw = True
        Me.LV_Rutas.Size = New System.Drawing.Size(784, 444)
        Me.LV_Rutas.SmallImageList = Me.IL_Iconos
        Me.LV_Rutas.TabIndex = 0
        Me.LV_Rutas.UseCompatibleStateImageBehavior = False
        Me.LV_Rutas.View = System.Windows.Forms.View.Details
        '
        'CH_Medir
        '
        Me.CH_Medir.Text = ""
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
        'OFD_FileOpen
        '
        Me.OFD_FileOpen.Filter = "Archivos VCR (*.vcr)|*.vcr|Archivos VCD (*.vcd)|*.vcd|Todos los archivos|*.*"
        Me.OFD_FileOpen.Title = "Abrir Rutas"
        '
        'SFD_FileSave
        '
        Me.SFD_FileSave.Filter = "Archivo VCD (*.vcd)|*.vcd|Todos los archivos|*.*"
        Me.SFD_FileSave.Title = "Guardar Rutas"
        '
        'SS_StatusBar
        '
        Me.SS_StatusBar.AutoSize = False
        Me.SS_StatusBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.SS_StatusBar.Location = New System.Drawing.Point(0, 545)
        Me.SS_StatusBar.Name = "SS_StatusBar"
        Me.SS_StatusBar.Size = New System.Drawing.Size(784, 16)
        Me.SS_StatusBar.TabIndex = 3
        '
        'P_Rutas
        '
        Me.P_Rutas.BackColor = System.Drawing.SystemColors.Control
        Me.P_Rutas.Controls.Add(Me.LV_Rutas)
        Me.P_Rutas.Controls.Add(Me.TB_Header)
        Me.P_Rutas.Controls.Add(Me.P_Divisor1)
        Me.P_Rutas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P_Rutas.Location = New System.Drawing.Point(0, 64)
        Me.P_Rutas.Name = "P_Rutas"
        Me.P_Rutas.Size = New System.Drawing.Size(784, 481)
        Me.P_Rutas.TabIndex = 2
        Me.P_Rutas.Visible = False
        '
        'TB_Header
        '
        Me.TB_Header.AutoSize = False
        Me.TB_Header.CanOverflow = False
        Me.TB_Header.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TB_Header.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TB_Header.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.L_Ruta, Me.TB_Ruta, Me.TBB_HdrSep, Me.L_Archivo, Me.TB_Archivo})
        Me.TB_Header.Location = New System.Drawing.Point(0, 1)
        Me.TB_Header.Name = "TB_Header"
        Me.TB_Header.Size = New System.Drawing.Size(784, 36)
        Me.TB_Header.TabIndex = 1
        '
        'L_Ruta
        '
        Me.L_Ruta.Name = "L_Ruta"
        Me.L_Ruta.Size = New System.Drawing.Size(38, 33)
        Me.L_Ruta.Text = "RUTA:"
        '
        'TB_Ruta
        '
        Me.TB_Ruta.AutoSize = False
        Me.TB_Ruta.BackColor = System.Drawing.SystemColors.Window
        Me.TB_Ruta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_Ruta.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Ruta.Name = "TB_Ruta"
        Me.TB_Ruta.ReadOnly = True
        Me.TB_Ruta.Size = New System.Drawing.Size(200, 25)
        '
        'TBB_HdrSep
        '
        Me.TBB_HdrSep.Name = "TBB_HdrSep"
        Me.TBB_HdrSep.Size = New System.Drawing.Size(6, 36)
        '
        'L_Archivo
        '
        Me.L_Archivo.Name = "L_Archivo"
        Me.L_Archivo.Size = New System.Drawing.Size(61, 33)
        Me.L_Archivo.Text = "ARCHIVO:"
        '
        'TB_Archivo
        '
        Me.TB_Archivo.AutoSize = False
        Me.TB_Archivo.BackColor = System.Drawing.SystemColors.Window
        Me.TB_Archivo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TB_Archivo.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Archivo.Name = "TB_Archivo"
        Me.TB_Archivo.ReadOnly = True
        Me.TB_Archivo.Size = New System.Drawing.Size(200, 25)
        '
        'P_Divisor1
        '
        Me.P_Divisor1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.P_Divisor1.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Divisor1.Location = New System.Drawing.Point(0, 0)
        Me.P_Divisor1.Name = "P_Divisor1"
        Me.P_Divisor1.Size = New System.Drawing.Size(784, 1)
        Me.P_Divisor1.TabIndex = 2
        '
        'TB_Rutas
        '
        Me.TB_Rutas.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_Rutas.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TB_Rutas.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TBB_Abrir, Me.TBB_Guardar, Me.TBB_Medir})
        Me.TB_Rutas.Location = New System.Drawing.Point(0, 24)
        Me.TB_Rutas.Name = "TB_Rutas"
        Me.TB_Rutas.Size = New System.Drawing.Size(784, 40)
        Me.TB_Rutas.TabIndex = 1
        '
        'TBB_Abrir
        '
        Me.TBB_Abrir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TBB_Abrir.Name = "TBB_Abrir"
        Me.TBB_Abrir.Padding = New System.Windows.Forms.Padding(8)
        Me.TBB_Abrir.Size = New System.Drawing.Size(57, 37)
        Me.TBB_Abrir.Text = "Abrir"
        '
        'TBB_Guardar
        '
        Me.TBB_Guardar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TBB_Guardar.Enabled = False
        Me.TBB_Guardar.Name = "TBB_Guardar"
        Me.TBB_Guardar.Padding = New System.Windows.Forms.Padding(8)
        Me.TBB_Guardar.Size = New System.Drawing.Size(76, 37)
        Me.TBB_Guardar.Text = "Guardar"
        '
        'TBB_Medir
        '
        Me.TBB_Medir.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TBB_Medir.Enabled = False
        Me.TBB_Medir.Name = "TBB_Medir"
        Me.TBB_Medir.Padding = New System.Windows.Forms.Padding(8)
        Me.TBB_Medir.Size = New System.Drawing.Size(63, 37)
        Me.TBB_Medir.Text = "Medir"
        '
        'IL_CheckBox
        '
        Me.IL_CheckBox.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IL_CheckBox.ImageSize = New System.Drawing.Size(16, 16)
        Me.IL_CheckBox.TransparentColor = System.Drawing.Color.Transparent
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.P_Rutas)
        Me.Controls.Add(Me.SS_StatusBar)
        Me.Controls.Add(Me.TB_Rutas)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(400, 300)
        Me.Name = "FormMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Route OnLine 1.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.P_Rutas.ResumeLayout(False)
        Me.TB_Header.ResumeLayout(False)
        Me.TB_Header.PerformLayout()
        Me.TB_Rutas.ResumeLayout(False)
        Me.TB_Rutas.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents MI_Rts_Separador1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents MI_Rts_Salir As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MI_Instrumentos As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MI_Ayuda As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MI_Ayd_AcercaDe As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Private WithEvents MI_Rts_Guardar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MI_Rts_GuardarComo As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MI_Rts_Cerrar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents IL_Iconos As System.Windows.Forms.ImageList
    Private WithEvents LV_Rutas As Dalnolix.Route.OnLine.App.FormMain.RutaListView
    Private WithEvents CH_Maquina As System.Windows.Forms.ColumnHeader
    Private WithEvents MI_Rts_Abrir As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents OFD_FileOpen As System.Windows.Forms.OpenFileDialog
    Private WithEvents MI_Rutas As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents SFD_FileSave As System.Windows.Forms.SaveFileDialog
    Private WithEvents SS_StatusBar As System.Windows.Forms.StatusStrip
    Private WithEvents P_Rutas As System.Windows.Forms.Panel
    Private WithEvents MI_Rts_Separador2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents MI_Rts_Medir As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TB_Rutas As System.Windows.Forms.ToolStrip
    Private WithEvents TBB_Abrir As System.Windows.Forms.ToolStripButton
    Private WithEvents TBB_Guardar As System.Windows.Forms.ToolStripButton
    Private WithEvents CH_Punto As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Aceleracion As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Velocidad As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Envolvente As System.Windows.Forms.ColumnHeader
    Private WithEvents TBB_Medir As System.Windows.Forms.ToolStripButton
    Private WithEvents TB_Header As System.Windows.Forms.ToolStrip
    Private WithEvents L_Archivo As System.Windows.Forms.ToolStripLabel
    Private WithEvents TB_Archivo As System.Windows.Forms.ToolStripTextBox
    Private WithEvents L_Ruta As System.Windows.Forms.ToolStripLabel
    Private WithEvents TB_Ruta As System.Windows.Forms.ToolStripTextBox
    Private WithEvents TBB_HdrSep As System.Windows.Forms.ToolStripSeparator
    Private WithEvents P_Divisor1 As System.Windows.Forms.Panel
    Private WithEvents CH_Medir As System.Windows.Forms.ColumnHeader
    Private WithEvents IL_CheckBox As System.Windows.Forms.ImageList

End Class
