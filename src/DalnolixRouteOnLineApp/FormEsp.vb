Imports Dalnolix.Route.OnLine.Diagramas

Public Class FormEsp

#Region " Variables Privadas "

    Private m_Esp As AEspectro = Nothing
    Private Const MIN_FREQ_HZ As Integer = 1500

#End Region

#Region " Clases "

    ''' <summary>
    ''' Carries the data of one spectrum. KWindow goes to Fw, Variable to LeyendaY, Unidad to
    ''' UnidadY, and Path is appended to the window title.
    ''' </summary>
    Public Class AEspectro
        Public Property Lineas() As Single()
        Public Property Fmax() As Single
        Public Property KWindow() As Single
        Public Property Variable() As String
        Public Property Unidad() As String
        Public Property Nombre() As String
        Public Property Path() As String
    End Class

#End Region

#Region " Funciones Publicas "

    ''' <summary>
    ''' Value may be Nothing; loading is then skipped.
    ''' </summary>
    Public Sub New(ByVal Value As AEspectro)

        ' Llamada requerida por el diseñador.
        InitializeComponent()

        ' Cargar Fuente
        m_Esp = Value

    End Sub

#End Region

#Region " Funciones Privadas"

    ''' <summary>
    ''' The spectrum is loaded on Load rather than in the constructor, so the title suffix and axes
    ''' are set once the form exists. The icon is rebuilt from the current icon at its own size.
    ''' </summary>
    Private Sub FormEspectro_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' Cargar Espectro
        CargarEspectro()

        ' Defect el icono
        Me.Icon = New Icon(Me.Icon, Me.Icon.Size)

    End Sub

#End Region

#Region " Toolbar - Eventos "

#Region " Selector "

    Private Sub TSB_Selector_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Selector.Click

        DEsp.SelectorVisible = Not DEsp.SelectorVisible

    End Sub

    Private Sub TSB_ZoomSelector_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_ZoomSelector.Click

        ' Comenzar a actualizar la pantalla
        DEsp.BeginUpdate()

        ' The new range is applied between BeginUpdate and EndUpdate so the plot is redrawn once.
        ' The selector is hidden afterwards because its range now fills the view.
        DEsp.FrecInf = DEsp.SelectorFinf
        DEsp.FrecSup = DEsp.SelectorFsup

        ' Ocultar el selector
        DEsp.SelectorVisible = False

        ' Finaliza la actualización y redibuja
        DEsp.EndUpdate()
        ' Refresh forces the repaint right away after the deferred update.
        DEsp.Refresh()

    End Sub

#End Region

#Region " Autoescalar y Zoom "

    Private Sub TSB_AutoEscalar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_AutoEscalar.Click

        ' Comienza a actualizar la pantalla
        DEsp.BeginUpdate()

        ' Ajustar Valores
        DEsp.AjustarEjeY()
        DEsp.AjustarEjeF()

        ' Finaliza la actualización
        DEsp.EndUpdate()
        DEsp.Refresh()

    End Sub

    Private Sub TSB_ZoomMenos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_ZoomMenos.Click

        ' Zoom menos
        DEsp.ZoomMenos()

    End Sub

    Private Sub TSB_ZoomMas_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_ZoomMas.Click

        'Zoom Más
        DEsp.ZoomMas()

    End Sub

#End Region

#Region " Cursores "

    Private Sub TSB_Cursor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Cursor.Click

        DEsp.CursorVisible = Not DEsp.CursorVisible

    End Sub

    Private Sub TSB_CursorArm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_CursorArm.Click

        DEsp.CursorArmVisible = Not DEsp.CursorArmVisible

    End Sub

    Private Sub TSB_CursorBandas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_CursorBandas.Click

        DEsp.CursorBandasVisible = Not DEsp.CursorBandasVisible

    End Sub

    Private Sub TSB_CursorPicos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_CursorPicos.Click

        DEsp.CursorPicosVisible = Not DEsp.CursorPicosVisible

    End Sub

#End Region

#Region " Ajustar Cursor "

    Private Sub TSB_MaximoAprox_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_MaximoAprox.Click

        ' Ajustamos el cursor a la frecuencia del máximo pico
        DEsp.AjustarCursor()

    End Sub

    Private Sub TSB_AjustarRpm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_AjustarRpm.Click

        ' Determinar Revoluciones
        DEsp.Rpm = DEsp.CursorFrec * 60

    End Sub

#End Region

#Region " Ordenes "

    Private Sub TSB_Ordenes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Ordenes.Click

        DEsp.OrdenVisible = Not DEsp.OrdenVisible

    End Sub

#End Region

#Region " Escala Frecuencia y Amplitud "

    Private Sub TSB_EscalaFrec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_EscalaFrec.Click

        ' Only the unit is toggled here. The button image is updated in UnidadDeFrecuenciaChanged.
        If DEsp.UnidadF = DEspectro.UndFrec.Hertz Then
            DEsp.UnidadF = DEspectro.UndFrec.CPM
        Else
            DEsp.UnidadF = DEspectro.UndFrec.Hertz
        End If

    End Sub

    Private Sub TSB_EscalaAmp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_EscalaAmp.Click

        ' Only the scale is toggled here. The button image is updated in EscalaDeAmplitudChanged.
        If DEsp.EscalaAmp = DEspectro.EscAmp.Lineal Then
            DEsp.EscalaAmp = DEspectro.EscAmp.Logaritmica
        Else
            DEsp.EscalaAmp = DEspectro.EscAmp.Lineal
        End If

    End Sub

#End Region

#Region " Cursor Visible"

    ''' <summary>
    ''' Adjusting the rpm reads the main cursor, so it is enabled only while that cursor is visible.
    ''' </summary>
    Private Sub DEsp_OnCursorVisibleChanged() Handles DEsp.OnCursorVisibleChanged

        ' Cambiar estado del menu
        TSB_Cursor.Checked = DEsp.CursorVisible

        ' Actualizar estado para ajustar rpm
        TSB_AjustarRpm.Enabled = DEsp.CursorVisible

    End Sub

