<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEsp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEsp))
        Me.TS_Espectro = New System.Windows.Forms.ToolStrip
        Me.TSB_Selector = New System.Windows.Forms.ToolStripButton
        Me.TSB_ZoomSelector = New System.Windows.Forms.ToolStripButton
        Me.TSB_AutoEscalar = New System.Windows.Forms.ToolStripButton
        Me.TSB_ZoomMas = New System.Windows.Forms.ToolStripButton
        Me.TSB_ZoomMenos = New System.Windows.Forms.ToolStripButton
        Me.TSS_Separador1 = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_Cursor = New System.Windows.Forms.ToolStripButton
        Me.TSB_CursorArm = New System.Windows.Forms.ToolStripButton
        Me.TSB_CursorBandas = New System.Windows.Forms.ToolStripButton
        Me.TSB_CursorPicos = New System.Windows.Forms.ToolStripButton
        Me.TSS_Separador2 = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_MaximoAprox = New System.Windows.Forms.ToolStripButton
        Me.TSB_AjustarRpm = New System.Windows.Forms.ToolStripButton
        Me.TSS_Separador3 = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_Ordenes = New System.Windows.Forms.ToolStripButton
        Me.TSB_EscalaFrec = New System.Windows.Forms.ToolStripButton
        Me.TSB_EscalaAmp = New System.Windows.Forms.ToolStripButton
        Me.TSS_Separador4 = New System.Windows.Forms.ToolStripSeparator
        Me.IL_ToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.CM_Espectro = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSMI_EscFrec_Cambiar = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscY_Cambiar = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscFrec_Ajustar = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscY_Ajustar = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_Cursor = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_CursorDeArmonicos = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_CursorDeBandas = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_CursorDePicos = New System.Windows.Forms.ToolStripMenuItem
        Me.TSS_CM_Separador1 = New System.Windows.Forms.ToolStripSeparator
        Me.TSMI_Selector = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_Zoom = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_ZoomMas = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_ZoomMenos = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_AjustarEscalas = New System.Windows.Forms.ToolStripMenuItem
        Me.TSS_CM_Separador2 = New System.Windows.Forms.ToolStripSeparator
        Me.TSMI_AjustarCursor = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_AjustarRpm = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_VerEscalaDeOrdenes = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscalaAmpLin = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscalaAmpLog = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscalaFrecHz = New System.Windows.Forms.ToolStripMenuItem
        Me.TSMI_EscalaFrecCPM = New System.Windows.Forms.ToolStripMenuItem
        Me.DEsp = New Dalnolix.Route.OnLine.Diagramas.DEspectro
        Me.TS_Espectro.SuspendLayout()
        Me.CM_Espectro.SuspendLayout()
        Me.SuspendLayout()
        '
        'TS_Espectro
        '
        Me.TS_Espectro.AutoSize = False
        Me.TS_Espectro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TS_Espectro.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TS_Espectro.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.TS_Espectro.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_Selector, Me.TSB_ZoomSelector, Me.TSB_AutoEscalar, Me.TSB_ZoomMas, Me.TSB_ZoomMenos, Me.TSS_Separador1, Me.TSB_Cursor, Me.TSB_CursorArm, Me.TSB_CursorBandas, Me.TSB_CursorPicos, Me.TSS_Separador2, Me.TSB_MaximoAprox, Me.TSB_AjustarRpm, Me.TSS_Separador3, Me.TSB_Ordenes, Me.TSB_EscalaFrec, Me.TSB_EscalaAmp, Me.TSS_Separador4})
        Me.TS_Espectro.Location = New System.Drawing.Point(0, 0)
        Me.TS_Espectro.Name = "TS_Espectro"
        Me.TS_Espectro.Size = New System.Drawing.Size(806, 40)
        Me.TS_Espectro.TabIndex = 0
        '
        'TSB_Selector
        '
        Me.TSB_Selector.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Selector.Image = CType(resources.GetObject("TSB_Selector.Image"), System.Drawing.Image)
        Me.TSB_Selector.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Selector.Name = "TSB_Selector"
        Me.TSB_Selector.Size = New System.Drawing.Size(36, 37)
        Me.TSB_Selector.ToolTipText = "Selector"
        '
        'TSB_ZoomSelector
        '
        Me.TSB_ZoomSelector.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_ZoomSelector.Enabled = False
        Me.TSB_ZoomSelector.Image = CType(resources.GetObject("TSB_ZoomSelector.Image"), System.Drawing.Image)
        Me.TSB_ZoomSelector.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_ZoomSelector.Name = "TSB_ZoomSelector"
        Me.TSB_ZoomSelector.Size = New System.Drawing.Size(36, 37)
        Me.TSB_ZoomSelector.ToolTipText = "Realizar zoom en el area seleccionada"
        '
        'TSB_AutoEscalar
        '
        Me.TSB_AutoEscalar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_AutoEscalar.Image = CType(resources.GetObject("TSB_AutoEscalar.Image"), System.Drawing.Image)
        Me.TSB_AutoEscalar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_AutoEscalar.Name = "TSB_AutoEscalar"
        Me.TSB_AutoEscalar.Size = New System.Drawing.Size(36, 37)
        Me.TSB_AutoEscalar.ToolTipText = "Ajustar Escalas"
        '
        'TSB_ZoomMas
        '
        Me.TSB_ZoomMas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_ZoomMas.Image = CType(resources.GetObject("TSB_ZoomMas.Image"), System.Drawing.Image)
        Me.TSB_ZoomMas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_ZoomMas.Name = "TSB_ZoomMas"
        Me.TSB_ZoomMas.Size = New System.Drawing.Size(36, 37)
        Me.TSB_ZoomMas.ToolTipText = "Zoom Más"
        '
        'TSB_ZoomMenos
        '
        Me.TSB_ZoomMenos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_ZoomMenos.Image = CType(resources.GetObject("TSB_ZoomMenos.Image"), System.Drawing.Image)
        Me.TSB_ZoomMenos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_ZoomMenos.Name = "TSB_ZoomMenos"
        Me.TSB_ZoomMenos.Size = New System.Drawing.Size(36, 37)
        Me.TSB_ZoomMenos.ToolTipText = "Zoom Menos"
        '
        'TSS_Separador1
        '
        Me.TSS_Separador1.Name = "TSS_Separador1"
        Me.TSS_Separador1.Size = New System.Drawing.Size(6, 40)
        '
        'TSB_Cursor
        '
        Me.TSB_Cursor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Cursor.Image = CType(resources.GetObject("TSB_Cursor.Image"), System.Drawing.Image)
        Me.TSB_Cursor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Cursor.Name = "TSB_Cursor"
        Me.TSB_Cursor.Size = New System.Drawing.Size(36, 37)
        Me.TSB_Cursor.ToolTipText = "Cursor Principal"
        '
        'TSB_CursorArm
        '
        Me.TSB_CursorArm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_CursorArm.Image = CType(resources.GetObject("TSB_CursorArm.Image"), System.Drawing.Image)
        Me.TSB_CursorArm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_CursorArm.Name = "TSB_CursorArm"
        Me.TSB_CursorArm.Size = New System.Drawing.Size(36, 37)
        Me.TSB_CursorArm.ToolTipText = "Cursor de Armónicos"
        '
        'TSB_CursorBandas
        '
        Me.TSB_CursorBandas.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_CursorBandas.Image = CType(resources.GetObject("TSB_CursorBandas.Image"), System.Drawing.Image)
        Me.TSB_CursorBandas.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_CursorBandas.Name = "TSB_CursorBandas"
        Me.TSB_CursorBandas.Size = New System.Drawing.Size(36, 37)
        Me.TSB_CursorBandas.ToolTipText = "Cursor de Bandas"
        '
        'TSB_CursorPicos
        '
        Me.TSB_CursorPicos.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_CursorPicos.Image = CType(resources.GetObject("TSB_CursorPicos.Image"), System.Drawing.Image)
        Me.TSB_CursorPicos.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_CursorPicos.Name = "TSB_CursorPicos"
        Me.TSB_CursorPicos.Size = New System.Drawing.Size(36, 37)
        Me.TSB_CursorPicos.ToolTipText = "Cursor de Picos"
        '
        'TSS_Separador2
        '
        Me.TSS_Separador2.Name = "TSS_Separador2"
        Me.TSS_Separador2.Size = New System.Drawing.Size(6, 40)
        '
        'TSB_MaximoAprox
        '
        Me.TSB_MaximoAprox.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_MaximoAprox.Image = CType(resources.GetObject("TSB_MaximoAprox.Image"), System.Drawing.Image)
        Me.TSB_MaximoAprox.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_MaximoAprox.Name = "TSB_MaximoAprox"
        Me.TSB_MaximoAprox.Size = New System.Drawing.Size(36, 37)
        Me.TSB_MaximoAprox.ToolTipText = "Aproximar el cursor a la frecuencia del máximo"
        '
        'TSB_AjustarRpm
        '
        Me.TSB_AjustarRpm.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_AjustarRpm.Image = CType(resources.GetObject("TSB_AjustarRpm.Image"), System.Drawing.Image)
        Me.TSB_AjustarRpm.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_AjustarRpm.Name = "TSB_AjustarRpm"
        Me.TSB_AjustarRpm.Size = New System.Drawing.Size(36, 37)
        Me.TSB_AjustarRpm.ToolTipText = "Colocar la rpm con la frecuencia del cursor"
        '
        'TSS_Separador3
        '
        Me.TSS_Separador3.Name = "TSS_Separador3"
        Me.TSS_Separador3.Size = New System.Drawing.Size(6, 40)
        '
        'TSB_Ordenes
        '
        Me.TSB_Ordenes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Ordenes.Enabled = False
        Me.TSB_Ordenes.Image = CType(resources.GetObject("TSB_Ordenes.Image"), System.Drawing.Image)
        Me.TSB_Ordenes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Ordenes.Name = "TSB_Ordenes"
        Me.TSB_Ordenes.Size = New System.Drawing.Size(36, 37)
        Me.TSB_Ordenes.ToolTipText = "Muestra u oculta el eje de órdenes"
        '
        'TSB_EscalaFrec
        '
        Me.TSB_EscalaFrec.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_EscalaFrec.Image = CType(resources.GetObject("TSB_EscalaFrec.Image"), System.Drawing.Image)
        Me.TSB_EscalaFrec.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_EscalaFrec.Name = "TSB_EscalaFrec"
        Me.TSB_EscalaFrec.Size = New System.Drawing.Size(36, 37)
        Me.TSB_EscalaFrec.ToolTipText = "Cambia la escala de frecuencia"
        '
        'TSB_EscalaAmp
        '
        Me.TSB_EscalaAmp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_EscalaAmp.Image = CType(resources.GetObject("TSB_EscalaAmp.Image"), System.Drawing.Image)
        Me.TSB_EscalaAmp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_EscalaAmp.Name = "TSB_EscalaAmp"
        Me.TSB_EscalaAmp.Size = New System.Drawing.Size(36, 37)
        Me.TSB_EscalaAmp.ToolTipText = "Cambia la escala de amplitud"
        '
        'TSS_Separador4
        '
        Me.TSS_Separador4.Name = "TSS_Separador4"
        Me.TSS_Separador4.Size = New System.Drawing.Size(6, 40)
        '
        'IL_ToolBar
        '
        Me.IL_ToolBar.ImageStream = CType(resources.GetObject("IL_ToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL_ToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.IL_ToolBar.Images.SetKeyName(0, "DbOFF.ico")
        Me.IL_ToolBar.Images.SetKeyName(1, "DbON.ico")
        Me.IL_ToolBar.Images.SetKeyName(2, "HzON.ico")
        Me.IL_ToolBar.Images.SetKeyName(3, "HzOFF.ico")
        '
        'CM_Espectro
        '
        Me.CM_Espectro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CM_Espectro.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_EscFrec_Cambiar, Me.TSMI_EscY_Cambiar, Me.TSMI_EscFrec_Ajustar, Me.TSMI_EscY_Ajustar, Me.TSMI_Cursor, Me.TSMI_CursorDeArmonicos, Me.TSMI_CursorDeBandas, Me.TSMI_CursorDePicos, Me.TSS_CM_Separador1, Me.TSMI_Selector, Me.TSMI_Zoom, Me.TSMI_ZoomMas, Me.TSMI_ZoomMenos, Me.TSMI_AjustarEscalas, Me.TSS_CM_Separador2, Me.TSMI_AjustarCursor, Me.TSMI_AjustarRpm, Me.TSMI_VerEscalaDeOrdenes, Me.TSMI_EscalaAmpLin, Me.TSMI_EscalaAmpLog, Me.TSMI_EscalaFrecHz, Me.TSMI_EscalaFrecCPM})
        Me.CM_Espectro.Name = "CM_Espectro"
        Me.CM_Espectro.Size = New System.Drawing.Size(253, 456)
        '
        'TSMI_EscFrec_Cambiar
        '
        Me.TSMI_EscFrec_Cambiar.Name = "TSMI_EscFrec_Cambiar"
        Me.TSMI_EscFrec_Cambiar.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscFrec_Cambiar.Text = "Cambiar Escala"
        '
        'TSMI_EscY_Cambiar
        '
        Me.TSMI_EscY_Cambiar.Name = "TSMI_EscY_Cambiar"
        Me.TSMI_EscY_Cambiar.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscY_Cambiar.Text = "Cambiar Escala"
        '
        'TSMI_EscFrec_Ajustar
        '
        Me.TSMI_EscFrec_Ajustar.Name = "TSMI_EscFrec_Ajustar"
        Me.TSMI_EscFrec_Ajustar.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscFrec_Ajustar.Text = "Ajustar Escala"
        '
        'TSMI_EscY_Ajustar
        '
        Me.TSMI_EscY_Ajustar.Name = "TSMI_EscY_Ajustar"
        Me.TSMI_EscY_Ajustar.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscY_Ajustar.Text = "Ajustar Escala"
        '
        'TSMI_Cursor
        '
        Me.TSMI_Cursor.Name = "TSMI_Cursor"
        Me.TSMI_Cursor.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_Cursor.Text = "Cursor"
        '
        'TSMI_CursorDeArmonicos
        '
        Me.TSMI_CursorDeArmonicos.Name = "TSMI_CursorDeArmonicos"
        Me.TSMI_CursorDeArmonicos.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_CursorDeArmonicos.Text = "Cursor de Armónicos"
        '
        'TSMI_CursorDeBandas
        '
        Me.TSMI_CursorDeBandas.Name = "TSMI_CursorDeBandas"
        Me.TSMI_CursorDeBandas.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_CursorDeBandas.Text = "Cursor de Bandas"
        '
        'TSMI_CursorDePicos
        '
        Me.TSMI_CursorDePicos.Name = "TSMI_CursorDePicos"
        Me.TSMI_CursorDePicos.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_CursorDePicos.Text = "Cursor de Picos"
        '
        'TSS_CM_Separador1
        '
        Me.TSS_CM_Separador1.Name = "TSS_CM_Separador1"
        Me.TSS_CM_Separador1.Size = New System.Drawing.Size(249, 6)
        '
        'TSMI_Selector
        '
        Me.TSMI_Selector.Name = "TSMI_Selector"
        Me.TSMI_Selector.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_Selector.Text = "Selector"
        '
        'TSMI_Zoom
        '
        Me.TSMI_Zoom.Name = "TSMI_Zoom"
        Me.TSMI_Zoom.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_Zoom.Text = "Zoom"
        '
        'TSMI_ZoomMas
        '
        Me.TSMI_ZoomMas.Name = "TSMI_ZoomMas"
        Me.TSMI_ZoomMas.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_ZoomMas.Text = "Zoom Más"
        '
        'TSMI_ZoomMenos
        '
        Me.TSMI_ZoomMenos.Name = "TSMI_ZoomMenos"
        Me.TSMI_ZoomMenos.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_ZoomMenos.Text = "Zoom Menos"
        '
        'TSMI_AjustarEscalas
        '
        Me.TSMI_AjustarEscalas.Name = "TSMI_AjustarEscalas"
        Me.TSMI_AjustarEscalas.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_AjustarEscalas.Text = "Ajustar Escalas"
        '
        'TSS_CM_Separador2
        '
        Me.TSS_CM_Separador2.Name = "TSS_CM_Separador2"
        Me.TSS_CM_Separador2.Size = New System.Drawing.Size(249, 6)
        '
        'TSMI_AjustarCursor
        '
        Me.TSMI_AjustarCursor.Name = "TSMI_AjustarCursor"
        Me.TSMI_AjustarCursor.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_AjustarCursor.Text = "Ajustar cursor al máximo"
        '
        'TSMI_AjustarRpm
        '
        Me.TSMI_AjustarRpm.Name = "TSMI_AjustarRpm"
        Me.TSMI_AjustarRpm.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_AjustarRpm.Text = "Ajustar Rpm"
        '
        'TSMI_VerEscalaDeOrdenes
        '
        Me.TSMI_VerEscalaDeOrdenes.Name = "TSMI_VerEscalaDeOrdenes"
        Me.TSMI_VerEscalaDeOrdenes.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_VerEscalaDeOrdenes.Text = "Ver escala de órdenes"
        '
        'TSMI_EscalaAmpLin
        '
        Me.TSMI_EscalaAmpLin.Name = "TSMI_EscalaAmpLin"
        Me.TSMI_EscalaAmpLin.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscalaAmpLin.Text = "Escala Lineal"
        '
        'TSMI_EscalaAmpLog
        '
        Me.TSMI_EscalaAmpLog.Name = "TSMI_EscalaAmpLog"
        Me.TSMI_EscalaAmpLog.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscalaAmpLog.Text = "Escala Logarítmica"
        '
        'TSMI_EscalaFrecHz
        '
        Me.TSMI_EscalaFrecHz.Name = "TSMI_EscalaFrecHz"
        Me.TSMI_EscalaFrecHz.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscalaFrecHz.Text = "Escala de frecuencia en Hz"
        '
        'TSMI_EscalaFrecCPM
        '
        Me.TSMI_EscalaFrecCPM.Name = "TSMI_EscalaFrecCPM"
        Me.TSMI_EscalaFrecCPM.Size = New System.Drawing.Size(252, 22)
        Me.TSMI_EscalaFrecCPM.Text = "Escala de frecuencia en CPM"
        '
        'DEsp
        '
        Me.DEsp.AllowDrop = True
        Me.DEsp.AnchoEscala = 27
        Me.DEsp.AnchoEscalaFijo = False
        Me.DEsp.ContextMenuStrip = Me.CM_Espectro
        Me.DEsp.CursorArmFrec = 100.0!
        Me.DEsp.CursorArmVisible = False
        Me.DEsp.CursorBandasDelta = 100.0!
        Me.DEsp.CursorBandasFrec = 0!
        Me.DEsp.CursorBandasVisible = False
        Me.DEsp.CursorFrec = 0!
        Me.DEsp.CursorPicosNivel = 0!
        Me.DEsp.CursorPicosVisible = False
        Me.DEsp.CursorVisible = False
        Me.DEsp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DEsp.EjeYLogMax = New Decimal(New Integer() {100, 0, 0, 0})
        Me.DEsp.EjeYLogMin = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.DEsp.EjeYMax = 10.0!
        Me.DEsp.EscalaAmp = Dalnolix.Route.OnLine.Diagramas.DEspectro.EscAmp.Lineal
        Me.DEsp.EspResaltado = False
        Me.DEsp.EtiquetasVisibles = False
        Me.DEsp.Fmax = 0!
        Me.DEsp.FrecInf = 0!
        Me.DEsp.FrecSup = 10000.0!
        Me.DEsp.Fw = 0!
        Me.DEsp.LeyendaY = Nothing
        Me.DEsp.Lineas = Nothing
        Me.DEsp.Location = New System.Drawing.Point(0, 40)
        Me.DEsp.Margen = 5
        Me.DEsp.Name = "DEsp"
        Me.DEsp.Nombre = Nothing
        Me.DEsp.OrdenVisible = False
        Me.DEsp.RefFmax = 0!
        Me.DEsp.RefLineas = Nothing
        Me.DEsp.RefNombre = ""
        Me.DEsp.RefVisible = False
        Me.DEsp.Rpm = 0!
        Me.DEsp.SelectorVisible = False
        Me.DEsp.Size = New System.Drawing.Size(806, 526)
        Me.DEsp.TabIndex = 1
        Me.DEsp.TituloRefCursor = "Cursor"
        Me.DEsp.TituloRefCursorArm = "Cursor de Armónicos"
        Me.DEsp.TituloRefCursorBandas = "Cursor de Bandas"
        Me.DEsp.TituloRefCursorPicos = "Cursor de Picos"
        Me.DEsp.TituloRefEtiquetas = "Etiquetas"
        Me.DEsp.TituloRefGeneral = "General"
        Me.DEsp.TituloRefSelector = "Selector"
        Me.DEsp.TxtAmp = "Amp."
        Me.DEsp.TxtCentral = "Central"
        Me.DEsp.TxtDelta = "Delta"
        Me.DEsp.TxtDeterminante = "Determinante"
        Me.DEsp.TxtEsp = "Esp."
        Me.DEsp.TxtFrec = "Frec."
        Me.DEsp.TxtFrecInf = "Frec. Inf."
        Me.DEsp.TxtFrecSup = "Frec. Sup."
        Me.DEsp.TxtFrecuencia = "Frecuencia"
        Me.DEsp.TxtFund = "Fund."
        Me.DEsp.TxtNombre = "Nombre"
        Me.DEsp.TxtOrden = "Orden"
        Me.DEsp.TxtRef = "Ref."
        Me.DEsp.TxtRMS = "RMS"
        Me.DEsp.TxtRMSTotal = "RMS Total"
        Me.DEsp.UnidadF = Dalnolix.Route.OnLine.Diagramas.DEspectro.UndFrec.CPM
        Me.DEsp.UnidadY = Nothing
        Me.DEsp.WheelZoomEnabled = True
        '
        'FormEsp
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 566)
        Me.Controls.Add(Me.DEsp)
        Me.Controls.Add(Me.TS_Espectro)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(300, 300)
        Me.Name = "FormEsp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Espectro"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TS_Espectro.ResumeLayout(False)
        Me.TS_Espectro.PerformLayout()
        Me.CM_Espectro.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents DEsp As Dalnolix.Route.OnLine.Diagramas.DEspectro
    Private WithEvents TS_Espectro As System.Windows.Forms.ToolStrip
    Private WithEvents TSB_Selector As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_ZoomSelector As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_AutoEscalar As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_ZoomMenos As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_ZoomMas As System.Windows.Forms.ToolStripButton
    Private WithEvents TSS_Separador1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents TSB_Cursor As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_CursorArm As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_CursorBandas As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_CursorPicos As System.Windows.Forms.ToolStripButton
    Private WithEvents TSS_Separador2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents TSB_MaximoAprox As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_AjustarRpm As System.Windows.Forms.ToolStripButton
    Private WithEvents TSS_Separador3 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents TSB_Ordenes As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_EscalaFrec As System.Windows.Forms.ToolStripButton
    Private WithEvents TSB_EscalaAmp As System.Windows.Forms.ToolStripButton
    Private WithEvents IL_ToolBar As System.Windows.Forms.ImageList
    Private WithEvents CM_Espectro As System.Windows.Forms.ContextMenuStrip
    Private WithEvents TSMI_Cursor As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_CursorDeArmonicos As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_CursorDePicos As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_CursorDeBandas As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSS_CM_Separador1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents TSS_CM_Separador2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents TSMI_Selector As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_Zoom As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_AjustarEscalas As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_AjustarCursor As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_AjustarRpm As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscFrec_Cambiar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscY_Cambiar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscFrec_Ajustar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscY_Ajustar As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_ZoomMas As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_ZoomMenos As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_VerEscalaDeOrdenes As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscalaFrecHz As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscalaAmpLog As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscalaAmpLin As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSMI_EscalaFrecCPM As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents TSS_Separador4 As System.Windows.Forms.ToolStripSeparator

End Class
