''' <summary>
''' Displays one recorded waveform in the DFdo diagram control and routes toolbar buttons,
''' context-menu items and double-clicks to that control. The constructor stores an AFormaDeOnda in
''' m_Fdo. Load then copies its samples, rate and labels into DFdo and fits both axes inside a
''' BeginUpdate/EndUpdate pair. Cursor and selector toggles flip DFdo properties, and DFdo's change
''' events write the result back into the toolbar check marks, so toolbar and menu stay in step
''' whichever one made the change. Zooming to the selector is allowed only when GetZoomEnable
''' accepts the selected range.
''' </summary>
Public Class FormFdo

#Region " Internal Classes "
  ''' <summary>
  ''' Valores con los que se inicia el formulario
  ''' </summary>
  Public Class AFormaDeOnda
    ''' <summary>
    ''' May be Nothing; CargarFormaDeOnda then falls back to a fixed X range of 1000.
    ''' </summary>
    Public Property Muestras As Single()
    ''' <summary>
    ''' The sample count is divided by this value to get the signal length in seconds.
    ''' </summary>
    Public Property Fs As Single
    Public Property Variable As String
    Public Property Unidad As String
    Public Property Nombre As String
    ''' <summary>
    ''' Appended to the form title on load.
    ''' </summary>
    Public Property Path As String
  End Class
#End Region

#Region " Constructor "

  ''' <summary>
  ''' Only stores the waveform; nothing reaches DFdo until the Load event runs CargarFormaDeOnda.
  ''' </summary>
  Public Sub New(ByVal Value As AFormaDeOnda)
    ' Llamada necesaria para el diseñador.
    InitializeComponent()

    ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    m_Fdo = Value

  End Sub

#End Region

#Region " Load "

  Private Sub FormFdo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    CargarFormaDeOnda()

    ' Rebuilds the form icon from itself at its current size; the Icon constructor takes the image
    ' in the icon that best matches that size.
    Icon = New Icon(Icon, Icon.Size)

  End Sub

#End Region

#Region " Menú Superior "

  Private Sub TSB_Selector_Click(sender As System.Object, e As System.EventArgs) Handles TSB_Selector.Click
    DFdo.SelectorVisible = Not DFdo.SelectorVisible

  End Sub

  ''' <summary>
  ''' Both axis limits and the selector change between BeginUpdate and EndUpdate, so the control
  ''' redraws once. Hiding the selector raises OnSelectorVisibleChanged, which disables this button
  ''' again.
  ''' </summary>
  Private Sub TSB_ZoomSelector_Click(sender As System.Object, e As System.EventArgs) Handles TSB_ZoomSelector.Click
    DFdo.BeginUpdate()
    DFdo.EjeXMin = DFdo.SelectorX1
    DFdo.EjeXMax = DFdo.SelectorX2
    DFdo.SelectorVisible = False
    DFdo.EndUpdate()
    DFdo.Refresh()

  End Sub

  ''' <summary>
  ''' Y is fitted before X, in the same order as in CargarFormaDeOnda.
  ''' </summary>
  Private Sub TSB_AutoEscalar_Click(sender As System.Object, e As System.EventArgs) Handles TSB_AutoEscalar.Click
    DFdo.BeginUpdate()
    DFdo.AjustarEjeY()
    DFdo.AjustarEjeX()
    DFdo.EndUpdate()
    DFdo.Refresh()

  End Sub

  Private Sub TSB_ZoomMenos_Click(sender As System.Object, e As System.EventArgs) Handles TSB_ZoomMenos.Click
    DFdo.ZoomMenos()

  End Sub

  Private Sub TSB_ZoomMas_Click(sender As System.Object, e As System.EventArgs) Handles TSB_ZoomMas.Click
    DFdo.ZoomMas()

  End Sub