#End Region

#Region " Cursor Armonico Visible "

    Private Sub DEsp_OnCursorArmVisibleChanged() Handles DEsp.OnCursorArmVisibleChanged

        ' Cambiar estado del menu
        TSB_CursorArm.Checked = DEsp.CursorArmVisible

    End Sub

#End Region

#Region " Cursor Bandas Visible "

    Private Sub DEsp_OnCursorBandasVisibleChanged() Handles DEsp.OnCursorBandasVisibleChanged

        ' Cambiar estado del menu
        TSB_CursorBandas.Checked = DEsp.CursorBandasVisible

    End Sub

#End Region

#Region " Cursor Picos Visible "

    Private Sub DEsp_OnCursorPicosVisibleChanged() Handles DEsp.OnCursorPicosVisibleChanged

        ' Cambiar estado del menu
        TSB_CursorPicos.Checked = DEsp.CursorPicosVisible

    End Sub

#End Region

#Region " Selector Visible "

    Private Sub DEsp_OnSelectorVisibleChanged() Handles DEsp.OnSelectorVisibleChanged

        ' Cambiar valor de Selector
        TSB_Selector.Checked = DEsp.SelectorVisible

        ' Actualizar escalado y desactivación del botón
        If DEsp.SelectorVisible = False Then TSB_ZoomSelector.Enabled = False

    End Sub

#End Region

#Region " Selector Movido "

    Private Sub DEsp_OnSelectorMoved(ByVal Desde As Single, ByVal Hasta As Single) Handles DEsp.OnSelectorMoved

        ' Moves are ignored while the selector is hidden, so zoom stays disabled.
        If DEsp.SelectorVisible Then
            TSB_ZoomSelector.Enabled = GetZoomEnable(Desde, Hasta)
        End If

    End Sub

#End Region

