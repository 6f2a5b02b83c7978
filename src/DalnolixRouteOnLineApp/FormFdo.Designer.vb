<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFdo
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFdo))
    Me.TS_Fdo = New System.Windows.Forms.ToolStrip()
    Me.TSB_Selector = New System.Windows.Forms.ToolStripButton()
    Me.TSB_ZoomSelector = New System.Windows.Forms.ToolStripButton()
    Me.TSB_AutoEscalar = New System.Windows.Forms.ToolStripButton()
    Me.TSB_ZoomMas = New System.Windows.Forms.ToolStripButton()
    Me.TSB_ZoomMenos = New System.Windows.Forms.ToolStripButton()
    Me.TSS_Separador1 = New System.Windows.Forms.ToolStripSeparator()
    Me.TSB_CursorPrincipal = New System.Windows.Forms.ToolStripButton()
    Me.TSB_CursorSecundario = New System.Windows.Forms.ToolStripButton()
    Me.TSB_CursorPeriodico = New System.Windows.Forms.ToolStripButton()
    Me.TSS_Separador2 = New System.Windows.Forms.ToolStripSeparator()
    Me.CM_Fdo = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.TSMI_EscX_Cambiar = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_EscY_Cambiar = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_EscX_Ajustar = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_EscY_Ajustar = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_CursorPrincipal = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_CursorSecundario = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_CursorPeriodico = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_Separador = New System.Windows.Forms.ToolStripSeparator()
    Me.TSMI_Selector = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_Zoom = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_ZoomMas = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_ZoomMenos = New System.Windows.Forms.ToolStripMenuItem()
    Me.TSMI_AjustarEscalas = New System.Windows.Forms.ToolStripMenuItem()
    Me.DFdo = New Dalnolix.Route.OnLine.Diagramas.DFormaDeOnda()
    Me.TS_Fdo.SuspendLayout()
    Me.CM_Fdo.SuspendLayout()
    Me.SuspendLayout()
    '
    'TS_Fdo
    '
    Me.TS_Fdo.AutoSize = False
    Me.TS_Fdo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.TS_Fdo.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.TS_Fdo.ImageScalingSize = New System.Drawing.Size(32, 32)
    Me.TS_Fdo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_Selector, Me.TSB_ZoomSelector, Me.TSB_AutoEscalar, Me.TSB_ZoomMas, Me.TSB_ZoomMenos, Me.TSS_Separador1, Me.TSB_CursorPrincipal, Me.TSB_CursorSecundario, Me.TSB_CursorPeriodico, Me.TSS_Separador2})
    Me.TS_Fdo.Location = New System.Drawing.Point(0, 0)
    Me.TS_Fdo.Name = "TS_Fdo"
    Me.TS_Fdo.Size = New System.Drawing.Size(806, 40)
    Me.TS_Fdo.TabIndex = 0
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
    'TSB_CursorPrincipal
    '
    Me.TSB_CursorPrincipal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSB_CursorPrincipal.Image = CType(resources.GetObject("TSB_CursorPrincipal.Image"), System.Drawing.Image)
    Me.TSB_CursorPrincipal.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSB_CursorPrincipal.Name = "TSB_CursorPrincipal"
    Me.TSB_CursorPrincipal.Size = New System.Drawing.Size(36, 37)
    Me.TSB_CursorPrincipal.ToolTipText = "Muestra u oculta el cursor principal"
    '
    'TSB_CursorSecundario
    '
    Me.TSB_CursorSecundario.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSB_CursorSecundario.Image = CType(resources.GetObject("TSB_CursorSecundario.Image"), System.Drawing.Image)
    Me.TSB_CursorSecundario.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSB_CursorSecundario.Name = "TSB_CursorSecundario"
    Me.TSB_CursorSecundario.Size = New System.Drawing.Size(36, 37)
    Me.TSB_CursorSecundario.ToolTipText = "Muestra u oculta el cursor secundario"
    '
    'TSB_CursorPeriodico
    '
    Me.TSB_CursorPeriodico.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.TSB_CursorPeriodico.Image = CType(resources.GetObject("TSB_CursorPeriodico.Image"), System.Drawing.Image)
    Me.TSB_CursorPeriodico.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.TSB_CursorPeriodico.Name = "TSB_CursorPeriodico"
    Me.TSB_CursorPeriodico.Size = New System.Drawing.Size(36, 37)
    Me.TSB_CursorPeriodico.ToolTipText = "Muestra u oculta el cursor periódico"
    '
    'TSS_Separador2
    '
    Me.TSS_Separador2.Name = "TSS_Separador2"
    Me.TSS_Separador2.Size = New System.Drawing.Size(6, 40)
    '
    'CM_Fdo
    '
    Me.CM_Fdo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.CM_Fdo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_EscX_Cambiar, Me.TSMI_EscY_Cambiar, Me.TSMI_EscX_Ajustar, Me.TSMI_EscY_Ajustar, Me.TSMI_CursorPrincipal, Me.TSMI_CursorSecundario, Me.TSMI_CursorPeriodico, Me.TSMI_Separador, Me.TSMI_Selector, Me.TSMI_Zoom, Me.TSMI_ZoomMas, Me.TSMI_ZoomMenos, Me.TSMI_AjustarEscalas})
    Me.CM_Fdo.Name = "CM_Espectro"
    Me.CM_Fdo.Size = New System.Drawing.Size(188, 274)
    '
    'TSMI_EscX_Cambiar
    '
    Me.TSMI_EscX_Cambiar.Name = "TSMI_EscX_Cambiar"
    Me.TSMI_EscX_Cambiar.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_EscX_Cambiar.Text = "Cambiar Escala"
    '
    'TSMI_EscY_Cambiar
    '
    Me.TSMI_EscY_Cambiar.Name = "TSMI_EscY_Cambiar"
    Me.TSMI_EscY_Cambiar.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_EscY_Cambiar.Text = "Cambiar Escala"
    '
    'TSMI_EscX_Ajustar
    '
    Me.TSMI_EscX_Ajustar.Name = "TSMI_EscX_Ajustar"
    Me.TSMI_EscX_Ajustar.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_EscX_Ajustar.Text = "Ajustar Escala"
    '
    'TSMI_EscY_Ajustar
    '
    Me.TSMI_EscY_Ajustar.Name = "TSMI_EscY_Ajustar"
    Me.TSMI_EscY_Ajustar.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_EscY_Ajustar.Text = "Ajustar Escala"
    '
    'TSMI_CursorPrincipal
    '
    Me.TSMI_CursorPrincipal.Name = "TSMI_CursorPrincipal"
    Me.TSMI_CursorPrincipal.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_CursorPrincipal.Text = "Cursor Principal"
    '
    'TSMI_CursorSecundario
    '
    Me.TSMI_CursorSecundario.Name = "TSMI_CursorSecundario"
    Me.TSMI_CursorSecundario.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_CursorSecundario.Text = "Cursor Secundario"
    '
    'TSMI_CursorPeriodico
    '
    Me.TSMI_CursorPeriodico.Name = "TSMI_CursorPeriodico"
    Me.TSMI_CursorPeriodico.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_CursorPeriodico.Text = "Cursor Periódico"
    '
    'TSMI_Separador
    '
    Me.TSMI_Separador.Name = "TSMI_Separador"
    Me.TSMI_Separador.Size = New System.Drawing.Size(184, 6)
    '
    'TSMI_Selector
    '
    Me.TSMI_Selector.Name = "TSMI_Selector"
    Me.TSMI_Selector.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_Selector.Text = "Selector"
    '
    'TSMI_Zoom
    '
    Me.TSMI_Zoom.Name = "TSMI_Zoom"
    Me.TSMI_Zoom.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_Zoom.Text = "Zoom"
    '
    'TSMI_ZoomMas
    '
    Me.TSMI_ZoomMas.Name = "TSMI_ZoomMas"
    Me.TSMI_ZoomMas.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_ZoomMas.Text = "Zoom Más"
    '
    'TSMI_ZoomMenos
    '
    Me.TSMI_ZoomMenos.Name = "TSMI_ZoomMenos"
    Me.TSMI_ZoomMenos.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_ZoomMenos.Text = "Zoom Menos"
    '
    'TSMI_AjustarEscalas
    '
    Me.TSMI_AjustarEscalas.Name = "TSMI_AjustarEscalas"
    Me.TSMI_AjustarEscalas.Size = New System.Drawing.Size(187, 22)
    Me.TSMI_AjustarEscalas.Text = "Ajustar Escalas"
    '
    'DFdo
    '
    Me.DFdo.AllowDrop = True
    Me.DFdo.AnchoEjeY = -1
    Me.DFdo.ContextMenuStrip = Me.CM_Fdo
    Me.DFdo.CursorPerdDelta = 0.02!
    Me.DFdo.CursorPerdVisible = False
    Me.DFdo.CursorPerdX = 0!
    Me.DFdo.CursorPpalVisible = False
    Me.DFdo.CursorPpalX = 0!
    Me.DFdo.CursorSecdVisible = False
    Me.DFdo.CursorSecdX = 0!
    Me.DFdo.Dock = System.Windows.Forms.DockStyle.Fill
    Me.DFdo.EjeXMax = 1.0!
    Me.DFdo.EjeXMin = 0!
    Me.DFdo.EjeYMax = 10.0!
    Me.DFdo.FdoResaltada = False
    Me.DFdo.Fs = 0!
    Me.DFdo.Intervalo = 0!
    Me.DFdo.KUnidadX = 0!
    Me.DFdo.LeyendaX = "Tiempo"
    Me.DFdo.LeyendaY = Nothing
    Me.DFdo.Location = New System.Drawing.Point(0, 40)
    Me.DFdo.Margen = 5
    Me.DFdo.MostrarMaximo = False
    Me.DFdo.MostrarPap = False
    Me.DFdo.MostrarRms = False
    Me.DFdo.Muestras = Nothing
    Me.DFdo.Name = "DFdo"
    Me.DFdo.Nombre = Nothing
    Me.DFdo.SelectorVisible = False
    Me.DFdo.Size = New System.Drawing.Size(806, 526)
    Me.DFdo.TabIndex = 1
    Me.DFdo.TituloRefCursor = "Cursores"
    Me.DFdo.TituloRefCursorPeriodico = "Cursor Periódico"
    Me.DFdo.TituloRefGeneral = "Fecha"
    Me.DFdo.TituloRefSelector = "Selector"
    Me.DFdo.Triggers = Nothing
    Me.DFdo.TriggersVisible = False
    Me.DFdo.TxtDelta = "Delta"
    Me.DFdo.TxtDesde = "Desde"
    Me.DFdo.TxtDif = "Dif."
    Me.DFdo.TxtFrec = "Frec."
    Me.DFdo.TxtHasta = "Hasta"
    Me.DFdo.TxtMaximo = "Máximo"
    Me.DFdo.TxtPapTotal = "PAP TOTAL"
    Me.DFdo.TxtPpal = "Ppal."
    Me.DFdo.TxtRms = "RMS"
    Me.DFdo.TxtRmsTotal = "RMS TOTAL"
    Me.DFdo.TxtSec = "Sec."
    Me.DFdo.TxtValor = "Valor"
    Me.DFdo.UnidadX = Nothing
    Me.DFdo.UnidadY = Nothing
    Me.DFdo.ValorPap = 0!
    Me.DFdo.WheelZoomEnabled = True
    Me.DFdo.Xmax = 0!
    Me.DFdo.Xmin = 0!
    '
    'FormFdo
    '
    Me.AllowDrop = True
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(806, 566)
    Me.Controls.Add(Me.DFdo)
    Me.Controls.Add(Me.TS_Fdo)
    Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimumSize = New System.Drawing.Size(300, 300)
    Me.Name = "FormFdo"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Forma de Onda"
    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
    Me.TS_Fdo.ResumeLayout(False)
    Me.TS_Fdo.PerformLayout()
    Me.CM_Fdo.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents DFdo As Diagramas.DFormaDeOnda
  Private WithEvents TS_Fdo As System.Windows.Forms.ToolStrip
  Private WithEvents TSB_Selector As System.Windows.Forms.ToolStripButton
  Private WithEvents TSB_ZoomSelector As System.Windows.Forms.ToolStripButton
  Private WithEvents TSB_AutoEscalar As System.Windows.Forms.ToolStripButton
  Private WithEvents TSB_ZoomMenos As System.Windows.Forms.ToolStripButton
  Private WithEvents TSB_ZoomMas As System.Windows.Forms.ToolStripButton
  Private WithEvents TSS_Separador1 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents TSB_CursorPrincipal As System.Windows.Forms.ToolStripButton
  Private WithEvents TSB_CursorSecundario As System.Windows.Forms.ToolStripButton
  Private WithEvents TSB_CursorPeriodico As System.Windows.Forms.ToolStripButton
  Private WithEvents TSS_Separador2 As System.Windows.Forms.ToolStripSeparator
  Private WithEvents CM_Fdo As System.Windows.Forms.ContextMenuStrip
  Private WithEvents TSMI_CursorPrincipal As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_CursorSecundario As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_CursorPeriodico As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_Separador As System.Windows.Forms.ToolStripSeparator
  Private WithEvents TSMI_Selector As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_Zoom As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_AjustarEscalas As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_EscX_Cambiar As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_EscY_Cambiar As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_EscX_Ajustar As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_EscY_Ajustar As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_ZoomMas As System.Windows.Forms.ToolStripMenuItem
  Private WithEvents TSMI_ZoomMenos As System.Windows.Forms.ToolStripMenuItem

End Class