#Region " Cursores "

  Private Sub TSB_CursorPrincipal_Click(sender As System.Object, e As System.EventArgs) Handles TSB_CursorPrincipal.Click
    DFdo.CursorPpalVisible = Not DFdo.CursorPpalVisible

  End Sub

  Private Sub TSB_CursorSecundario_Click(sender As System.Object, e As System.EventArgs) Handles TSB_CursorSecundario.Click
    DFdo.CursorSecdVisible = Not DFdo.CursorSecdVisible

  End Sub

  Private Sub TSB_CursorPeriodico_Click(sender As System.Object, e As System.EventArgs) Handles TSB_CursorPeriodico.Click
    DFdo.CursorPerdVisible = Not DFdo.CursorPerdVisible

  End Sub

  ''' <summary>
  ''' These handlers keep the toolbar check marks equal to the control's state, including when the
  ''' change came from the context menu.
  ''' </summary>
  Private Sub DFdo_OnCursorPpalVisibleChanged() Handles DFdo.OnCursorPpalVisibleChanged
    TSB_CursorPrincipal.Checked = DFdo.CursorPpalVisible

  End Sub

  Private Sub DFdo_OnCursorSecdVisibleChanged() Handles DFdo.OnCursorSecdVisibleChanged
    TSB_CursorSecundario.Checked = DFdo.CursorSecdVisible

  End Sub

  Private Sub DFdo_OnCursorPerdVisibleChanged() Handles DFdo.OnCursorPerdVisibleChanged
    TSB_CursorPeriodico.Checked = DFdo.CursorPerdVisible

  End Sub

  ''' <summary>
  ''' The zoom button is only disabled here. It is enabled again in OnSelectorMoved once the
  ''' selector covers a valid range.
  ''' </summary>
  Private Sub DFdo_OnSelectorVisibleChanged() Handles DFdo.OnSelectorVisibleChanged
    TSB_Selector.Checked = DFdo.SelectorVisible
    If Not DFdo.SelectorVisible Then
      TSB_ZoomSelector.Enabled = False

    End If

  End Sub

  Private Sub DFdo_OnSelectorMoved(Desde As Single, Hasta As Single) Handles DFdo.OnSelectorMoved
    If DFdo.SelectorVisible Then
      TSB_ZoomSelector.Enabled = GetZoomEnable(Desde, Hasta)

    End If

  End Sub

#End Region

#End Region

#Region " Cambiar Escala "

  ''' <summary>
  ''' Opens the scale dialog for the axis under the mouse, and only when there are samples. A
  ''' double-click on the plot area does nothing.
  ''' </summary>
  Private Sub DFdo_DoubleClick(sender As Object, e As System.EventArgs) Handles DFdo.DoubleClick
    If AutoEscalarEnable() Then
      If DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeY Then
        SetEscalaY()

      ElseIf DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeX Then
        SetEscalaX()

      End If

    End If

  End Sub

#End Region

#Region " Menú Contextual "

  ''' <summary>
  ''' Items are shown by where the mouse is. On the X axis only the X scale items appear. On the Y
  ''' axis the Y scale items, zoom in/out and the separator appear. On the plot area the cursors,
  ''' selector, zoom and fit-all items appear.
  ''' </summary>
  Private Sub CM_Fdo_Opening(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles CM_Fdo.Opening
    TSMI_EscX_Cambiar.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeX)
    TSMI_EscX_Ajustar.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeX)
    TSMI_EscY_Cambiar.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeY)
    TSMI_EscY_Ajustar.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeY)
    TSMI_CursorPrincipal.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico)
    TSMI_CursorSecundario.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico)
    TSMI_CursorPeriodico.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico)
    TSMI_Separador.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico) Or (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeY)
    TSMI_Selector.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico)
    TSMI_Zoom.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico)
    TSMI_AjustarEscalas.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.Grafico)
    TSMI_ZoomMas.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeY)
    TSMI_ZoomMenos.Visible = (DFdo.MousePosicion = Diagramas.DFormaDeOnda.EMousePlace.EjeY)

    ' Cursores
    TSMI_CursorPrincipal.Checked = DFdo.CursorPpalVisible
    TSMI_CursorSecundario.Checked = DFdo.CursorSecdVisible
    TSMI_CursorPeriodico.Checked = DFdo.CursorPerdVisible

    ' Selector
    TSMI_Selector.Checked = DFdo.SelectorVisible
    ' This is the same check the toolbar zoom button gets from OnSelectorMoved, here made from the
    ' selector's current bounds.
    TSMI_Zoom.Enabled = DFdo.SelectorVisible AndAlso GetZoomEnable(DFdo.SelectorX1, DFdo.SelectorX2)

    ' Escalas
    TSMI_EscX_Ajustar.Enabled = DFdo.AjustarEjeXEnable
    TSMI_EscY_Ajustar.Enabled = DFdo.AjustarEjeYEnable
    TSMI_AjustarEscalas.Enabled = DFdo.AjustarEjeXEnable Or DFdo.AjustarEjeYEnable

    ' A zero-length array passes this test, whereas AutoEscalarEnable also requires at least one
    ' sample.
    TSMI_EscX_Cambiar.Enabled = (DFdo.Muestras IsNot Nothing)
    TSMI_EscY_Cambiar.Enabled = (DFdo.Muestras IsNot Nothing)

  End Sub

#Region " Cursores "

  Private Sub TSMI_CursorPrincipal_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_CursorPrincipal.Click
    DFdo.CursorPpalVisible = Not DFdo.CursorPpalVisible

  End Sub

  Private Sub TSMI_CursorSecundario_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_CursorSecundario.Click
    DFdo.CursorSecdVisible = Not DFdo.CursorSecdVisible

  End Sub

  Private Sub TSMI_CursorPeriodico_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_CursorPeriodico.Click
    DFdo.CursorPerdVisible = Not DFdo.CursorPerdVisible

  End Sub

#End Region

#Region " Selector "

  Private Sub TSMI_Selector_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_Selector.Click
    DFdo.SelectorVisible = Not DFdo.SelectorVisible

  End Sub

  ''' <summary>
  ''' Same sequence as the toolbar zoom-to-selector button.
  ''' </summary>
  Private Sub TSMI_Zoom_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_Zoom.Click
    DFdo.BeginUpdate()
    DFdo.EjeXMin = DFdo.SelectorX1
    DFdo.EjeXMax = DFdo.SelectorX2
    DFdo.SelectorVisible = False
    DFdo.EndUpdate()
    DFdo.Refresh()

  End Sub