#Region " Orden Visible Changed "

    Private Sub DEsp_OrdenVisibleChanged() Handles DEsp.OrdenVisibleChanged

        ' Determinar la disponibilidad de la opción ordenes
        TSB_Ordenes.Enabled = (DEsp.Rpm > 0)

        ' Determinar valor del Boton
        TSB_Ordenes.Checked = TSB_Ordenes.Enabled And DEsp.OrdenVisible

    End Sub

#End Region

#Region " Rpm Changed "

    ''' <summary>
    ''' This repeats the OrdenVisibleChanged logic because a change in Rpm can enable or disable the
    ''' orders button on its own.
    ''' </summary>
    Private Sub DEsp_RpmChanged() Handles DEsp.RpmChanged

        ' Determinar la disponibilidad de la opción ordenes
        TSB_Ordenes.Enabled = (DEsp.Rpm > 0)

        ' Determinar valor del Boton
        TSB_Ordenes.Checked = TSB_Ordenes.Enabled And DEsp.OrdenVisible

    End Sub

#End Region

#Region " Escala de Amplitud "

    Private Sub DEsp_EscalaDeAmplitudChanged() Handles DEsp.EscalaDeAmplitudChanged

        If DEsp.EscalaAmp = DEspectro.EscAmp.Lineal Then
            ' The indices follow the key order of IL_ToolBar: 0 DbOFF, 1 DbON, 2 HzON, 3 HzOFF.
            ' Reordering that list swaps these images.
            TSB_EscalaAmp.Image = IL_ToolBar.Images.Item(0)
        Else
            TSB_EscalaAmp.Image = IL_ToolBar.Images.Item(1)
        End If

    End Sub

#End Region

#Region " Escala de Frecuencia "

    Private Sub DEsp_UnidadDeFrecuenciaChanged() Handles DEsp.UnidadDeFrecuenciaChanged

        If DEsp.UnidadF = DEspectro.UndFrec.Hertz Then
            ' Index 2 is HzON and index 3 is HzOFF in IL_ToolBar.
            TSB_EscalaFrec.Image = IL_ToolBar.Images.Item(2)
        Else
            TSB_EscalaFrec.Image = IL_ToolBar.Images.Item(3)
        End If

    End Sub

#End Region

#End Region

#Region " Linea Changed "

    Private Sub DEsp_LineasChanged() Handles DEsp.LineasChanged

        ' Verificar si se puede variar la escala
        Me.TSB_AutoEscalar.Enabled = AutoEscalarEnable()

    End Sub

#End Region

#Region " Doble Click "

    ''' <summary>
    ''' A double click does nothing when there are no lines to scale. Over the amplitude axis it
    ''' opens the amplitude dialog; over the frequency axis it opens the frequency dialog.
    ''' </summary>
    Private Sub DEsp_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DEsp.DoubleClick

        ' Verificar si hay leyenda
        If Not AutoEscalarEnable() Then Exit Sub

        ' Permitir cambiar la escala si es posible
        Select Case DEsp.MousePosicion

            Case DEspectro.EMousePlace.EjeY

                ' Changiar la escala de amplitud
                SetEscalaAmp()

            Case DEspectro.EMousePlace.EjeFrec

                ' Cambiar la escala de frecuencia
                SetEscalaFrec()

        End Select

    End Sub

#End Region

#Region " Ajustar Cursor Enable Changed "

    Private Sub DEsp_AjustarCursorEnableChanged() Handles DEsp.AjustarCursorEnableChanged

        TSB_MaximoAprox.Enabled = DEsp.AjustarCursorEnable

    End Sub

#End Region

#Region " ContextMenu - Espectro"

    ''' <summary>
    ''' Items are shown according to the region under the mouse. The plot area (Esp) offers cursors,
    ''' selector and fitting. The frequency axis offers unit and range. The amplitude axis offers
    ''' scale and zoom. ArmX offers the orders axis.
    ''' </summary>
    Private Sub CM_Espectro_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CM_Espectro.Opening

        ' Determinar la visibilidad de los elementos

        ' Escala de Frecuencia
        TSMI_EscFrec_Cambiar.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeFrec)
        TSMI_EscFrec_Ajustar.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeFrec)

        ' Escala de Amplitud
        TSMI_EscY_Cambiar.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY)
        TSMI_EscY_Ajustar.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY)

        ' Opciones de Cursor
        TSMI_Cursor.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)
        TSMI_CursorDeArmonicos.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)
        TSMI_CursorDeBandas.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)
        TSMI_CursorDePicos.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)

        ' Separador 1
        TSS_CM_Separador1.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico) _
                                    Or (DEsp.MousePosicion = DEspectro.EMousePlace.EjeFrec) _
                                    Or (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY)

        ' Opciones de Selector
        TSMI_Selector.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)
        TSMI_Zoom.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)

        ' Opciones Comunes
        TSMI_AjustarEscalas.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)
        ' Zoom Más and Zoom Menos are offered only over the amplitude axis.
        TSMI_ZoomMas.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY)
        TSMI_ZoomMenos.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY)

        ' Separador 2
        TSS_CM_Separador2.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico) _
                                    Or (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY)


        ' Opciones Especiales
        TSMI_AjustarCursor.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)
        TSMI_AjustarRpm.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.Grafico)

        TSMI_VerEscalaDeOrdenes.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeOrden) _
                                          Or (DEsp.MousePosicion = DEspectro.EMousePlace.EjeFrec)


        ' Determinar Escala de Frecuencia
        TSMI_EscalaFrecHz.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeFrec) _
                                    And (DEsp.UnidadF = DEspectro.UndFrec.CPM)

        TSMI_EscalaFrecCPM.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeFrec) _
                                     And (DEsp.UnidadF = DEspectro.UndFrec.Hertz)

        ' Determinar Escala de Amplitud
        TSMI_EscalaAmpLog.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY) _
                                    And (DEsp.EscalaAmp = DEspectro.EscAmp.Lineal)

        TSMI_EscalaAmpLin.Visible = (DEsp.MousePosicion = DEspectro.EMousePlace.EjeY) _
                                    And (DEsp.EscalaAmp = DEspectro.EscAmp.Logaritmica)

        ' Escala de Frecuencia y Amplitud
        TSMI_EscFrec_Ajustar.Enabled = DEsp.AjustarEjeFEnable()
        TSMI_EscY_Ajustar.Enabled = DEsp.AjustarEjeYEnable()

        ' Opcion de Cursores
        TSMI_Cursor.Checked = DEsp.CursorVisible
        TSMI_CursorDeArmonicos.Checked = DEsp.CursorArmVisible
        TSMI_CursorDeBandas.Checked = DEsp.CursorBandasVisible
        TSMI_CursorDePicos.Checked = DEsp.CursorPicosVisible

        ' Opcion de Selector
        TSMI_Selector.Checked = DEsp.SelectorVisible
        ' This is recomputed here because the toolbar button's state only follows selector moves.
        TSMI_Zoom.Enabled = (DEsp.SelectorVisible AndAlso GetZoomEnable(DEsp.SelectorFinf, DEsp.SelectorFsup))

        ' Opciones comunes
        TSMI_AjustarEscalas.Enabled = AutoEscalarEnable()

        ' Opciones Comunes
        TSMI_AjustarCursor.Enabled = DEsp.AjustarCursorEnable
        TSMI_AjustarRpm.Enabled = DEsp.CursorVisible

        ' Orden Visible
        TSMI_VerEscalaDeOrdenes.Checked = DEsp.OrdenVisible

    End Sub

    Private Sub TSMI_Cursor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Cursor.Click

        DEsp.CursorVisible = Not DEsp.CursorVisible

    End Sub

    Private Sub TSMI_CursorDeArmonicos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_CursorDeArmonicos.Click

        DEsp.CursorArmVisible = Not DEsp.CursorArmVisible

    End Sub

    Private Sub TSMI_CursorDePicos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_CursorDePicos.Click

        DEsp.CursorPicosVisible = Not DEsp.CursorPicosVisible

    End Sub

    Private Sub TSMI_CursorDeBandas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_CursorDeBandas.Click

        DEsp.CursorBandasVisible = Not DEsp.CursorBandasVisible

    End Sub

    Private Sub TSMI_Selector_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Selector.Click

        DEsp.SelectorVisible = Not DEsp.SelectorVisible

    End Sub

    Private Sub TSMI_Zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_Zoom.Click

        ' Comenzar a actualizar la pantalla
        DEsp.BeginUpdate()

        ' Same sequence as TSB_ZoomSelector_Click. Keep the two in step.
        DEsp.FrecInf = DEsp.SelectorFinf
        DEsp.FrecSup = DEsp.SelectorFsup

        ' Ocultar el selector
        DEsp.SelectorVisible = False

        ' Finaliza la actualización y redibuja
        DEsp.EndUpdate()
        DEsp.Refresh()

    End Sub

    Private Sub TSMI_AjustarEscalas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_AjustarEscalas.Click

        ' Comienza a actualizar la pantalla
        DEsp.BeginUpdate()

        ' Ajustar Valores
        DEsp.AjustarEjeY()
        DEsp.AjustarEjeF()

        ' Finaliza la actualización
        DEsp.EndUpdate()
        DEsp.Refresh()

    End Sub

    Private Sub TSMI_AjustarCursor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_AjustarCursor.Click

        ' Ajustamos el cursor a la frecuencia del máximo pico
        DEsp.AjustarCursor()

    End Sub

    Private Sub TSMI_AjustarRpm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_AjustarRpm.Click

        ' Ajustar RPM
        DEsp.Rpm = DEsp.CursorFrec * 60

    End Sub

    Private Sub TSMI_EscFrec_Cambiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscFrec_Cambiar.Click

        ' Editar la escala de frecuencia
        SetEscalaFrec()

    End Sub

    Private Sub TSMI_EscY_Cambiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscY_Cambiar.Click

        ' Cambiar escala de amplitud
        SetEscalaAmp()


    End Sub

    Private Sub TSMI_EscFrec_Ajustar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscFrec_Ajustar.Click

        DEsp.AjustarEjeF()

    End Sub

    Private Sub TSMI_EscY_Ajustar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscY_Ajustar.Click

        DEsp.AjustarEjeY()

    End Sub

    Private Sub TSMI_ZoomMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_ZoomMas.Click

        ' Zoom más
        DEsp.ZoomMas()

    End Sub

    Private Sub TSMI_ZoomMenos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_ZoomMenos.Click

        ' Zoom menos
        DEsp.ZoomMenos()

    End Sub

    Private Sub TSMI_EscalaAmpLin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscalaAmpLin.Click

        DEsp.EscalaAmp = DEspectro.EscAmp.Lineal

    End Sub

    Private Sub TSMI_EscalaAmpLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscalaAmpLog.Click

        DEsp.EscalaAmp = DEspectro.EscAmp.Logaritmica

    End Sub

    Private Sub TSMI_EscalaFrecHz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscalaFrecHz.Click

        DEsp.UnidadF = DEspectro.UndFrec.Hertz

    End Sub

    Private Sub TSMI_EscalaFrecCPM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_EscalaFrecCPM.Click

        DEsp.UnidadF = DEspectro.UndFrec.CPM

    End Sub

    Private Sub TSMI_VerEscalaDeOrdenes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_VerEscalaDeOrdenes.Click

        ' Mostrar o quitar la escala de ordenes
        DEsp.OrdenVisible = Not DEsp.OrdenVisible

    End Sub

#End Region

#Region " Métodos Privados "

    ''' <summary>
    ''' Does nothing when m_Esp is Nothing, so the plot keeps the designer defaults. All data is
    ''' assigned before the axes are fitted, so fitting sees the final lines and Fmax.
    ''' </summary>
    Private Sub CargarEspectro()
        ' ****************************************************************
        ' Carga con los datos de m_Esp
        ' ****************************************************************


        If Not (m_Esp Is Nothing) Then

            ' usar la alias del espectro
            With Me.DEsp

                ' poner el nombre del Espectro
                Me.Text &= " - " & m_Esp.Path

                ' Aplazar la actualización
                .BeginUpdate()

                ' Asignar las lineas
                .Lineas = m_Esp.Lineas

                ' cargar el fmax
                .Fmax = m_Esp.Fmax

                ' Cargar el nombre
                .Nombre = m_Esp.Nombre

                ' poner el tipo de ventana
                .Fw = m_Esp.KWindow

                ' poner la leyenda de Y
                .LeyendaY = m_Esp.Variable

                ' poner la unidad de Y
                .UnidadY = m_Esp.Unidad

                ' definir el tipo de escala
                If .Fmax < MIN_FREQ_HZ Then
                    ' A spectrum whose Fmax is below 1500 Hz opens in CPM; anything from 1500 up
                    ' opens in Hz. For example, Fmax 1000 Hz gives an axis reaching 60000 CPM. The
                    ' unit is chosen before the axes are fitted, while updates are still deferred.
                    .UnidadF = DEspectro.UndFrec.CPM
                Else
                    .UnidadF = DEspectro.UndFrec.Hertz
                End If

                ' determinar los valores y unidades del eje
                .AjustarEjeY()
                ' Y is fitted first, then F, matching the order used by the Ajustar Escalas
                ' handlers.
                .AjustarEjeF()

                ' Termina de actualizar la pantalla y refresca
                .EndUpdate()
                .Refresh()

            End With

        End If

    End Sub

    ''' <summary>
    ''' Returns the larger Fmax of the spectrum and its reference. The reference counts only when it
    ''' has lines and RefVisible is set. Returns 0 when neither has lines.
    ''' </summary>
    Private Function GetFSupMax() As Single
        ' *************************************************************
        ' Entrega el valor de la máxima frecuencia del
        ' espectro y su referencia
        ' *************************************************************


        If (DEsp.Lineas IsNot Nothing) AndAlso (DEsp.Lineas.Length > 0) Then

            If (DEsp.RefLineas IsNot Nothing) AndAlso (DEsp.RefLineas.Length > 0) AndAlso DEsp.RefVisible Then

                ' Existen espectros de referencia
                Return Math.Max(DEsp.Fmax, DEsp.RefFmax)

            Else

                ' No Existe espectro de referencia
                Return DEsp.Fmax

            End If

        Else

            ' No existe espectro

            If (DEsp.RefLineas IsNot Nothing) AndAlso (DEsp.RefLineas.Length > 0) AndAlso DEsp.RefVisible Then

                ' Existen espectros de referencia
                Return DEsp.RefFmax

            Else

                ' No Existe espectro de referencia
                Return 0

            End If

        End If

    End Function

#Region " Funcione de Selector y Zoom "

    ''' <summary>
    ''' True when the spectrum has lines, or when a visible reference spectrum has lines. The axes,
    ''' zoom and double-click options all depend on this.
    ''' </summary>
    Private Function AutoEscalarEnable() As Boolean
        ' *************************************************************
        ' Determina si se puede ajustar la escala de Y
        ' *************************************************************

        ' Verificar si se puede variar la escala
        If DEsp.Lineas IsNot Nothing AndAlso DEsp.Lineas.Length > 0 Then
            Return True
        ElseIf (DEsp.RefLineas IsNot Nothing) AndAlso (DEsp.RefLineas.Length > 0) And DEsp.RefVisible Then
            Return True
        End If

        ' En cualquier otro caso
        Return False


    End Function

    ''' <summary>
    ''' Zoom is allowed only when the range holds at least Preferencias.EspDivisionesX spectral
    ''' lines. Desde and Hasta are in the same unit as Fmax. With Fmax 1000 and 801 lines, the
    ''' spacing is 1000 / 800 = 1.25, so a span of 10 covers 8 lines. When there are no lines the
    ''' answer is always False.
    ''' </summary>
    Private Function GetZoomEnable(ByVal Desde As Single, ByVal Hasta As Single) As Boolean
        ' *************************************************************
        ' Determinar (por la frecuencia maxima del espectro y el
        ' numero de lineas) si se puede realizar un zoom
        ' *************************************************************


        ' Validar (que hayan lineas)
        If DEsp.Lineas Is Nothing Then Return False

        ' validar que el intervalo tenga un mínimo de divisiones
        If (Hasta - Desde) * (DEsp.Lineas.Length - 1) / DEsp.Fmax < Preferencias.EspDivisionesX Then Return False
        Return True

    End Function

#End Region

#Region " Sub Funciones para cambiar las escalas"

    Private Sub SetEscalaFrec()
        ' ******************************************************************
        ' Cambiar la escala de frecuencia
        ' ******************************************************************
        Dim Form As FormEscalaMaxMin

        ' Crear el formulario
        Form = New FormEscalaMaxMin(DEsp.GetUnidadFrec)

        ' Ver si la escala actual es en Hertz
        If DEsp.UnidadF = DEspectro.UndFrec.Hertz Then

            ' inicializar los valores de las escalas
            Form.Minimum = 0
            ' The upper bound is 0 when there are no lines and no visible reference spectrum.
            Form.Maximum = GetFSupMax()
            Form.EscMaximo = DEsp.FrecSup
            Form.EscMinimo = DEsp.FrecInf

            ' Presentar el formulario
            If Form.ShowDialog() = DialogResult.OK Then

                ' The new limits are written only when the dialog returns OK. Cancelling leaves
                ' the axis unchanged.
                DEsp.FrecSup = Form.EscMaximo
                DEsp.FrecInf = Form.EscMinimo

            End If

        Else

            ' inicializar los valores de las escalas
            Form.Minimum = 0
            ' FrecInf, FrecSup and GetFSupMax are held in Hz, but this dialog works in CPM. Values
            ' are multiplied by 60 going in and divided by 60 coming back. For example, 25 Hz is
            ' shown as 1500 CPM.
            Form.Maximum = 60 * GetFSupMax()
            Form.EscMaximo = 60 * DEsp.FrecSup
            Form.EscMinimo = 60 * DEsp.FrecInf

            ' Presentar el formulario
            If Form.ShowDialog() = DialogResult.OK Then

                DEsp.FrecSup = Form.EscMaximo / 60
                DEsp.FrecInf = Form.EscMinimo / 60

            End If

        End If
        Form.Dispose()

    End Sub

    ''' <summary>
    ''' The linear scale edits only the upper limit. The logarithmic scale edits both limits.
    ''' Nothing changes unless the dialog returns OK.
    ''' </summary>
    Private Sub SetEscalaAmp()
        ' *************************************************************
        ' Cambia la escala de amplitud
        ' *************************************************************

        If DEsp.EscalaAmp = DEspectro.EscAmp.Lineal Then

            ' Editar la escala manual mente
            Using Form As New FormEscala(DEsp.UnidadY) With {.Escala = DEsp.EjeYMax}

                ' Mostrar el control Form
                If Not Form.ShowDialog = DialogResult.OK Then Exit Sub

                ' Aceptar los cambios
                DEsp.EjeYMax = Form.Escala
            End Using

        Else

            ' Editar la escala Manualmente
            Using Form As New FormEscalaDb(DEsp.UnidadY) With {.EscMaximo = DEsp.EjeYLogMax, .EscMinimo = DEsp.EjeYLogMin}

                ' Mostrar el control Form
                If Not Form.ShowDialog = DialogResult.OK Then Exit Sub

                ' Aceptar los cambios
                DEsp.EjeYLogMax = Form.EscMaximo
                DEsp.EjeYLogMin = Form.EscMinimo
            End Using

        End If

    End Sub

#End Region

#End Region

End Class