#End Region

#Region " Ajustar Escalas "

  Private Sub TSMI_AjustarEscalas_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_AjustarEscalas.Click
    DFdo.BeginUpdate()
    DFdo.AjustarEjeY()
    DFdo.AjustarEjeX()
    DFdo.EndUpdate()
    DFdo.Refresh()

  End Sub

#End Region

  Private Sub TSMI_EscX_Cambiar_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_EscX_Cambiar.Click
    SetEscalaX()

  End Sub

  Private Sub TSMI_EscY_Cambiar_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_EscY_Cambiar.Click
    SetEscalaY()

  End Sub

  Private Sub TSMI_EscX_Ajustar_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_EscX_Ajustar.Click
    DFdo.AjustarEjeX()

  End Sub

  Private Sub TSMI_EscY_Ajustar_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_EscY_Ajustar.Click
    DFdo.AjustarEjeY()

  End Sub

  Private Sub TSMI_ZoomMas_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_ZoomMas.Click
    DFdo.ZoomMas()

  End Sub

  Private Sub TSMI_ZoomMenos_Click(sender As System.Object, e As System.EventArgs) Handles TSMI_ZoomMenos.Click
    DFdo.ZoomMenos()

  End Sub

#End Region

#Region " Private Methods "

  ''' <summary>
  ''' Does nothing when m_Fdo is Nothing, which leaves the title and diagram unchanged.
  ''' </summary>
  Private Sub CargarFormaDeOnda()
    If m_Fdo IsNot Nothing Then
      With DFdo
        ' Agrego el Path del archivo al Titulo
        Text = Text & " - " & m_Fdo.Path

        '  Asigno las propiedades del Diagrama
        .BeginUpdate()
        .Muestras = m_Fdo.Muestras
        .Fs = m_Fdo.Fs
        .Nombre = m_Fdo.Nombre

        Dim xMax As Single
        If (.Muestras IsNot Nothing) AndAlso (.Muestras.Length > 1) Then
          ' The span runs from the first to the last sample. For example, 1001 samples at Fs 1000
          ' give 1.0 s, and 101 samples at Fs 1000 give 0.1 s.
          xMax = (.Muestras.Length - 1) / .Fs
        Else
          ' This fallback covers missing data and a single sample, where no span can be computed.
          xMax = 1000
        End If

        .Xmin = 0.0
        .Xmax = xMax
        ' Intervalo holds the full signal length. GetZoomEnable and SetEscalaX use it as the upper
        ' bound.
        .Intervalo = xMax

        ' Dependiendo del Maximo del eje X cambio las unidades
        If xMax < 1 Then
          ' A signal shorter than one second is shown in ms. KUnidadX scales seconds for display,
          ' so a 0.1 s span reads as 100 ms.
          .KUnidadX = 1000.0
          .UnidadX = "ms"
        Else
          .KUnidadX = 1.0
          .UnidadX = "s"
        End If

        .LeyendaY = m_Fdo.Variable
        .UnidadY = m_Fdo.Unidad

        ' El AjustarEje debe hacerse con los valores asignados
        .AjustarEjeY()
        .AjustarEjeX()

        ' Refresh is called after EndUpdate so the finished settings are drawn.
        .EndUpdate()
        .Refresh()

      End With
    End If

  End Sub

#Region " Validaciones "

  ''' <summary>
  ''' Devuelve un valor indicando si la forma de onda tiene muestras
  ''' </summary>
  Private Function AutoEscalarEnable() As Boolean
    ' Si la forma de onda no tiene datos, deshabilito los controles
    ' de Zoom y Desplazamientos.
    If (DFdo.Muestras IsNot Nothing) AndAlso (DFdo.Muestras.Length > 0) Then
      ' True when at least one sample exists. This gates the double-click scale dialogs.
      Return True

    Else
      Return False

    End If

  End Function

  ''' <summary>
  ''' Devuelve un valor indicando si el zoom está habilitado o no
  ''' </summary>
  Private Function GetZoomEnable(ByVal Desde As Single, ByVal Hasta As Single) As Boolean
    ' Si la forma de onda no tiene datos, deshabilito los controles
    ' de Zoom y Desplazamientos.
    If DFdo.Muestras Is Nothing Then
      Return False

      ' Valido que el rango esté dentro del intervalo
    ElseIf (Desde < 0) OrElse (Hasta > DFdo.Intervalo) Then
      ' The selection must lie inside 0 to Intervalo, the whole signal.
      Return False

    ElseIf Desde >= Hasta Then
      ' Rejects an empty or reversed selection.
      Return False

    ElseIf (Hasta - Desde) / DFdo.GetDeltaX() < Diagramas.Preferencias.FdoDivisionesX Then
      ' The width divided by GetDeltaX() must reach Preferencias.FdoDivisionesX. For example, with
      ' GetDeltaX of 0.001 and FdoDivisionesX of 10, a range of 0.2 to 0.205 gives 5 and is
      ' rejected.
      Return False

    Else
      Return True

    End If

  End Function

#End Region

#Region " Escalas "

  Private Sub SetEscalaX()
    Dim Form As New FormEscalaMaxMin(DFdo.UnidadX)
    ' The dialog limits the X range to the whole signal, starting at zero. The axis is held in
    ' seconds and the dialog works in UnidadX, so values are multiplied by KUnidadX going in and
    ' divided by it coming back.
    Form.Maximum = DFdo.KUnidadX * DFdo.Intervalo
    Form.Minimum = 0
    Form.EscMaximo = DFdo.KUnidadX * DFdo.EjeXMax
    Form.EscMinimo = DFdo.KUnidadX * DFdo.EjeXMin
    If Form.ShowDialog = Windows.Forms.DialogResult.OK Then
      DFdo.BeginUpdate()
      ' With KUnidadX 1000, a dialog value of 50 ms becomes 0.05 on the axis.
      DFdo.EjeXMax = Form.EscMaximo / DFdo.KUnidadX
      DFdo.EjeXMin = Form.EscMinimo / DFdo.KUnidadX
      DFdo.EndUpdate()
      DFdo.Refresh()

    End If
    ' A form shown with ShowDialog is not disposed when it closes, so it is released here whatever
    ' the dialog result.
    Form.Dispose()

  End Sub

  Private Sub SetEscalaY()
    ' Only the Y maximum is edited. No unit factor applies, and the value is set without
    ' BeginUpdate or Refresh.
    Dim Form As New FormEscala(DFdo.UnidadY) With {.Escala = DFdo.EjeYMax}
    If Form.ShowDialog = Windows.Forms.DialogResult.OK Then
      DFdo.EjeYMax = Form.Escala

    End If
    Form.Dispose()

  End Sub

#End Region

#End Region

#Region " Private Fields "
  ''' <summary>
  ''' Set once by the constructor and read only by CargarFormaDeOnda.
  ''' </summary>
  Private m_Fdo As AFormaDeOnda = Nothing

#End Region


End Class
