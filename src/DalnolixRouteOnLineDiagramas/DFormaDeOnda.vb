' A Windows Forms control that plots a sampled waveform against a symmetric Y axis and an X window
' that can be zoomed and panned. It adds a draggable selection band, two measuring cursors, a
' 50-line periodic cursor and summary tables drawn at the plot's top-right corner. All drawing
' runs through DibujarGrafico, which paints the screen and also renders exports for printing,
' copying and the clipboard metafile; a screen paint also stores the plot bounds, cursor marker
' positions and table rectangles that the mouse handlers and partial-repaint routines read back.
' Mouse input is classified by CheckMousePosition, then offered to the selector, cursor and pan
' handlers in that order, each claiming it by returning True. Property setters repaint through the
' Refresh and Update overloads, which do nothing between BeginUpdate and its matching EndUpdate.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

''' <summary>
''' Coordinates live in three spaces: X and Y data units, control pixels bounded by m_GXmin..m_GXmax
''' and m_GYmin..m_GYmax, and the translated drawing space used inside DibujarGrafico.
''' GetPosicionFromX and GetXFromPosicion convert between the first two.
''' </summary>
Public Class DFormaDeOnda

#Region "New"

    ''' <summary>
    ''' Double buffering, with all painting done in WM_PAINT, lets the many small Invalidate and
    ''' Update passes below repaint narrow strips without the background being erased first.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Llamada requerida por el Diseñador de Windows Forms.
        Call InitializeComponent()
        Me.SetStyle(ControlStyles.DoubleBuffer Or _
                    ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.UserPaint, True)
    End Sub

    Private Declare Function SetClipboardData Lib "user32" (ByVal wFormat As Integer, ByVal hMem As IntPtr) As IntPtr
    Private Declare Function EmptyClipboard Lib "user32" () As Integer
    Private Declare Function CloseClipboard Lib "user32" () As Integer
    Private Declare Function OpenClipboard Lib "user32" (ByVal hwnd As IntPtr) As Integer
#End Region

#Region "Paint del DiagramaDeFdo"
    ''' <summary>
    ''' Blank border in pixels kept on every side of the control. The layout in DibujarGrafico and
    ''' the axis hit zones in CheckMousePosition both subtract it.
    ''' </summary>
    Private m_Margen As Integer = 5
    Property Margen() As Integer
        Get
            Return m_Margen
        End Get
        Set(ByVal Value As Integer)
            m_Margen = Value
        End Set
    End Property

    ''' <summary>
    ''' Where the last mouse press, move or release landed. CheckMousePosition sets it before the
    ''' base handler raises the event, so MouseDown, MouseMove and MouseUp subscribers read the
    ''' current value.
    ''' </summary>
    Private m_MousePosicion As EMousePlace
    ReadOnly Property MousePosicion() As EMousePlace
        Get
            Return m_MousePosicion
        End Get
    End Property

    ''' <summary>
    ''' The four TituloRef properties store nothing themselves. They read and write the Titulo of
    ''' the matching table, which DibujarRecuadro draws in the grey header band and GetRTFString
    ''' puts in the first, merged row.
    ''' </summary>
    <ComponentModel.Localizable(True)> _
    Property TituloRefGeneral() As String
        Get
            Return m_RefNombre.Titulo
        End Get
        Set(ByVal Value As String)
            m_RefNombre.Titulo = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TituloRefSelector() As String
        Get
            Return m_RefSelector.Titulo
        End Get
        Set(ByVal Value As String)
            m_RefSelector.Titulo = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TituloRefCursorPeriodico() As String
        Get
            Return m_RefCurPerd.Titulo
        End Get
        Set(ByVal Value As String)
            m_RefCurPerd.Titulo = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TituloRefCursor() As String
        Get
            Return m_RefCursores.Titulo
        End Get
        Set(ByVal Value As String)
            m_RefCursores.Titulo = Value
        End Set
    End Property

    ''' <summary>
    ''' Units and legends are plain text. UnidadX and UnidadY follow values in the tables. Wrapped
    ''' in brackets by UnidadToString, they also follow LeyendaX and LeyendaY under and beside the
    ''' axes.
    ''' </summary>
    Private m_UnidadX As String
    Private m_UnidadY As String
    Private m_LeyendaX As String
    Private m_LeyendaY As String

    'Eventos:
    Public Event OnEjeYMaxChanged()
    Public Event OnEjeXMaxChanged()
    Public Event OnEjeXMinChanged()
    Public Event OnKUnidadXChanged()

    'Propiedades:
    Property AnchoEjeY() As Integer = -1
    ''' <summary>
    ''' Half the vertical span: the Y axis always runs from -EjeYMax at the bottom to +EjeYMax at
    ''' the top, so samples map with pY = H / (2 * EjeYMax) around a centre line. AnchoEjeY,
    ''' declared just above, is a minimum width in pixels that GetEjeYWidth honours; its default of
    ''' -1 never wins.
    ''' </summary>
    Private m_EjeYMax As Single = 10
    Property EjeYMax() As Single
        Get
            Return m_EjeYMax
        End Get
        Set(ByVal Value As Single)
            ' Equal values are ignored, so the event and the repaint happen only on a real change;
            ' the repaint is skipped while BeginUpdate is in force.
            If m_EjeYMax <> Value Then
                m_EjeYMax = Value
                RaiseEvent OnEjeYMaxChanged()
                Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' EjeXMin and EjeXMax bound the visible X window and behave like EjeYMax. Zoom, pan, the
    ''' cursor and selector clamps and every pixel conversion read them.
    ''' </summary>
    Private m_EjeXMax As Single = 1
    Property EjeXMax() As Single
        Get
            Return m_EjeXMax
        End Get
        Set(ByVal Value As Single)
            If m_EjeXMax <> Value Then
                m_EjeXMax = Value
                RaiseEvent OnEjeXMaxChanged()
                Refresh()
            End If
        End Set
    End Property
    Private m_EjeXMin As Single = 0
    Property EjeXMin() As Single
        Get
            Return m_EjeXMin
        End Get
        Set(ByVal Value As Single)
            If m_EjeXMin <> Value Then
                m_EjeXMin = Value
                RaiseEvent OnEjeXMinChanged()
                Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Factor that ValorEjeXToString applies to every X value and scale before formatting, so axis
    ''' labels and table values can be shown in a unit other than the stored X.
    ''' </summary>
    Private m_KUnidadX As Single
    Property KUnidadX() As Single
        Get
            Return m_KUnidadX
        End Get
        Set(ByVal Value As Single)
            If m_KUnidadX <> Value Then
                m_KUnidadX = Value
                RaiseEvent OnKUnidadXChanged()
                Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Fits the Y axis to the largest absolute sample, rounded up by SetEscala125 to a 1-2-5 step
    ''' with at least 10% headroom. With no samples GetMaximo gives 10, which becomes 11 after the
    ''' margin and so an EjeYMax of 20.
    ''' </summary>
    Sub AjustarEjeY()
        EjeYMax = SetEscala125(GetMaximo(m_Muestras))
    End Sub
    ''' <summary>
    ''' Shows the whole recording: the window becomes 0..Intervalo, the same range that panning is
    ''' clamped to.
    ''' </summary>
    Sub AjustarEjeX()
        EjeXMin = 0
        EjeXMax = m_Intervalo
    End Sub
    ''' <summary>
    ''' Reports whether AjustarEjeY would change EjeYMax, by computing the same fitted scale; False
    ''' when there are no samples.
    ''' </summary>
    Function AjustarEjeYEnable() As Boolean
        If m_Muestras Is Nothing Then Return False
        If m_EjeYMax = SetEscala125(GetMaximo(m_Muestras)) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Reports whether AjustarEjeX would change the window; False with no samples or when
    ''' 0..Intervalo is already shown.
    ''' </summary>
    Function AjustarEjeXEnable() As Boolean
        If m_Muestras Is Nothing Then Return False
        If m_EjeXMin = 0 AndAlso m_EjeXMax = m_Intervalo Then Return False
        Return True
    End Function

    <ComponentModel.Localizable(True)> _
    Property UnidadX() As String
        Get
            Return m_UnidadX
        End Get
        Set(ByVal Value As String)
            m_UnidadX = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property UnidadY() As String
        Get
            Return m_UnidadY
        End Get
        Set(ByVal Value As String)
            m_UnidadY = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property LeyendaX() As String
        Get
            Return m_LeyendaX
        End Get
        Set(ByVal Value As String)
            m_LeyendaX = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property LeyendaY() As String
        Get
            Return m_LeyendaY
        End Get
        Set(ByVal Value As String)
            m_LeyendaY = Value
        End Set
    End Property

#End Region

#Region "Curvas"

    'Grafico de la forma de onda de la medición:
    Private m_Intervalo As Single 'Intervalo de la medición
    ''' <summary>
    ''' X of the first sample; m_Xmax is the X of the last one, and the sample spacing used
    ''' throughout is (Xmax - Xmin) / (n - 1). Intervalo is separate: it bounds panning and
    ''' AjustarEjeX, not where the samples sit.
    ''' </summary>
    Private m_Xmin As Single    'Valor del eje X en la primer muestra
    Private m_Xmax As Single
    ''' <summary>
    ''' The setter keeps the caller's array itself, since arrays are reference types. It raises
    ''' MuestrasChanged but does not repaint; the plot changes on the next Refresh or axis change.
    ''' </summary>
    Private m_Muestras() As Single  'Muestras de la onda
    Event MuestrasChanged()
    Event TriggersChanged()
    Property Intervalo() As Single
        Get
            Return m_Intervalo
        End Get
        Set(ByVal Value As Single)
            m_Intervalo = Value
        End Set
    End Property
    Property Xmin() As Single
        Get
            Return m_Xmin
        End Get
        Set(ByVal Value As Single)
            m_Xmin = Value
        End Set
    End Property
    Property Xmax() As Single
        Get
            Return m_Xmax
        End Get
        Set(ByVal Value As Single)
            m_Xmax = Value
        End Set
    End Property
    Property Muestras() As Single()
        Get
            Return m_Muestras
        End Get
        Set(ByVal Value As Single())
            m_Muestras = Value
            RaiseEvent MuestrasChanged()
        End Set
    End Property
    Private m_ValorPap As Single = 0
    Property ValorPap() As Single
        Get
            Return m_ValorPap
        End Get
        Set(ByVal Value As Single)
            If m_ValorPap <> Value Then
                If Value <= 0 Then
                    m_ValorPap = 0
                End If
                m_ValorPap = Value
                Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sampling frequency. Trigger times are multiplied by it to get sample indices, and
    ''' GetFrecString uses it to turn the periodic spacing into a frequency.
    ''' </summary>
    Private m_Fs As Single  'Frecuencia de muestreo.
    'Triggers:
    Private m_Triggers() As Single
    ''' <summary>
    ''' Triggers are times t for which t * Fs is a sample index counted from the first sample.
    ''' DibujarTriggers marks them only while m_TriggersVisible is set. SetCursorPerd uses them to
    ''' place the periodic cursor.
    ''' </summary>
    Private m_TriggersVisible As Boolean
    Private m_MostrarMaximo As Boolean = False
    Property MostrarMaximo() As Boolean
        Get
            Return m_MostrarMaximo
        End Get
        Set(ByVal Value As Boolean)
            If m_MostrarMaximo <> Value Then
                If Value <= 0 Then
                    m_MostrarMaximo = False
                End If
                m_MostrarMaximo = Value
                Refresh()
            End If
        End Set
    End Property
    Private m_MostrarRms As Boolean = False
    Property MostrarRms() As Boolean
        Get
            Return m_MostrarRms
        End Get
        Set(ByVal Value As Boolean)
            If m_MostrarRms <> Value Then
                If Value <= 0 Then
                    m_MostrarRms = False
                End If
                m_MostrarRms = Value
                Refresh()
            End If
        End Set
    End Property
    Private m_MostrarPap As Boolean = False
    Property MostrarPap() As Boolean
        Get
            Return m_MostrarPap
        End Get
        Set(ByVal Value As Boolean)
            If m_MostrarPap <> Value Then
                If Value <= 0 Then
                    m_MostrarPap = False
                End If
                m_MostrarPap = Value
                Refresh()
            End If
        End Set
    End Property

    Property Fs() As Single
        Get
            Return m_Fs
        End Get
        Set(ByVal Value As Single)
            m_Fs = Value
        End Set
    End Property
    ''' <summary>
    ''' When set, the waveform is drawn 2 px wide in ColorFdoBold instead of 0.2 px in ColorFdo.
    ''' </summary>
    Private m_FdoResaltada As Boolean = False            'Se muestra resaltada.
    Property FdoResaltada() As Boolean
        Get
            Return m_FdoResaltada
        End Get
        Set(ByVal Value As Boolean)
            If Not (Value = m_FdoResaltada) Then
                m_FdoResaltada = Value
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like Muestras, assigning Triggers raises its event without repainting.
    ''' </summary>
    Property Triggers() As Single()
        Get
            Return m_Triggers
        End Get
        Set(ByVal Value As Single())
            m_Triggers = Value
            RaiseEvent TriggersChanged()
        End Set
    End Property
    Property TriggersVisible() As Boolean
        Get
            Return m_TriggersVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not (Value = m_TriggersVisible) Then
                m_TriggersVisible = Value
                Refresh()
            End If
        End Set
    End Property

#End Region

#Region "Zoom de ejes"

    ''' <summary>
    ''' The name lives in the single cell of the name table. SetTablas shows that table only while
    ''' the text is non-empty.
    ''' </summary>
    <ComponentModel.Localizable(True)> _
    Property Nombre() As String
        Get
            Return m_RefNombre.Texto(0, 0)
        End Get
        Set(ByVal Value As String)
            m_RefNombre.Texto(0, 0) = Value
        End Set
    End Property
    ''' <summary>
    ''' Spacing between samples in X units: 1001 samples spanning 0..1 give 0.001.
    ''' </summary>
    Function GetDeltaX() As Single
        Return (m_Xmax - m_Xmin) / (m_Muestras.Length - 1)
    End Function
    <ComponentModel.Localizable(True)> _
    Property WheelZoomEnabled() As Boolean = False
    'Zoom de Ejes:
    Sub ZoomMas()
        ' Zooming in means a smaller EjeYMax: GetPreviousEscala returns the next lower 1-2-5 step,
        ' so 10 becomes 5 and 0.5 becomes 0.2. At the bottom of the table (0.000001) the value
        ' stops changing and nothing is redrawn.
        Dim SigEsc As Single = GetPreviousEscala(EjeYMax)
        If EjeYMax <> SigEsc Then
            EjeYMax = SigEsc
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' The reverse: GetNextEscala gives the next higher step, and at 1,000,000 the value stays put.
    ''' </summary>
    Sub ZoomMenos()
        Dim SigEsc As Single = GetNextEscala(EjeYMax)
        If EjeYMax <> SigEsc Then
            EjeYMax = SigEsc
            Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Scans the 37 steps from 0.000001 to 1,000,000 upward and returns the first one strictly
    ''' above ValorActual, so 3 goes to 5. When none is larger, the last step is returned.
    ''' </summary>
    Private Function GetNextEscala(ByVal ValorActual As Single) As Single
        Dim Nuevo As Single
        For ind As Integer = -18 To 18 'De 0.000001 a 1'000.000
            Nuevo = GetEscala(ind)
            If Nuevo > ValorActual Then
                Return Nuevo
            End If
        Next
        Return Nuevo
    End Function
    ''' <summary>
    ''' Same scan downward, returning the first step strictly below ValorActual, so 3 gives 2. When
    ''' none is lower, the smallest step is returned.
    ''' </summary>
    Private Function GetPreviousEscala(ByVal ValorActual As Single) As Single
        Dim Nuevo As Single
        For ind As Integer = 18 To -18 Step -1 'De 1'000.000 A 0.000001
            Nuevo = GetEscala(ind)
            If Nuevo < ValorActual Then
                Return Nuevo
            End If
        Next
        Return Nuevo
    End Function
    ''' <summary>
    ''' Maps an index to the 1-2-5 series, with every three indices forming one decade. Int floors,
    ''' so negative indices still land in the right decade, and VB's Mod keeps the sign of the
    ''' dividend, which is why negative remainders have their own cases.
    ''' </summary>
    Private Function GetEscala(ByVal Index As Integer) As Single
        ' Index 4 gives Potencia = Int(1.33) = 1 and 4 Mod 3 = 1, hence 2 * 10 = 20. Index -1
        ' gives Int(-0.33) = -1 and -1 Mod 3 = -1, hence 5 * 0.1 = 0.5.
        Dim Potencia As Integer = Int(Index / 3) '18/3=6   -18/3=-6
        Select Case Index Mod 3  '18 Mod 3 =0   -18 Mod 3=0
            Case 0
                Return CSng(Math.Pow(10, Potencia))     'Esc=   1'000.000 0.000001
            Case 1
                Return CSng(2 * Math.Pow(10, Potencia)) '           2'000.000 0.000002
            Case 2
                Return CSng(5 * Math.Pow(10, Potencia)) '           5'000.000 0.000005
            ' 5 - 6 is the constant -1 and 4 - 6 is -2, the remainders of negative indices. Index
            ' -2 gives Int(-0.67) = -1 and 2 * 0.1 = 0.2, so the steps run 0.1, 0.2, 0.5, 1, 2, 5
            ' across index 0.
            Case 5 - 6
                Return CSng(5 * Math.Pow(10, Potencia))
            Case 4 - 6
                Return CSng(2 * Math.Pow(10, Potencia))
            Case Else
                Return CSng(Math.Pow(10, Potencia))
        End Select
    End Function

#End Region

#Region "Referencias del DiagramaDeFdo"
    'Referencias del DiagramaDeFdo:
    Private m_TxtMaximo As String
    Private m_TxtRmsTotal As String
    Private m_TxtPapTotal As String
    Private m_TxtRms As String
    Private m_TxtDesde As String
    Private m_TxtHasta As String
    Private m_TxtValor As String
    Private m_TxtPpal As String
    Private m_TxtSec As String
    Private m_TxtDif As String
    Private m_TxtDelta As String
    Private m_TxtFrec As String

    ''' <summary>
    ''' The Txt properties hold the captions used in the tables and in the statistics line under the
    ''' X axis. They are Nothing until set.
    ''' </summary>
    <ComponentModel.Localizable(True)> _
    Property TxtMaximo() As String
        Get
            Return m_TxtMaximo
        End Get
        Set(ByVal Value As String)
            m_TxtMaximo = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtRmsTotal() As String
        Get
            Return m_TxtRmsTotal
        End Get
        Set(ByVal Value As String)
            m_TxtRmsTotal = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtPapTotal() As String
        Get
            Return m_TxtPapTotal
        End Get
        Set(ByVal Value As String)
            m_TxtPapTotal = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtRms() As String
        Get
            Return m_TxtRms
        End Get
        Set(ByVal Value As String)
            m_TxtRms = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtDesde() As String
        Get
            Return m_TxtDesde
        End Get
        Set(ByVal Value As String)
            m_TxtDesde = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtHasta() As String
        Get
            Return m_TxtHasta
        End Get
        Set(ByVal Value As String)
            m_TxtHasta = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtValor() As String
        Get
            Return m_TxtValor
        End Get
        Set(ByVal Value As String)
            m_TxtValor = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtPpal() As String
        Get
            Return m_TxtPpal
        End Get
        Set(ByVal Value As String)
            m_TxtPpal = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtSec() As String
        Get
            Return m_TxtSec
        End Get
        Set(ByVal Value As String)
            m_TxtSec = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtDif() As String
        Get
            Return m_TxtDif
        End Get
        Set(ByVal Value As String)
            m_TxtDif = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtDelta() As String
        Get
            Return m_TxtDelta
        End Get
        Set(ByVal Value As String)
            m_TxtDelta = Value
        End Set
    End Property
    <ComponentModel.Localizable(True)> _
    Property TxtFrec() As String
        Get
            Return m_TxtFrec
        End Get
        Set(ByVal Value As String)
            m_TxtFrec = Value
        End Set
    End Property


    'Referecias del grafico
    Private m_GXmin As Single
    ''' <summary>
    ''' Pixel bounds of the plot area inside the control, written by each on-screen paint in
    ''' DibujarGrafico. Every hit test and every X/pixel conversion depends on them, and they are
    ''' all 0 before the first paint.
    ''' </summary>
    Private m_GXmax As Single
    Private m_GYmin As Single
    Private m_GYmax As Single

    ''' <summary>
    ''' Decimation threshold for DibujarFdo. Up to twice this many visible points are drawn as a
    ''' polyline; more are reduced to about this many min/max groups.
    ''' </summary>
    Private Const CANT_PUNTOS As Integer = 2400 'La cantidad de puntoas por el ancho del DiagramaDeFdo.

    'Evento que se lanza para conocer el width de la referencia de las escalas del eje Y:
    Event OnGetEscalasWidth(ByVal sender As Object, ByVal g As System.Drawing.Graphics, ByRef Left As Integer, ByRef Right As Integer)

    'Rectangualos de las referencias:
    Private m_RefNombre As Tabla = New Tabla(1, 1)
    ''' <summary>
    ''' Each Tabla is a fixed grid of rows by columns. The name table is 1x1. The cursor table is
    ''' 4x3: a header row, then rows for the principal cursor, the secondary cursor and their
    ''' difference. The periodic-cursor table is 2x2 and the selector table 3x2. In each, column 0
    ''' holds labels and the later columns hold values.
    ''' </summary>
    Private m_RefCursores As Tabla = New Tabla(4, 3)
    Private m_RefCurPerd As Tabla = New Tabla(2, 2)
    Private m_RefSelector As Tabla = New Tabla(3, 2)

#End Region

#Region "Selector"

    'Selector:
    Private m_SelectorVisible As Boolean
    ''' <summary>
    ''' Showing the selector places it over the first X division of the current window, from EjeXMin
    ''' to EjeXMin plus one division width; hiding keeps the last edges. In both cases the band
    ''' between the edges is repainted and both events fire.
    ''' </summary>
    Property SelectorVisible() As Boolean
        Get
            Return m_SelectorVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not (Value = m_SelectorVisible) Then
                m_SelectorVisible = Value
                If m_SelectorVisible Then
                    m_SelectorX1 = m_EjeXMin
                    m_SelectorX2 = m_EjeXMin + (m_EjeXMax - m_EjeXMin) / Preferencias.FdoDivisionesX
                End If
                ActualizarRegion(GetPosicionFromX(m_SelectorX1), GetPosicionFromX(m_SelectorX2))
                RaiseEvent OnSelectorVisibleChanged()
                RaiseEvent OnSelectorMoved(m_SelectorX1, m_SelectorX2)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Selector edges in X units, kept with X1 &lt; X2 and inside the window by SetSelector and the
    ''' single-edge setters.
    ''' </summary>
    Private m_SelectorX1 As Single
    Private m_SelectorX2 As Single
    Private m_SelectorStatus As ESelectorEstados
    ''' <summary>
    ''' Offsets from the grab point to each edge, captured when a press starts a Moviendo drag so
    ''' the band keeps its width while dragged; MD1 is positive and MD2 negative.
    ''' </summary>
    Private m_SelectorMD1 As Single
    Private m_SelectorMD2 As Single

    Event OnSelectorVisibleChanged()
    Event OnSelectorMoved(ByVal Desde As Single, ByVal Hasta As Single)

    ReadOnly Property SelectorX1() As Single
        Get
            Return m_SelectorX1
        End Get
    End Property

    ReadOnly Property SelectorX2() As Single
        Get
            Return m_SelectorX2
        End Get
    End Property

    'Se fija el valor del selector:
    Sub SetSelector(ByVal X1 As Single, ByVal X2 As Single)
        ' Only an increasing pair is accepted; a reversed or equal pair is ignored. A band
        ' sticking out on the left is slid right, keeping its width, and one sticking out on the
        ' right is slid left; a band wider than the window is clamped on both sides. With window
        ' 0..10, (-2, 3) becomes (0, 5) and (8, 13) becomes (5, 10).
        If X1 < X2 Then
            If X1 < m_EjeXMin Then
                X2 = m_EjeXMin + (X2 - X1)
                X1 = m_EjeXMin
                If X2 > m_EjeXMax Then X2 = m_EjeXMax
            End If
            If X2 > m_EjeXMax Then
                X1 = m_EjeXMax - (X2 - X1)
                X2 = m_EjeXMax
                If X1 < m_EjeXMin Then X1 = m_EjeXMin
            End If
            If (m_SelectorX1 <> X1) Or (m_SelectorX2 <> X2) Then
                ' When the selector is visible, the old and new pixel spans of both edges are
                ' repainted as one region and OnSelectorMoved fires. A hidden selector just stores
                ' the edges without events.
                If m_SelectorVisible Then
                    Dim ActualX1Pos As Integer = GetPosicionFromX(m_SelectorX1)
                    Dim ActualX2Pos As Integer = GetPosicionFromX(m_SelectorX2)
                    m_SelectorX1 = X1
                    m_SelectorX2 = X2
                    Dim NuevoX1Pos As Integer = GetPosicionFromX(m_SelectorX1)
                    Dim NuevoX2Pos As Integer = GetPosicionFromX(m_SelectorX2)
                    ActualizarRegion(ActualX1Pos, NuevoX1Pos, ActualX2Pos, NuevoX2Pos)
                    RaiseEvent OnSelectorMoved(m_SelectorX1, m_SelectorX2)
                Else
                    m_SelectorX1 = X1
                    m_SelectorX2 = X2
                End If
            End If
        End If
    End Sub

    'Se fija el valor X1 del selector:
    Private Sub SetSelectorX1(ByVal Value As Single)
        ' Dragging the left edge keeps it at least 5 pixels left of the right edge and never
        ' before EjeXMin. The gap is measured in pixels, so the minimum width in X units shrinks
        ' as the window is zoomed in.
        Dim X1Pos As Integer = GetPosicionFromX(Value)
        Dim X2Pos As Integer = GetPosicionFromX(m_SelectorX2)
        If (X2Pos - X1Pos) < 5 Then
            Value = GetXFromPosicion(X2Pos - 5)
        End If
        ' The window clamp runs after the gap rule, so near the start of the window the edge stays
        ' at EjeXMin even when that is closer than 5 pixels to the right edge.
        If Value < m_EjeXMin Then
            Value = m_EjeXMin
        End If
        If m_SelectorX1 <> Value Then
            Dim ActualPos As Integer = GetPosicionFromX(m_SelectorX1)
            m_SelectorX1 = Value
            Dim NuevoX1Pos As Integer = GetPosicionFromX(m_SelectorX1)
            ActualizarRegion(ActualPos, NuevoX1Pos)
            RaiseEvent OnSelectorMoved(m_SelectorX1, m_SelectorX2)
        End If
    End Sub

    'Se fija el valor X2 del selector:
    Private Sub SetSelectorX2(ByVal Value As Single)
        ' Mirror of SetSelectorX1 for the right edge: at least 5 pixels past the left edge and
        ' never beyond EjeXMax.
        Dim X1Pos As Integer = GetPosicionFromX(m_SelectorX1)
        Dim X2Pos As Integer = GetPosicionFromX(Value)
        If X2Pos - X1Pos < 5 Then
            Value = GetXFromPosicion(X1Pos + 5)
        End If
        If Value > m_EjeXMax Then
            Value = m_EjeXMax
        End If
        If m_SelectorX2 <> Value Then
            Dim ActualPos As Integer = GetPosicionFromX(m_SelectorX2)
            m_SelectorX2 = Value
            Dim NuevoX2Pos As Integer = GetPosicionFromX(m_SelectorX2)
            ActualizarRegion(ActualPos, NuevoX2Pos)
            RaiseEvent OnSelectorMoved(m_SelectorX1, m_SelectorX2)
        End If
    End Sub

    ''' <summary>
    ''' Starts a selector drag when the press is inside the plot and no selector drag is running. A
    ''' press within 3 pixels of an edge grabs that edge; X1 is tested first, so when both edges are
    ''' that close the left one wins. A press strictly between the edges grabs the whole band.
    ''' Returning True stops OnMouseDown from offering the press to the cursors or to panning.
    ''' </summary>
    Private Function SelectorMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_SelectorVisible = False Then Return False
        If m_SelectorStatus <> ESelectorEstados.Nada Then Return False
        If e.X < m_GXmin Or e.X > m_GXmax Or e.Y < m_GYmin Or e.Y > m_GYmax Then Return False
        Dim PosX1 As Integer = GetPosicionFromX(m_SelectorX1)
        Dim PosX2 As Integer = GetPosicionFromX(m_SelectorX2)
        If Math.Abs(e.X - PosX1) < 3 Then
            m_SelectorStatus = ESelectorEstados.ModificandoFecha1
            Return True
        ElseIf Math.Abs(e.X - PosX2) < 3 Then
            m_SelectorStatus = ESelectorEstados.ModificandoFecha2
            Return True
        ElseIf e.X > PosX1 And e.X < PosX2 Then
            Dim MousePos As Single = GetXFromPosicion(e.X)
            m_SelectorMD1 = MousePos - m_SelectorX1
            m_SelectorMD2 = MousePos - m_SelectorX2
            m_SelectorStatus = ESelectorEstados.Moviendo
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Called on every mouse move and active for the whole drag, even outside the plot. It returns
    ''' True until the release, so OnMouseMove skips all other handling meanwhile.
    ''' </summary>
    Private Function SelectorMouse(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_SelectorVisible = False Then Return False
        If m_SelectorStatus = ESelectorEstados.Nada Then Return False
        If m_SelectorStatus = ESelectorEstados.ModificandoFecha1 Then
            Me.SetSelectorX1(GetXFromPosicion(e.X))
        ElseIf m_SelectorStatus = ESelectorEstados.ModificandoFecha2 Then
            Me.SetSelectorX2(GetXFromPosicion(e.X))
        ElseIf m_SelectorStatus = ESelectorEstados.Moviendo Then
            ' The grab offsets are kept: with edges 2 and 4 grabbed at 3 (MD1 = 1, MD2 = -1), a
            ' mouse at 5 asks SetSelector for 4..6, which slides the band back inside the window
            ' if it sticks out.
            Dim MousePos As Single = GetXFromPosicion(e.X)
            SetSelector(MousePos - m_SelectorMD1, MousePos - m_SelectorMD2)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Hover feedback only, with no drag running: a split pointer near an edge and a move pointer
    ''' inside the band, using the same 3-pixel tolerance as SelectorMouseDown.
    ''' </summary>
    Private Function SelectorMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_SelectorVisible = False Then Return False
        If m_SelectorStatus <> ESelectorEstados.Nada Then Return False
        If e.X < m_GXmin Or e.X > m_GXmax Or e.Y < m_GYmin Or e.Y > m_GYmax Then Return False
        Dim PosX1 As Integer = GetPosicionFromX(m_SelectorX1)
        Dim PosX2 As Integer = GetPosicionFromX(m_SelectorX2)
        If Math.Abs(e.X - PosX1) < 3 Then
            Me.Cursor = Cursors.VSplit
            Return True
        ElseIf Math.Abs(e.X - PosX2) < 3 Then
            Me.Cursor = Cursors.VSplit
            Return True
        ElseIf e.X > PosX1 And e.X < PosX2 Then
            Me.Cursor = Cursors.SizeAll
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Any release ends a selector drag, whichever button and wherever it happens.
    ''' </summary>
    Private Sub SelectorMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_SelectorStatus = ESelectorEstados.Nada
    End Sub

    ''' <summary>
    ''' Selector drag state: Nada is idle, Moviendo drags the whole band, and each Modificando value
    ''' drags one edge.
    ''' </summary>
    Private Enum ESelectorEstados
        Nada
        Moviendo
        ModificandoFecha1
        ModificandoFecha2
    End Enum

#End Region

#Region "Desplazar DiagramaDeFdo"

    'Desplazamiento del DiagramaDeFdo:
    Private m_DesplazarX As Single 'Punto en que se hizo click.
    ''' <summary>
    ''' Pan state captured at the press: the X window at that moment, with m_DesplazarX just above
    ''' holding the clicked position in X units.
    ''' </summary>
    Private m_DesplazarXmin As Single 'Parametros de Expansión
    Private m_DesplazarXmax As Single 'Parametros de Expansión
    ''' <summary>
    ''' Used as a flag: -1 while panning and 0 otherwise.
    ''' </summary>
    Private m_DesplazarMoviendo As Single  'Indica si se está moviendo el gráfico.

    ''' <summary>
    ''' Pans while the left button is held. The mouse pixel is clamped to the plot and converted
    ''' with the window captured at the press, not the current one, so the offset does not drift as
    ''' the window moves. The window shifts by that position minus the grab point, keeps its width,
    ''' and is clamped to 0..Intervalo.
    ''' </summary>
    Private Function DesplazarMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False
        If m_DesplazarMoviendo = 0 Then Return False
        Dim NewX As Single
        ' Example: a window of 2..4 over a 100-pixel plot starting at pixel 50, grabbed at pixel
        ' 100 (X = 3). At pixel 150 the mouse maps to 2 + 100 * 2 / 100 = 4, so NewX = 1 and the
        ' window becomes 1..3; the content follows the mouse to the right.
        NewX = m_DesplazarXmin + (Math.Max(Math.Min(e.X, m_GXmax), m_GXmin) - m_GXmin) * (m_DesplazarXmax - m_DesplazarXmin) / (m_GXmax - m_GXmin) - m_DesplazarX
        Dim NewEjeXMin As Single = m_DesplazarXmin - NewX
        Dim NewEjeXMax As Single = m_DesplazarXmax - NewX
        ' Past the start of the recording the window is pinned to 0..width; past Intervalo it is
        ' pinned to Intervalo - width..Intervalo.
        If NewEjeXMin < 0 Then
            NewEjeXMax = m_DesplazarXmax - m_DesplazarXmin
            NewEjeXMin = 0
        End If
        Dim Intervalo As Single = m_Intervalo
        If NewEjeXMax > Intervalo Then
            NewEjeXMin = Intervalo - (m_DesplazarXmax - m_DesplazarXmin)
            NewEjeXMax = Intervalo
        End If
        ' Each axis setter would repaint on its own. BeginUpdate holds those repaints, so the new
        ' window is drawn once, by the Refresh after EndUpdate.
        BeginUpdate()
        EjeXMin = NewEjeXMin
        EjeXMax = NewEjeXMax
        EndUpdate()
        Refresh()
        Return True
    End Function
    ''' <summary>
    ''' Panning starts only with the left button inside the plot, at least two samples, and a window
    ''' narrower than 0..Intervalo. When the whole recording is already shown, the press is not
    ''' claimed.
    ''' </summary>
    Private Function DesplazarMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False
        If e.X < m_GXmin Or e.X > m_GXmax Or e.Y < m_GYmin Or e.Y > m_GYmax Then Return False
        If m_Muestras Is Nothing Then Return False
        If m_Muestras.Length < 2 Then Return False
        If m_EjeXMin > 0 OrElse m_EjeXMax < m_Intervalo Then
            Me.Cursor = Cursors.NoMoveHoriz
            m_DesplazarX = GetXFromPosicion(e.X)
            m_DesplazarXmax = m_EjeXMax
            m_DesplazarXmin = m_EjeXMin
            m_DesplazarMoviendo = -1
            Return True
        End If
        Return False
    End Function
    Private Sub DesplazarMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_DesplazarMoviendo = 0
    End Sub

#End Region

#Region "Cursores"

    'Cursor principal:
    Private m_CursorPpalX As Single = -1
    Event OnCursorPpalPositionChanged(ByVal Value As Single)
    Private m_CursorPpalMoviendo As Boolean

    Event OnCursorPpalVisibleChanged()

    ''' <summary>
    ''' Showing the cursor recentres it when it sits at or beyond a window edge. Its initial -1
    ''' always qualifies when the window starts at or after 0. Showing also makes it the active
    ''' cursor for keys and empty-area clicks. Showing or hiding cancels its drag, raises both
    ''' events and repaints the strip at its position together with the tables.
    ''' </summary>
    Property CursorPpalVisible() As Boolean
        Get
            Return m_CursorPpalVisible
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_CursorPpalVisible Then
                m_CursorPpalVisible = Value
                If m_CursorPpalVisible Then
                    If m_CursorPpalX <= m_EjeXMin OrElse _
                       m_CursorPpalX >= m_EjeXMax Then _
                        m_CursorPpalX = (m_EjeXMin + m_EjeXMax) / 2
                    Me.CursorActivo = TipoDeCursor.Principal
                End If
                m_CursorPpalMoviendo = False
                RaiseEvent OnCursorPpalVisibleChanged()
                RaiseEvent OnCursorPpalPositionChanged(m_CursorPpalX)
                'Actualizar graficos:
                ActualizarRegion(GetPosicionFromX(m_CursorPpalX))
            End If
        End Set
    End Property

    Private m_CursorPpalVisible As Boolean
    ''' <summary>
    ''' The value is clamped to the X window before it is compared. A change repaints the old and
    ''' new strips, makes this the active cursor and raises the event.
    ''' </summary>
    Property CursorPpalX() As Single
        Get
            Return m_CursorPpalX
        End Get
        Set(ByVal Value As Single)
            If Value < m_EjeXMin Then Value = m_EjeXMin
            If Value > m_EjeXMax Then Value = m_EjeXMax
            If Value <> m_CursorPpalX Then
                ' The old pixel is read before the field changes, because ActualizarRegiones
                ' repaints both the strip being left and the one being entered.
                Dim Pos As Integer = GetPosicionFromX(m_CursorPpalX)
                m_CursorPpalX = Value
                Dim Pos2 As Integer = GetPosicionFromX(m_CursorPpalX)
                ActualizarRegiones(Pos, Pos2)
                Me.CursorActivo = TipoDeCursor.Principal
                RaiseEvent OnCursorPpalPositionChanged(m_CursorPpalX)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sample value under the cursor and the control-pixel position of its X marker, written by
    ''' DibujarFdo during on-screen paints. SetTablas shows the value, and the Actualizar routines
    ''' invalidate a 10-pixel box around the marker.
    ''' </summary>
    Private m_CursorPpalValor As Single
    Private m_CursorPpalPosX As Integer
    Private m_CursorPpalPosY As Integer
    'Cursor secundario:
    Private m_CursorSecdX As Single = -1
    Event OnCursorSecdPositionChanged(ByVal Value As Single)
    Private m_CursorSecdMoviendo As Boolean

    Event OnCursorSecdVisibleChanged()

    ''' <summary>
    ''' Same rules as CursorPpalVisible, except that the strip is repainted before the events are
    ''' raised.
    ''' </summary>
    Property CursorSecdVisible() As Boolean
        Get
            Return m_CursorSecdVisible
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_CursorSecdVisible Then
                m_CursorSecdVisible = Value
                If m_CursorSecdVisible Then
                    If m_CursorSecdX <= m_EjeXMin OrElse _
                       m_CursorSecdX >= m_EjeXMax Then _
                        m_CursorSecdX = (m_EjeXMin + m_EjeXMax) / 2
                    Me.CursorActivo = TipoDeCursor.Secundario
                End If
                m_CursorSecdMoviendo = False
                'Actualizar graficos:
                ActualizarRegion(GetPosicionFromX(m_CursorSecdX))
                RaiseEvent OnCursorSecdVisibleChanged()
                RaiseEvent OnCursorSecdPositionChanged(m_CursorSecdX)
            End If
        End Set
    End Property
    Private m_CursorSecdVisible As Boolean
    ''' <summary>
    ''' Same clamping, repaint and activation as CursorPpalX, for the secondary cursor.
    ''' </summary>
    Property CursorSecdX() As Single
        Get
            Return m_CursorSecdX
        End Get
        Set(ByVal Value As Single)
            If Value < m_EjeXMin Then Value = m_EjeXMin
            If Value > m_EjeXMax Then Value = m_EjeXMax
            If Value <> m_CursorSecdX Then
                Dim Pos As Integer = GetPosicionFromX(m_CursorSecdX)
                m_CursorSecdX = Value
                Dim Pos2 As Integer = GetPosicionFromX(m_CursorSecdX)
                ActualizarRegiones(Pos, Pos2)
                Me.CursorActivo = TipoDeCursor.Secundario
                RaiseEvent OnCursorSecdPositionChanged(m_CursorSecdX)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Counterparts of the principal cursor's sample value and marker position.
    ''' </summary>
    Private m_CursorSecdValor As Single
    Private m_CursorSecdPosX As Integer
    Private m_CursorSecdPosY As Integer

    'Cursor x ciclo periodico:
    Private Const CURSOR_MAX_PERD As Integer = 50
    Private m_CursorPerdX As Single
    Private m_CursorPerdDelta As Single
    Private m_CursorPerdXMoviendo As Boolean
    Private m_CursorPerdDeltaMoviendo As Boolean
    Private m_CursorPerdDeltaIndice As Integer = 1
    Event OnCursorPerdChanged(ByVal X As Single, ByVal Delta As Single)
    Event OnCursorPerdVisibleChanged()
    ''' <summary>
    ''' Showing first tries SetCursorPerd, which spaces the lines from the triggers in view. If that
    ''' fails and the cursor lies outside the first division, it goes to the middle of the first
    ''' division with a spacing of one division. A cursor already inside that division keeps its old
    ''' spacing. The periodic cursor then becomes active and any drag is cancelled.
    ''' </summary>
    Property CursorPerdVisible() As Boolean
        Get
            Return m_CursorPerdVisible
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_CursorPerdVisible Then
                m_CursorPerdVisible = Value
                If m_CursorPerdVisible = True Then
                    If SetCursorPerd() = False Then
                        If m_CursorPerdX <= m_EjeXMin OrElse _
                           m_CursorPerdX >= m_EjeXMin + (m_EjeXMax - m_EjeXMin) / Preferencias.FdoDivisionesX Then
                            m_CursorPerdX = m_EjeXMin + (m_EjeXMax - m_EjeXMin) / Preferencias.FdoDivisionesX / 2
                            m_CursorPerdDelta = (m_EjeXMax - m_EjeXMin) / Preferencias.FdoDivisionesX
                        End If
                    End If
                    Me.CursorActivo = TipoDeCursor.PeriodoX
                End If
                m_CursorPerdXMoviendo = False
                m_CursorPerdDeltaMoviendo = False
                'Actualizar graficos:
                ActualizarCursorPerd()
                RaiseEvent OnCursorPerdVisibleChanged()
                RaiseEvent OnCursorPerdChanged(m_CursorPerdX, m_CursorPerdDelta)
            End If
        End Set
    End Property
    Private m_CursorPerdVisible As Boolean
    Property CursorPerdX() As Single
        Get
            Return m_CursorPerdX
        End Get
        Set(ByVal Value As Single)
            If Value < m_EjeXMin Then Value = m_EjeXMin
            If Value > m_EjeXMax Then Value = m_EjeXMax
            If Value <> m_CursorPerdX Then
                m_CursorPerdX = Value
                'Actualizar grafico:
                ActualizarCursorPerd()
                Me.CursorActivo = TipoDeCursor.PeriodoX
                RaiseEvent OnCursorPerdChanged(m_CursorPerdX, m_CursorPerdDelta)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Sets the spacing, with a floor of one fiftieth of the window so the 50 lines always reach
    ''' across it: with a window of 0..10, 0.1 becomes 0.2. A negative value is also below the floor
    ''' and is raised to it.
    ''' </summary>
    Property CursorPerdDelta() As Single
        Get
            Return m_CursorPerdDelta
        End Get
        Set(ByVal Value As Single)
            If CURSOR_MAX_PERD * Value < m_EjeXMax - m_EjeXMin Then
                Value = (m_EjeXMax - m_EjeXMin) / CURSOR_MAX_PERD
            End If
            If Value <> m_CursorPerdDelta Then
                m_CursorPerdDelta = Value
                'Actualizar grafico:
                ActualizarCursorPerd()
                Me.CursorActivo = TipoDeCursor.PeriodoDelta
                RaiseEvent OnCursorPerdChanged(m_CursorPerdX, m_CursorPerdDelta)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Per-line pixel positions saved by on-screen paints: m_CursorPerdPosX holds each line's X
    ''' from DibujarCursores, and the Posc pair holds the marker on the waveform from DibujarFdo.
    ''' ActualizarCursorPerd invalidates around them.
    ''' </summary>
    Private m_CursorPerdPosX(CURSOR_MAX_PERD - 1) As Integer
    Private m_CursorPerdPoscX(CURSOR_MAX_PERD - 1) As Integer
    Private m_CursorPerdPoscY(CURSOR_MAX_PERD - 1) As Integer

#Region "Eventos del Mouse de los cursores"

    'Eventos del Mouse:

    '1) CheckMousePosition -> Indica donde se hizo click el mouse:
    'EjeY
    'EjeX
    'Grafico
    'Referencia
    'None
    Private Sub CheckMousePosition(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' While any drag is running, the place is forced to Grafico, so the drag continues when
        ' the mouse leaves the plot.
        If (m_SelectorStatus <> ESelectorEstados.Nada) Or _
           m_CursorPpalMoviendo Or m_CursorSecdMoviendo Or _
           m_CursorPerdXMoviendo Or m_CursorPerdDeltaMoviendo Then
            m_MousePosicion = EMousePlace.Grafico
            Exit Sub
        End If
        ' Zones are tested in order: left of the plot is the Y axis, below it the X axis, then the
        ' tables, which are checked before the plot because they are drawn over its top-right
        ' corner. Everything else, margins included, is None.
        If e.X < m_GXmin AndAlso e.X >= 0 And e.Y >= m_Margen And e.Y <= Me.Height - m_Margen Then
            m_MousePosicion = EMousePlace.EjeY
        ElseIf e.X >= m_GXmin AndAlso e.X <= m_GXmax And e.Y > m_GYmax And e.Y <= Me.Height - m_Margen Then
            m_MousePosicion = EMousePlace.EjeX
        ElseIf m_RefNombre.RecInside(e.X, e.Y) OrElse _
                m_RefSelector.RecInside(e.X, e.Y) OrElse _
                m_RefCursores.RecInside(e.X, e.Y) OrElse _
                m_RefCurPerd.RecInside(e.X, e.Y) Then
            m_MousePosicion = EMousePlace.Referencia
        ElseIf e.X >= m_GXmin AndAlso e.X <= m_GXmax And e.Y >= m_GYmin And e.Y <= m_GYmax Then
            m_MousePosicion = EMousePlace.Grafico
        Else
            m_MousePosicion = EMousePlace.None
        End If
    End Sub

    ''' <summary>
    ''' Only left-button double clicks inside the plot reach the base method, so the
    ''' MouseDoubleClick event is raised only for those.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        If e.X < m_GXmin Or e.X > m_GXmax Or e.Y < m_GYmin Or e.Y > m_GYmax Then Exit Sub
        MyBase.OnMouseDoubleClick(e)
    End Sub
    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
    End Sub
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub
    ''' <summary>
    ''' A press in the plot takes focus, so arrow keys reach ProcessCmdKey. It is then offered to
    ''' the selector, the cursors and panning, in that order. The first handler to accept ends the
    ''' handling, and the MouseDown event is not raised for that press.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckMousePosition(e)
        If m_MousePosicion = EMousePlace.Grafico Then
            Me.Focus()
            If SelectorMouseDown(e) OrElse CursorMouseDown(e) OrElse DesplazarMouseDown(e) Then Exit Sub
        End If
        ' A press nobody claimed restores the default pointer before the base raises MouseDown.
        If Me.Cursor IsNot Cursors.Default Then Me.Cursor = Cursors.Default
        MyBase.OnMouseDown(e)
    End Sub
    ''' <summary>
    ''' Running drags come first and are continued wherever the mouse is. Only afterwards, and only
    ''' inside the plot, do the hover checks pick a pointer shape. The MouseMove event is raised
    ''' only when nothing claimed the move.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckMousePosition(e)
        If SelectorMouse(e) OrElse CursorMove(e) OrElse DesplazarMove(e) Then Exit Sub
        If m_MousePosicion = EMousePlace.Grafico Then
            If SelectorMouseMove(e) OrElse CursorMouseMove(e) Then Exit Sub
        End If
        If Me.Cursor IsNot Cursors.Default Then Me.Cursor = Cursors.Default
        MyBase.OnMouseMove(e)
    End Sub
    ''' <summary>
    ''' A release ends every kind of drag at once, then the MouseUp event is raised.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckMousePosition(e)
        SelectorMouseUp(e)
        CursorMouseUp(e)
        DesplazarMouseUp(e)
        MyBase.OnMouseUp(e)
    End Sub
    ''' <summary>
    ''' Keys are checked here, ahead of normal dialog-key processing, so arrows and the zoom keys
    ''' reach CursorKey instead of moving focus.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If CursorKey(keyData) Then Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

#End Region

#Region "Movimiento de los cursores"

    ''' <summary>
    ''' Continues whichever drag CursorMouseDown started, testing in the same priority order. Each
    ''' press sets at most one moving flag, and only a release clears them.
    ''' </summary>
    Private Function CursorMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False
        If m_CursorPpalVisible And m_CursorPpalMoviendo Then
            Me.CursorPpalX = GetXFromPosicion(e.X)
            Return True
        ElseIf m_CursorSecdVisible And m_CursorSecdMoviendo Then
            Me.CursorSecdX = GetXFromPosicion(e.X)
            Return True
        ElseIf m_CursorPerdVisible And m_CursorPerdXMoviendo Then
            Me.CursorPerdX = GetXFromPosicion(e.X)
            Return True
        ElseIf m_CursorPerdVisible And m_CursorPerdDeltaMoviendo Then
            Me.CursorPerdDelta = (GetXFromPosicion(Math.Min(e.X, m_GXmax)) - m_CursorPerdX) / m_CursorPerdDeltaIndice
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Hover pointer for cursor lines, applied only with no button pressed and inside the plot's
    ''' height, using a 2-pixel tolerance. For the periodic cursor all 50 lines are tested.
    ''' </summary>
    Private Function CursorMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> MouseButtons.None Then Return False
        If e.Y < m_GYmin Or e.Y > m_GYmax Then Return False
        If m_CursorPpalVisible Then
            Dim PosX As Integer = GetPosicionFromX(m_CursorPpalX)
            If Math.Abs(e.X - PosX) < 2 Then
                Me.Cursor = Cursors.VSplit
                Return True
            End If
        End If
        If m_CursorSecdVisible Then
            Dim PosX As Integer = GetPosicionFromX(m_CursorSecdX)
            If Math.Abs(e.X - PosX) < 2 Then
                Me.Cursor = Cursors.VSplit
                Return True
            End If
        End If
        If m_CursorPerdVisible Then
            Dim PosX As Integer = GetPosicionFromX(m_CursorPerdX)
            If Math.Abs(e.X - PosX) < 2 Then
                Me.Cursor = Cursors.VSplit
                Return True
            End If
            For X As Integer = 1 To CURSOR_MAX_PERD - 1
                PosX = GetPosicionFromX(m_CursorPerdX + X * m_CursorPerdDelta)
                If Math.Abs(e.X - PosX) < 2 Then
                    Me.Cursor = Cursors.VSplit
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    Private Function CursorMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False
        If e.X < m_GXmin Or e.X > m_GXmax Or e.Y < m_GYmin Or e.Y > m_GYmax Then Return False
        Dim PosX As Integer
        If m_CursorPpalVisible Then
            PosX = GetPosicionFromX(m_CursorPpalX)
            If Math.Abs(e.X - PosX) < 2 Then
                Me.Cursor = Cursors.VSplit
                m_CursorPpalMoviendo = True
                Me.CursorPpalX = GetXFromPosicion(e.X)
                Return True
            End If
        End If
        If m_CursorSecdVisible Then
            PosX = GetPosicionFromX(m_CursorSecdX)
            If Math.Abs(e.X - PosX) < 2 Then
                Me.Cursor = Cursors.VSplit
                m_CursorSecdMoviendo = True
                Me.CursorSecdX = GetXFromPosicion(e.X)
                Return True
            End If
        End If
        If m_CursorPerdVisible Then
            PosX = GetPosicionFromX(m_CursorPerdX)
            If Math.Abs(e.X - PosX) < 2 Then
                Me.Cursor = Cursors.VSplit
                m_CursorPerdXMoviendo = True
                Me.CursorPerdX = GetXFromPosicion(e.X)
                Return True
            End If
            For X As Integer = 1 To CURSOR_MAX_PERD - 1
                PosX = GetPosicionFromX(m_CursorPerdX + X * m_CursorPerdDelta)
                If Math.Abs(e.X - PosX) < 2 Then
                    Me.Cursor = Cursors.VSplit
                    m_CursorPerdDeltaMoviendo = True
                    m_CursorPerdDeltaIndice = X
                    Me.CursorPerdDelta = (GetXFromPosicion(e.X) - m_CursorPerdX) / m_CursorPerdDeltaIndice
                    Return True
                End If
            Next
        End If
        'No se hizo click en ningun cursor:
        If m_CursorPpalVisible And Me.CursorActivo = TipoDeCursor.Principal Then
            ' Reached only when no line was near the press. CursorActivo already skips hidden
            ' cursors, so the branch taken belongs to the first visible cursor in recency order.
            Me.Cursor = Cursors.VSplit
            m_CursorPpalMoviendo = True
            Me.CursorPpalX = GetXFromPosicion(e.X)
            Return True
        ElseIf m_CursorSecdVisible And Me.CursorActivo = TipoDeCursor.Secundario Then
            Me.Cursor = Cursors.VSplit
            m_CursorSecdMoviendo = True
            Me.CursorSecdX = GetXFromPosicion(e.X)
            Return True
        ElseIf m_CursorPerdVisible And Me.CursorActivo = TipoDeCursor.PeriodoX Then
            Me.Cursor = Cursors.VSplit
            m_CursorPerdXMoviendo = True
            Me.CursorPerdX = GetXFromPosicion(e.X)
            Return True
        ElseIf m_CursorPerdVisible And Me.CursorActivo = TipoDeCursor.PeriodoDelta Then
            Me.Cursor = Cursors.VSplit
            m_CursorPerdDeltaMoviendo = True
            ' Reuses the line index from the last periodic-line drag (the first line before any).
            Me.CursorPerdDelta = (GetXFromPosicion(e.X) - m_CursorPerdX) / m_CursorPerdDeltaIndice
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Clears every cursor drag flag; called on every release.
    ''' </summary>
    Private Sub CursorMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_CursorPpalMoviendo = False
        m_CursorSecdMoviendo = False
        m_CursorPerdDeltaMoviendo = False
        m_CursorPerdXMoviendo = False
    End Sub

#End Region

#Region "Cursor activo"

    'Se utiliza para saber cual cursor fue accedido en último lugar. 
    Private m_CursorActivo() As TipoDeCursor = {TipoDeCursor.Principal, TipoDeCursor.Secundario, TipoDeCursor.PeriodoX, TipoDeCursor.PeriodoDelta}
    ''' <summary>
    ''' Recency order of the four cursor kinds, used to route empty-area clicks and keys. Reading
    ''' returns the first kind in the list whose cursor is visible; both periodic kinds depend on
    ''' the single periodic flag. When no cursor is visible, Principal is returned.
    ''' </summary>
    Private Property CursorActivo() As TipoDeCursor
        Get
            Dim t As TipoDeCursor
            For Each t In m_CursorActivo
                Select Case t
                    Case TipoDeCursor.Principal
                        If m_CursorPpalVisible Then Return TipoDeCursor.Principal
                    Case TipoDeCursor.Secundario
                        If m_CursorSecdVisible Then Return TipoDeCursor.Secundario
                    Case TipoDeCursor.PeriodoX
                        If m_CursorPerdVisible Then Return TipoDeCursor.PeriodoX
                    Case TipoDeCursor.PeriodoDelta
                        If m_CursorPerdVisible Then Return TipoDeCursor.PeriodoDelta
                End Select
            Next
            Return TipoDeCursor.Principal
        End Get
        Set(ByVal Value As TipoDeCursor)
            ' Writing moves Value to the front and shifts the kinds ahead of it down one place, so
            ' the list stays a permutation. Setting PeriodoX on {Principal, Secundario, PeriodoX,
            ' PeriodoDelta} gives {PeriodoX, Principal, Secundario, PeriodoDelta}.
            If Value <> m_CursorActivo(0) Then
                If Value = m_CursorActivo(1) Then
                    m_CursorActivo(1) = m_CursorActivo(0)
                ElseIf Value = m_CursorActivo(2) Then
                    m_CursorActivo(2) = m_CursorActivo(1)
                    m_CursorActivo(1) = m_CursorActivo(0)
                ElseIf Value = m_CursorActivo(3) Then
                    m_CursorActivo(3) = m_CursorActivo(2)
                    m_CursorActivo(2) = m_CursorActivo(1)
                    m_CursorActivo(1) = m_CursorActivo(0)
                End If
            End If
            m_CursorActivo(0) = Value
        End Set
    End Property

    Private Property CursorActivoX() As Single
        Get
            Dim t As TipoDeCursor
            For Each t In m_CursorActivo
                Select Case t
                    Case TipoDeCursor.Principal
                        If m_CursorPpalVisible Then Return m_CursorPpalX
                    Case TipoDeCursor.Secundario
                        If m_CursorSecdVisible Then Return m_CursorSecdX
                    Case TipoDeCursor.PeriodoX
                        If m_CursorPerdVisible Then Return m_CursorPerdX
                    Case TipoDeCursor.PeriodoDelta
                        If m_CursorPerdVisible Then Return m_CursorPerdX + m_CursorPerdDeltaIndice * m_CursorPerdDelta
                End Select
            Next
            Return 0
        End Get
        Set(ByVal Value As Single)
            ' Writing moves that same cursor through its public setter, so clamping, repaint and
            ' events apply. For PeriodoDelta the target position is turned back into a spacing
            ' using the grabbed index. With no cursor visible, nothing happens.
            For Each t As TipoDeCursor In m_CursorActivo
                Select Case t
                    Case TipoDeCursor.Principal
                        If m_CursorPpalVisible Then
                            Me.CursorPpalX = Value
                            Exit Property
                        End If
                    Case TipoDeCursor.Secundario
                        If m_CursorSecdVisible Then
                            Me.CursorSecdX = Value
                            Exit Property
                        End If
                    Case TipoDeCursor.PeriodoX
                        If m_CursorPerdVisible Then
                            Me.CursorPerdX = Value
                            Exit Property
                        End If
                    Case TipoDeCursor.PeriodoDelta
                        If m_CursorPerdVisible Then
                            Me.CursorPerdDelta = (Value - Me.CursorPerdX) / m_CursorPerdDeltaIndice
                            Exit Property
                        End If
                End Select
            Next
        End Set
    End Property
    ''' <summary>
    ''' PeriodoX and PeriodoDelta are separate entries, so keys either shift the periodic lines or
    ''' stretch their spacing, depending on which was touched last.
    ''' </summary>
    Private Enum TipoDeCursor
        Principal
        Secundario
        PeriodoX
        PeriodoDelta
    End Enum

#End Region

#End Region

#Region "CursorKey"
    'Trata el evento de la tecla correspondiente al cursor. Retorna true, cuando el valor fué tratado:
    Private Function CursorKey(ByVal KeyData As Windows.Forms.Keys) As Boolean
        ' Steps scale with the window: one fifth of a division, and with Ctrl or Alt a tenth or a
        ' hundredth of that. A 0..10 window with FdoDivisionesX = 10 gives 0.2, 0.02 and 0.002.
        ' The compound -= and += read CursorActivoX and write it back, so every move goes through
        ' the clamping setters.
        Dim PasoBigZoom As Single = (m_EjeXMax - m_EjeXMin) / 5 / Preferencias.FdoDivisionesX
        Dim PasoNormal As Single = PasoBigZoom / 10
        Dim PasoSmall As Single = PasoNormal / 10

        'Manejo de los cursores:
        If KeyData = Keys.Left Then
            Me.CursorActivoX -= PasoBigZoom
            Return True
        ElseIf KeyData = Keys.Right Then
            Me.CursorActivoX += PasoBigZoom
            Return True
        ElseIf KeyData = (Keys.Control Or Keys.Left) Then
            Me.CursorActivoX -= PasoNormal
            Return True
        ElseIf KeyData = (Keys.Control Or Keys.Right) Then
            Me.CursorActivoX += PasoNormal
            Return True
        ElseIf KeyData = (Keys.Alt Or Keys.Left) Then
            Me.CursorActivoX -= PasoSmall
            Return True
        ElseIf KeyData = (Keys.Alt Or Keys.Right) Then
            Me.CursorActivoX += PasoSmall
            Return True
        ElseIf KeyData = Keys.Up Or KeyData = Keys.Add Or KeyData = Keys.Oemplus Then
            ' Up, keypad plus and the main-keyboard plus zoom the Y axis in; the matching down and
            ' minus keys zoom out. With any modifier held, KeyData no longer equals these values
            ' and the key falls through to the base.
            ZoomMas()
            Return True
        ElseIf KeyData = Keys.Down Or KeyData = Keys.Subtract Or KeyData = Keys.OemMinus Then
            ZoomMenos()
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "Zoom Con la rueda"

    ''' <summary>
    ''' Wheel zoom acts only while WheelZoomEnabled is set, and forward rotation (positive Delta)
    ''' zooms in. The MouseWheel event is raised either way.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        If WheelZoomEnabled Then
            If e.Delta > 0 Then
                ZoomMas()
            ElseIf e.Delta < 0 Then
                ZoomMenos()
            End If
        End If
        MyBase.OnMouseWheel(e)
    End Sub

#End Region

#Region "Actualización optimizada del Display"

    'Actualiza el grafico:
    Private m_ActualizarEnable As Integer = 0
    ''' <summary>
    ''' Nesting counter: each BeginUpdate needs one EndUpdate, and while the count is above zero,
    ''' paints, Refresh and Update are skipped. EndUpdate does not repaint by itself.
    ''' </summary>
    Sub BeginUpdate()
        m_ActualizarEnable += 1
    End Sub
    Sub EndUpdate()
        m_ActualizarEnable -= 1
    End Sub
    ''' <summary>
    ''' Every on-screen paint redraws the whole control through DibujarGrafico, limited by the
    ''' paint's clip to the invalidated area. With Exportar False it also refreshes the stored
    ''' layout and marker positions.
    ''' </summary>
    Private Sub DiagramaDeFdo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            ' A paint that arrives during BeginUpdate leaves its area untouched until a later
            ' repaint covers it.
            If m_ActualizarEnable <> 0 Then Exit Sub
            DibujarGrafico(e.Graphics, New RectangleF(0, 0, Me.Width, Me.Height), False, False)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The layout depends on the whole size (axis band widths, table placement), so a resize
    ''' repaints everything.
    ''' </summary>
    Private Sub DiagramaDeFdo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Invalidate()
    End Sub

    ''' <summary>
    ''' Repaints around one pixel column in two passes. The first paints the tables and a 10-pixel
    ''' strip at X, and that paint recomputes the table rectangles and cursor marker positions. The
    ''' second pass invalidates the tables and marker boxes again at the positions just stored, so a
    ''' moved marker or a resized table is fully redrawn.
    ''' </summary>
    Private Sub ActualizarRegion(ByVal X As Integer)
        If m_RefNombre.Visible Then
            Invalidate(m_RefNombre.Rec)
        End If
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        If m_RefCurPerd.Visible Then
            Invalidate(m_RefCurPerd.Rec)
        End If
        Invalidate(New Rectangle(X - 5, 0, 10, Me.Height))
        Me.Update()
        Invalidate(New Rectangle(m_CursorPpalPosX - 5, m_CursorPpalPosY - 5, 10, 10))
        Invalidate(New Rectangle(m_CursorSecdPosX - 5, m_CursorSecdPosY - 5, 10, 10))
        If m_RefNombre.Visible Then
            Invalidate(m_RefNombre.Rec)
        End If
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        If m_RefCurPerd.Visible Then
            Invalidate(m_RefCurPerd.Rec)
        End If
        Me.Update()
    End Sub
    ''' <summary>
    ''' Two passes for the periodic cursor. The first invalidates 3-pixel strips and marker boxes at
    ''' the 50 positions saved by the previous paint, erasing the old lines while that paint stores
    ''' the new positions. The second invalidates the new positions, so the lines appear there.
    ''' </summary>
    Private Sub ActualizarCursorPerd()
        Dim Alto As Integer = m_GYmax - m_GYmin
        If m_RefNombre.Visible Then
            Invalidate(m_RefNombre.Rec)
        End If
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        If m_RefCurPerd.Visible Then
            Invalidate(m_RefCurPerd.Rec)
        End If
        For X As Integer = 0 To CURSOR_MAX_PERD - 1
            Invalidate(New Rectangle(m_CursorPerdPosX(X) - 1, m_GYmin, 3, Alto))
            Invalidate(New Rectangle(m_CursorPerdPoscX(X) - 5, m_CursorPerdPoscY(X) - 5, 10, 10))
        Next
        Invalidate(New Rectangle(0, 0, 1, 1))
        Me.Update()
        If m_RefNombre.Visible Then
            Invalidate(m_RefNombre.Rec)
        End If
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        If m_RefCurPerd.Visible Then
            Invalidate(m_RefCurPerd.Rec)
        End If
        For X As Integer = 0 To CURSOR_MAX_PERD - 1
            Invalidate(New Rectangle(m_CursorPerdPosX(X) - 1, m_GYmin, 3, Alto))
            Invalidate(New Rectangle(m_CursorPerdPoscX(X) - 5, m_CursorPerdPoscY(X) - 5, 10, 10))
        Next
        Me.Update()
    End Sub
    ''' <summary>
    ''' X1 and X2 are the old and new pixel columns of a moved cursor. The first pass paints both
    ''' strips and the marker boxes at their stored positions. The second covers the marker boxes
    ''' again at the positions that paint stored, plus the cursor table whose values changed.
    ''' </summary>
    Private Sub ActualizarRegiones(ByVal X1 As Integer, ByVal X2 As Integer)
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        Invalidate(New Rectangle(X1 - 4, 0, 8, Me.Height))
        Invalidate(New Rectangle(X2 - 4, 0, 8, Me.Height))
        Invalidate(New Rectangle(m_CursorPpalPosX - 5, m_CursorPpalPosY - 5, 10, 10))
        Invalidate(New Rectangle(m_CursorSecdPosX - 5, m_CursorSecdPosY - 5, 10, 10))
        Invalidate(New Region(New Rectangle(0, 0, 1, 1)))
        Me.Update()
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        Invalidate(New Rectangle(m_CursorPpalPosX - 5, m_CursorPpalPosY - 5, 10, 10))
        Invalidate(New Rectangle(m_CursorSecdPosX - 5, m_CursorSecdPosY - 5, 10, 10))
        Me.Update()
    End Sub
    ''' <summary>
    ''' One strip covering both columns with 2 pixels to spare on each side: Desde 100 and Hasta 40
    ''' give X = 38 and W = 66, pixels 38 to 103.
    ''' </summary>
    Private Sub ActualizarRegion(ByVal Desde As Integer, ByVal Hasta As Integer)
        If m_RefNombre.Visible Then
            Invalidate(m_RefNombre.Rec)
        End If
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        If m_RefCurPerd.Visible Then
            Invalidate(m_RefCurPerd.Rec)
        End If
        Dim X As Integer = Math.Min(Desde, Hasta) - 2
        Dim W As Integer = Math.Max(Desde, Hasta) - X + 4
        Invalidate(New Rectangle(X, 0, W, Me.Height))
        Me.Update()
        If m_RefNombre.Visible Then
            Invalidate(m_RefNombre.Rec)
        End If
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        If m_RefCursores.Visible Then
            Invalidate(m_RefCursores.Rec)
        End If
        If m_RefCurPerd.Visible Then
            Invalidate(m_RefCurPerd.Rec)
        End If
        Me.Update()
    End Sub
    ''' <summary>
    ''' Used when both selector edges move. The two spans, each padded as in the two-argument
    ''' overload, are joined into one region so a single paint covers them.
    ''' </summary>
    Private Sub ActualizarRegion(ByVal Desde1 As Integer, ByVal Hasta1 As Integer, ByVal Desde2 As Integer, ByVal Hasta2 As Integer)
        Dim ReGrafico As New Region(New Rectangle(0, 0, 0, 0))
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        Dim X1 As Integer = Math.Min(Desde1, Hasta1) - 2
        Dim W1 As Integer = Math.Max(Desde1, Hasta1) - X1 + 4
        Dim X2 As Integer = Math.Min(Desde2, Hasta2) - 2
        Dim W2 As Integer = Math.Max(Desde2, Hasta2) - X2 + 4
        Dim ReDiagramaDeFdo As New Region(New Rectangle(X1, 0, W1, Me.Height))
        ReDiagramaDeFdo.Union(New Rectangle(X2, 0, W2, Me.Height))
        Invalidate(ReDiagramaDeFdo)
        Me.Update()
        If m_RefSelector.Visible Then
            Invalidate(m_RefSelector.Rec)
        End If
        Invalidate(ReGrafico)
        Me.Update()
    End Sub
    ''' <summary>
    ''' Converts an X value to a pixel column clamped to the plot. Values before the window give
    ''' m_GXmin, values after it give m_GXmax, and an empty or reversed window gives m_GXmin. With a
    ''' window of 0..10 over pixels 50..450, 2.5 maps to 50 + 400 * 0.25 = 150.
    ''' </summary>
    Private Function GetPosicionFromX(ByVal Value As Single) As Integer
        If Value < m_EjeXMin Then
            Return m_GXmin
        ElseIf Value > m_EjeXMax Then
            Return m_GXmax
        ElseIf m_EjeXMax - m_EjeXMin <= 0 Then
            Return m_GXmin
        Else
            Return CInt(m_GXmin + (m_GXmax - m_GXmin) * (Value - m_EjeXMin) / (m_EjeXMax - m_EjeXMin))
        End If
    End Function
    ''' <summary>
    ''' Inverse mapping without clamping, so pixels outside the plot give X values outside the
    ''' window; the cursor and selector setters clamp them afterwards. In the example above, pixel
    ''' 150 gives 2.5.
    ''' </summary>
    Private Function GetXFromPosicion(ByVal X As Integer) As Single
        Return m_EjeXMin + (X - m_GXmin) * (m_EjeXMax - m_EjeXMin) / (m_GXmax - m_GXmin)
    End Function
    ''' <summary>
    ''' These overloads hide the base Refresh and Update for calls made through this type, so the
    ''' setters inside the control respect BeginUpdate.
    ''' </summary>
    Overloads Sub Refresh()
        If m_ActualizarEnable = 0 Then MyBase.Refresh()
    End Sub
    Overloads Sub Update()
        If m_ActualizarEnable = 0 Then MyBase.Update()
    End Sub
#End Region

#Region "Dibujar Curvas"

    ''' <summary>
    ''' Size of the clipboard metafile in millimetres, 150 by 92.7. CopiarMetafile converts it to
    ''' pixels as DPI / 25.4, giving 567 by 350 at 96 DPI.
    ''' </summary>
    Private Const MF_WIDTH As Single = 150
    Private Const MF_HEIGHT As Single = 92.7F

    ''' <summary>
    ''' Print rendering: opaque colours, the selector shaded under the grid instead of the screen
    ''' band, stored layout left unchanged, then a one-pixel frame inside R.
    ''' </summary>
    Public Sub Imprimir(ByVal g As Graphics, ByVal R As RectangleF)
        DibujarGrafico(g, R, True, True)
        g.DrawRectangle(Pens.Black, R.X, R.Y, R.Width - 1, R.Height - 1)
    End Sub
    ''' <summary>
    ''' Records the export rendering into an enhanced metafile referenced to the screen's device
    ''' context and puts it on the clipboard. The recording Graphics is disposed before the handle
    ''' is taken, which completes the recording, and the screen DC is released once the metafile
    ''' exists.
    ''' </summary>
    Public Sub CopiarMetafile() 'Copia un metafile en el portapales con el contenido del grafico
        Dim g As Graphics = Me.CreateGraphics
        Dim dpiX As Single = g.DpiX
        Dim dpiY As Single = g.DpiY
        Dim hDc As IntPtr = g.GetHdc()
        Dim R As New RectangleF(0, 0, CInt(MF_WIDTH * dpiX / 25.4), CInt(MF_HEIGHT * dpiY / 25.4))
        Dim mf As New Metafile(hDc, R, MetafileFrameUnit.Pixel)
        Dim gmf As Graphics = Graphics.FromImage(mf)
        gmf.Clear(Color.White)
        DibujarGrafico(gmf, R, True, False)
        gmf.DrawRectangle(Pens.Black, R.X, R.Y, R.Width - 1, R.Height - 1)
        gmf.Dispose()
        g.ReleaseHdc(hDc)
        g.Dispose()
        ClipboardMetafileHelper.PutEnhMetafileOnClipboard(Me.Handle, mf)
    End Sub
    ''' <summary>
    ''' Direct user32 and gdi32 calls that place an enhanced metafile handle on the clipboard.
    ''' </summary>
    Private Class ClipboardMetafileHelper
        <DllImport("user32.dll", EntryPoint:="OpenClipboard", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function OpenClipboard(ByVal hWnd As IntPtr) As Boolean
        End Function
        <DllImport("user32.dll", EntryPoint:="EmptyClipboard", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function EmptyClipboard() As Boolean
        End Function
        <DllImport("user32.dll", EntryPoint:="SetClipboardData", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function SetClipboardData(ByVal uFormat As Integer, ByVal hWnd As IntPtr) As IntPtr
        End Function
        <DllImport("user32.dll", EntryPoint:="CloseClipboard", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function CloseClipboard() As Boolean
        End Function
        <DllImport("gdi32.dll", EntryPoint:="CopyEnhMetaFileA", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function CopyEnhMetaFile(ByVal hemfSrc As IntPtr, ByVal hNULL As IntPtr) As IntPtr
        End Function
        <DllImport("gdi32.dll", EntryPoint:="DeleteEnhMetaFile", SetLastError:=True, ExactSpelling:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function DeleteEnhMetaFile(ByVal hemfSrc As IntPtr) As Boolean
        End Function
        ''' <summary>
        ''' The clipboard takes ownership of the handle it receives, so it is given a copy and
        ''' the metafile's own handle is deleted, and the copy too when the clipboard did not take
        ''' it. After GetHenhmetafile, the Metafile object is no longer valid. Returns True only if
        ''' the clipboard accepted the copy.
        ''' </summary>
        Public Shared Function PutEnhMetafileOnClipboard(ByVal hWnd As IntPtr, ByVal mf As Metafile) As Boolean
            Dim Resultado As Boolean = False
            Dim Ptr_hEmf As IntPtr = mf.GetHenhmetafile
            If Not Ptr_hEmf.Equals(New IntPtr(0)) Then
                Dim Ptr_BPMTarget As IntPtr = CopyEnhMetaFile(Ptr_hEmf, New IntPtr(0))
                If Not Ptr_BPMTarget.Equals(New IntPtr(0)) AndAlso OpenClipboard(hWnd) Then
                    ' 14 is the standard CF_ENHMETAFILE clipboard format. Success is judged by
                    ' SetClipboardData returning the same handle it was given.
                    If EmptyClipboard() Then Resultado = SetClipboardData(14, Ptr_BPMTarget).Equals(Ptr_BPMTarget)
                    CloseClipboard()
                End If
                If Not Resultado AndAlso Not Ptr_BPMTarget.Equals(New IntPtr(0)) Then DeleteEnhMetaFile(Ptr_BPMTarget)
                DeleteEnhMetaFile(Ptr_hEmf)
            End If
            Return Resultado
        End Function
    End Class
    ''' <summary>
    ''' Draws the export rendering into a caller's Graphics and rectangle, keeping the translucent
    ''' curve colour and the screen selector band, then frames it.
    ''' </summary>
    Public Sub Copiar(ByVal g As Graphics, ByVal R As RectangleF)
        DibujarGrafico(g, R, True, False)
        g.DrawRectangle(Pens.Black, R.X, R.Y, R.Width - 1, R.Height - 1)
    End Sub
    ''' <summary>
    ''' Builds one RTF document from the visible tables, in the order name, cursors, periodic
    ''' cursor, selector, which differs from the on-screen stacking order. Tables are separated by
    ''' an empty paragraph.
    ''' </summary>
    Public Sub CopiarTablas()
        Dim Texto As String = ""
        If m_RefNombre.Visible Then
            If Texto.Length > 0 Then Texto &= " \pard   \par"
            Texto &= m_RefNombre.GetRTFString()
        End If
        If m_RefCursores.Visible Then
            If Texto.Length > 0 Then Texto &= " \pard   \par"
            Texto &= m_RefCursores.GetRTFString()
        End If
        If m_RefCurPerd.Visible Then
            If Texto.Length > 0 Then Texto &= " \pard   \par"
            Texto &= m_RefCurPerd.GetRTFString()
        End If
        If m_RefSelector.Visible Then
            If Texto.Length > 0 Then Texto &= " \pard   \par"
            Texto &= m_RefSelector.GetRTFString()
        End If
        ' The document's header, with the title cells' colour (\cbpat1), and its two groups closed.
        Texto = "{\rtf1\ansi\deff0{\fonttbl{\f0 " & Preferencias.Fuente.Name & ";}}{\colortbl ;\red211\green211\blue211;}{\f0" & Texto
        Texto &= "}"
        Texto &= "}"
        Dim [DO] As New DataObject
        [DO].SetData(DataFormats.Rtf, Texto)
        ' True keeps the data on the clipboard after the application exits.
        Windows.Forms.Clipboard.SetDataObject([DO], True)

    End Sub

    ''' <summary>
    ''' Draws everything into R. With Exportar False (the screen case) it fills the background and
    ''' stores the plot bounds, marker positions and table rectangles that the mouse code reads;
    ''' with True that state is left alone. Imprimir adds opaque colours and the print shading, and
    ''' drops the screen band. Axes, grid and background use an origin at the plot's bottom-left;
    ''' curves and cursors use a second transform centred vertically with Y pointing up.
    ''' </summary>
    Private Sub DibujarGrafico(ByVal g As Graphics, ByVal R As RectangleF, ByVal Exportar As Boolean, ByVal Imprimir As Boolean)
        Dim OrgClip As Region = g.Clip.Clone
        Dim EjeYWidth As Integer = GetEjeYWidth(g)
        Dim EjeXHeight As Integer = GetEjeXHeight(g)
        Dim CliLeft As Integer = 0
        Dim CliRight As Integer = 0
        ' A handler can widen the Y-axis band. The variable passed as its Left argument is
        ' CliRight, and only that value is compared with EjeYWidth.
        RaiseEvent OnGetEscalasWidth(Me, g, CliRight, CliLeft)
        If CliRight > EjeYWidth Then EjeYWidth = CliRight
        ' Example: a 400 x 300 control with margin 5, a Y band of 40 and an X band of 31 gives a
        ' 349 x 259 plot with its top-left corner at (45, 5).
        Dim GAlto As Integer = R.Height - 2 * m_Margen - EjeXHeight
        Dim GAnch As Integer = R.Width - 2 * m_Margen - EjeYWidth - 1
        Dim CenterX As Integer = m_Margen + EjeYWidth + R.X
        Dim CenterY As Integer = m_Margen + R.Y
        ' Only the screen pass updates the stored plot bounds, so an export drawn into another
        ' rectangle does not disturb the hit tests.
        If Not Exportar Then 'Si no es exportar, actualizo las coordenadas donde se dibuja el grafico:
            m_GXmin = CenterX
            m_GXmax = CenterX + GAnch
            m_GYmax = CenterY + GAlto
            m_GYmin = CenterY
            'Dibujamos Fondo:
            DibujarFondo(g, R)
        End If
        ' Origin at the plot's bottom-left, so the helpers below draw upward with negative Y.
        g.TranslateTransform(CenterX, CenterY + GAlto)
        'Dibujamos el fondo interior
        DibujarFondoInterior(g, GAnch, GAlto)
        ' The print shading is drawn before the grid, so the grid lines stay visible over it.
        If Imprimir Then DibujarSelectorImp(g, GAnch, GAlto)
        'Dibujamos las divisiones del gráfico y el cuadro:
        DibujarDivisiones(g, GAnch, GAlto)
        'Dibujar la referencia Y:
        DibujarEjeY(g, EjeYWidth, GAlto)
        'Dibujar la referencia X:
        DibujarEjeX(g, GAnch, EjeXHeight)
        ' In the designer only the background, grid and axes are drawn; curves, cursors, selector
        ' and tables are skipped.
        If Not Me.DesignMode Then

            ' Clip:
            Dim NewClip As Region = OrgClip.Clone
            ' The clip is the original one intersected with the plot, so curves and cursor lines
            ' computed past the edges are cut there.
            NewClip.Intersect(New Rectangle(CenterX, CenterY, GAnch, GAlto))
            g.SmoothingMode = SmoothingMode.HighQuality
            g.ResetTransform()
            g.Clip = NewClip
            ' Second transform: the origin is at the vertical centre of the plot and Y is flipped,
            ' so a sample value times pY goes straight up from the centre line.
            g.TranslateTransform(CenterX, CenterY + GAlto / 2)
            g.ScaleTransform(1, -1)

            'Dibujar: la forma de onda
            Dim DiagramaDeFdoDibujado As Boolean = False
            DibujarFdo(g, GAnch, GAlto, DiagramaDeFdoDibujado, Exportar, Imprimir)
            'Dibujar: los triggers
            DibujarTriggers(g, GAnch, GAlto, DiagramaDeFdoDibujado)
            'Restaurar el suavizado
            g.SmoothingMode = SmoothingMode.Default
            'Dibujar: los cursores
            DibujarCursores(g, GAnch, GAlto, Exportar)
            'Dibujar: el selector
            If Not Imprimir Then DibujarSelector(g, GAnch, GAlto)

            'Dibujar: las tablas
            g.ResetTransform()
            ' Tables are laid out in plain control coordinates from the plot's top-right corner,
            ' after the transform is reset.
            DibujarTablas(g, CenterX + GAnch, CenterY, Exportar)
            g.Clip = OrgClip
        End If
    End Sub
    Private Sub DibujarFondo(ByVal g As Graphics, ByVal R As RectangleF)
        Dim SB As New SolidBrush(Preferencias.ColorFondo)
        g.FillRectangle(SB, R)
    End Sub
    ''' <summary>
    ''' Fills the plot rectangle in the bottom-left-origin space, from -H up to 0.
    ''' </summary>
    Private Sub DibujarFondoInterior(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim SB As New SolidBrush(Preferencias.ColorGrafico)
        g.FillRectangle(SB, 0, -H, W, H)
    End Sub
    ''' <summary>
    ''' Draws FdoDivisionesY - 1 horizontal and FdoDivisionesX - 1 vertical lines in the dash style
    ''' from Preferencias, then a solid frame.
    ''' </summary>
    Private Sub DibujarDivisiones(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        'dibujar divisiones:
        Dim DivPen As New Pen(Preferencias.ColorDivisiones, 0.2)
        DivPen.DashStyle = Preferencias.EstiloDivisiones
        'Horizontales:
        Dim Y As Single
        For i As Integer = 1 To Preferencias.FdoDivisionesY - 1
            Y = (0 - i) * H / Preferencias.FdoDivisionesY
            g.DrawLine(DivPen, 0, Y, W, Y)
        Next
        'Verticales:
        Dim X As Single
        For i As Integer = 1 To Preferencias.FdoDivisionesX - 1
            X = i * W / Preferencias.FdoDivisionesX
            g.DrawLine(DivPen, CInt(X), 0, CInt(X), -H)
        Next
        DivPen.DashStyle = DashStyle.Solid
        g.DrawRectangle(DivPen, 0, -H, W, H)
    End Sub
    ''' <summary>
    ''' Labels the X axis below the plot. The first and last values are always drawn. Intermediate
    ''' labels depend on how wide a label is against a division: every division if it fits in two
    ''' thirds of one, every second or every fourth if it fits in two thirds of two or four,
    ''' otherwise none. Escala, the window width, sets the rounding of every label.
    ''' </summary>
    Private Sub DibujarEjeX(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim Escala As Single = m_EjeXMax - m_EjeXMin
        Dim SB As New SolidBrush(Preferencias.ColorFuente)
        Dim SFm As New StringFormat
        SFm.LineAlignment = StringAlignment.Near
        SFm.Alignment = StringAlignment.Near
        Dim Text As String = ValorEjeXToString(m_EjeXMin, Escala, 3)
        g.DrawString(Text, Preferencias.Fuente, SB, 0, 3, SFm)

        Text = ValorEjeXToString(Escala, Escala, 3)
        Dim TextWidth As Single = g.MeasureString(Text, Preferencias.Fuente).Width
        Dim Pos As Single
        If TextWidth < 2 * W / Preferencias.FdoDivisionesX / 3 Then
            SFm.Alignment = StringAlignment.Center
            For i As Integer = 1 To Preferencias.FdoDivisionesX - 1
                Pos = i * W / Preferencias.FdoDivisionesX
                Text = ValorEjeXToString(m_EjeXMin + i * Escala / Preferencias.FdoDivisionesX, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, Pos, 3, SFm)
            Next
        ElseIf TextWidth < 4 * W / Preferencias.FdoDivisionesX / 3 Then
            SFm.Alignment = StringAlignment.Center
            ' Thinned labels are placed from each end toward the middle: with 10 divisions,
            ' divisions 2, 4, 6 and 8 get labels.
            For i As Integer = 2 To CInt(Preferencias.FdoDivisionesX / 2 - 1) Step 2
                Pos = i * W / Preferencias.FdoDivisionesX
                Text = ValorEjeXToString(m_EjeXMin + i * Escala / Preferencias.FdoDivisionesX, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, Pos, 3, SFm)
            Next
            For i As Integer = Preferencias.FdoDivisionesX - 2 To CInt(Preferencias.FdoDivisionesX / 2 - 1) Step -2
                Pos = i * W / Preferencias.FdoDivisionesX
                Text = ValorEjeXToString(m_EjeXMin + i * Escala / Preferencias.FdoDivisionesX, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, Pos, 3, SFm)
            Next
        ElseIf TextWidth < 8 * W / Preferencias.FdoDivisionesX / 3 Then
            SFm.Alignment = StringAlignment.Center
            For i As Integer = 4 To CInt(Preferencias.FdoDivisionesX / 2 - 1) Step 4
                Pos = i * W / Preferencias.FdoDivisionesX
                Text = ValorEjeXToString(m_EjeXMin + i * Escala / Preferencias.FdoDivisionesX, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, Pos, 3, SFm)
            Next
            For i As Integer = Preferencias.FdoDivisionesX - 4 To CInt(Preferencias.FdoDivisionesX / 2 - 1) Step -4
                Pos = i * W / Preferencias.FdoDivisionesX
                Text = ValorEjeXToString(m_EjeXMin + i * Escala / Preferencias.FdoDivisionesX, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, Pos, 3, SFm)
            Next
        End If

        SFm.Alignment = StringAlignment.Far
        Text = ValorEjeXToString(m_EjeXMax, Escala, 3)
        g.DrawString(Text, Preferencias.Fuente, SB, W, 3, SFm)

        'Dibujamos las leyendas del EjeX ("Tiempo [seg]")
        SFm.LineAlignment = StringAlignment.Far
        SFm.Alignment = StringAlignment.Center
        Text = m_LeyendaX & " " & UnidadToString(m_UnidadX)
        g.DrawString(Text, Preferencias.Fuente, SB, W / 2, H, SFm)
        'Valor max / rms / pap
        Dim PosIni As Integer = g.MeasureString(Text, Preferencias.Fuente).Width
        ' Statistics go at the bottom right, from right to left in the order RMS, maximum,
        ' peak-to-peak, each only if its value is positive. PosFdn sums the widths so far, and an
        ' item is drawn only if the legend width plus twice that sum fits in W. Each drawn item
        ' moves the right anchor PosIni2 past its own width plus 20 pixels; a width is counted
        ' even when its item is not drawn.
        Dim PosFdn As Integer = 0
        Dim PosIni2 As Integer = W
        Dim Rms As Single = GetValorRms()
        '   RMS:
        If m_MostrarRms AndAlso Rms > 0 Then
            Text = TxtRmsTotal & " = " & ValorToString(Rms, Rms, 4)
            PosFdn += g.MeasureString(Text, Preferencias.Fuente).Width
            If PosIni + 2 * PosFdn < W Then
                SFm.LineAlignment = StringAlignment.Far
                SFm.Alignment = StringAlignment.Far
                g.DrawString(Text, Preferencias.Fuente, SB, PosIni2, H, SFm)
                PosFdn += 20
                PosIni2 = W - PosFdn
            End If
        End If
        '   Valor Maximo:
        Dim ValorMax As Single = GetValorMaximo()
        If m_MostrarMaximo AndAlso ValorMax > 0 Then
            Text = TxtMaximo & " = " & ValorToString(ValorMax, ValorMax, 4)
            PosFdn += g.MeasureString(Text, Preferencias.Fuente).Width
            If PosIni + 2 * PosFdn < W Then
                SFm.LineAlignment = StringAlignment.Far
                SFm.Alignment = StringAlignment.Far
                g.DrawString(Text, Preferencias.Fuente, SB, PosIni2, H, SFm)
                PosFdn += 20
                PosIni2 = W - PosFdn
            End If
        End If
        '   Pap
        If m_MostrarPap AndAlso m_ValorPap > 0 Then
            Text = TxtPapTotal & " = " & ValorToString(m_ValorPap, m_ValorPap, 4)
            PosFdn += g.MeasureString(Text, Preferencias.Fuente).Width
            If PosIni + 2 * PosFdn < W Then
                SFm.LineAlignment = StringAlignment.Far
                SFm.Alignment = StringAlignment.Far
                g.DrawString(Text, Preferencias.Fuente, SB, PosIni2, H, SFm)
                PosFdn += 20
                PosIni2 = W - PosFdn
            End If
        End If
    End Sub
    ''' <summary>
    ''' Room for two lines of text, the tick labels and the legend, plus 5 pixels.
    ''' </summary>
    Private Function GetEjeXHeight(ByVal g As Graphics) As Integer
        Dim TxtHeight As Integer = g.MeasureString(m_EjeXMin.ToString, Preferencias.Fuente).Height
        Return 5 + 2 * TxtHeight
    End Function
    ''' <summary>
    ''' Largest absolute sample value; returns 10 when there are no samples.
    ''' </summary>
    Private Function GetMaximo(ByVal Muestras() As Single) As Single
        If Muestras Is Nothing Then Return 10
        If Muestras.Length = 0 Then Return 10
        Dim Max As Single = Math.Abs(Muestras(0))
        For i As Integer = 1 To Muestras.Length - 1
            If Math.Abs(Muestras(i)) > Max Then
                Max = Math.Abs(Muestras(i))
            End If
        Next
        Return Max
    End Function
    ''' <summary>
    ''' Rounds a magnitude up to the 1-2-5 series after adding 10%. 7.3 becomes 8.03, passes 1, 2
    ''' and 5, and lands on 10; 4.5 becomes 4.95 and gives 5. The sign of Value is kept, so 0 gives
    ''' 0, and anything at or above 5e10 after the margin gives 1e11.
    ''' </summary>
    Private Function SetEscala125(ByVal Value As Single) As Single
        Dim ValorAbs As Single = 1.1 * Math.Abs(Value)
        For Pow As Integer = -10 To 10
            If ValorAbs < Math.Pow(10, Pow) Then
                Return Math.Sign(Value) * Math.Pow(10, Pow)
            ElseIf ValorAbs < 2 * Math.Pow(10, Pow) Then
                Return Math.Sign(Value) * 2 * Math.Pow(10, Pow)
            ElseIf ValorAbs < 5 * Math.Pow(10, Pow) Then
                Return Math.Sign(Value) * 5 * Math.Pow(10, Pow)
            End If
        Next
        Return Math.Sign(Value) * (10 ^ 11)
    End Function
    ''' <summary>
    ''' Draws ticks every fifth of a division (3 px) and at each division (5 px) along the plot's
    ''' left edge. The bottom and top values, -EjeYMax and +EjeYMax, are always labelled;
    ''' intermediate labels are thinned when 1.5 label heights do not fit in one, two or four
    ''' divisions. The legend is drawn rotated a quarter turn, centred along the axis at the band's
    ''' outer edge.
    ''' </summary>
    Private Sub DibujarEjeY(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim Escala As Decimal = 2 * m_EjeYMax
        Dim SB As New SolidBrush(Preferencias.ColorFuente)
        Dim GridPen As New Pen(Preferencias.ColorEje, 0.2)
        Dim lSFm As New StringFormat
        Dim Y As Single
        For divY As Single = 0 To Preferencias.FdoDivisionesY Step 0.2
            Y = -divY * H / Preferencias.FdoDivisionesY
            g.DrawLine(GridPen, -3, Y, 0, Y)
        Next
        For i As Integer = 0 To Preferencias.FdoDivisionesY
            Y = (0 - i) * H / Preferencias.FdoDivisionesY
            g.DrawLine(GridPen, -5, Y, 0, Y)
        Next
        ' Linea del grafico
        g.DrawLine(GridPen, 0, 0, 0, -H)
        'Texto de referencia:
        Dim Text As String
        lSFm.Alignment = StringAlignment.Far
        lSFm.LineAlignment = StringAlignment.Far
        Text = ValorToString(-m_EjeYMax, Escala, 3)
        g.DrawString(Text, Preferencias.Fuente, SB, -3, 0, lSFm)
        Dim TxtHeight As Integer = g.MeasureString(Text, Preferencias.Fuente).Height
        If TxtHeight * 1.5 < H / Preferencias.FdoDivisionesY Then
            lSFm.LineAlignment = StringAlignment.Center
            For i As Integer = 1 To Preferencias.FdoDivisionesY - 1
                Y = i * H / Preferencias.FdoDivisionesY
                Text = ValorToString(-m_EjeYMax + i * Escala / Preferencias.FdoDivisionesY, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, -3, -Y, lSFm)
            Next
        ElseIf TxtHeight * 1.5 < 2 * H / Preferencias.FdoDivisionesY Then
            lSFm.LineAlignment = StringAlignment.Center
            For i As Integer = 2 To Preferencias.FdoDivisionesY - 2 Step 2
                Y = i * H / Preferencias.FdoDivisionesY
                Text = ValorToString(-m_EjeYMax + i * Escala / Preferencias.FdoDivisionesY, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, -3, -Y, lSFm)
            Next
        ElseIf TxtHeight * 1.5 < 4 * H / Preferencias.FdoDivisionesY Then
            lSFm.LineAlignment = StringAlignment.Center
            For i As Integer = 4 To Preferencias.FdoDivisionesY - 4 Step 4
                Y = i * H / Preferencias.FdoDivisionesY
                Text = ValorToString(-m_EjeYMax + i * Escala / Preferencias.FdoDivisionesY, Escala, 3)
                g.DrawString(Text, Preferencias.Fuente, SB, -3, -Y, lSFm)
            Next
        End If
        lSFm.LineAlignment = StringAlignment.Near
        Text = ValorToString(m_EjeYMax, Escala, 3)
        g.DrawString(Text, Preferencias.Fuente, SB, -3, -H, lSFm)

        'Dibujamos las leyendas del EjeY ("Tensión [mV]")
        Dim SaveTransform As Drawing2D.Matrix = g.Transform
        g.RotateTransform(270)
        lSFm.LineAlignment = StringAlignment.Near
        lSFm.Alignment = StringAlignment.Center
        Text = m_LeyendaY & " " & UnidadToString(m_UnidadY)
        g.DrawString(Text, Preferencias.Fuente, SB, H / 2, -W, lSFm)
        g.Transform = SaveTransform
    End Sub
    ''' <summary>
    ''' Width of the Y-axis band: the widest division label plus the taller of the legend and unit
    ''' heights (the rotated legend's thickness) plus 2, but never less than AnchoEjeY.
    ''' </summary>
    Function GetEjeYWidth(ByVal g As Graphics) As Integer
        Dim Escala As Decimal = 2 * m_EjeYMax
        Dim Text As String
        Dim TxtWidth As Integer = 0
        For i As Integer = 0 To Preferencias.FdoDivisionesY
            Text = ValorToString(-m_EjeYMax + i * Escala / Preferencias.FdoDivisionesY, Escala, 3)
            TxtWidth = Math.Max(TxtWidth, g.MeasureString(Text, Preferencias.Fuente).Width)
        Next
        Dim TextHeight As Integer = g.MeasureString(m_LeyendaY, Preferencias.Fuente).Height
        Dim TextHeight2 As Integer = g.MeasureString(m_UnidadY, Preferencias.Fuente).Height
        Return Math.Max(2 + TxtWidth + Math.Max(TextHeight, TextHeight2), AnchoEjeY)
    End Function
    ''' <summary>
    ''' Draws dots at trigger times. t * Fs gives a fractional sample index counted from the first
    ''' sample. An integral index puts the dot on that sample; otherwise its X and Y are
    ''' interpolated between the samples on either side. Triggers whose neighbouring indices fall
    ''' outside the buffer are skipped.
    ''' </summary>
    Private Sub DibujarTriggers(ByVal g As Graphics, ByVal W As Single, ByVal H As Single, ByVal PuntosDibujados As Boolean)
        If m_Muestras Is Nothing Then Exit Sub
        If m_Muestras.Length <= 1 Then Exit Sub
        If m_TriggersVisible = False Then Exit Sub
        If m_Triggers Is Nothing Then Exit Sub
        If m_Triggers.Length = 0 Then Exit Sub

        Dim pX As Single = W / (m_EjeXMax - m_EjeXMin)
        Dim pY As Single = H / (2 * m_EjeYMax)
        Dim SB As New SolidBrush(Preferencias.ColorTrg)
        Dim X As Single
        Dim Y As Single
        Dim R As Single = 2
        ' The radius is 3 instead of 2 when DibujarFdo has drawn sample dots of radius 2.
        If PuntosDibujados Then R = 3
        Dim DeltaX As Double = (m_Xmax - m_Xmin) / (m_Muestras.Length - 1)
        For Each t As Single In m_Triggers
            Dim MinIdx As Integer = Math.Floor(t * m_Fs)
            Dim MaxIdx As Integer = Math.Ceiling(t * m_Fs)
            If MinIdx >= 0 And MinIdx < m_Muestras.Length And MaxIdx >= 0 And MaxIdx < m_Muestras.Length Then
                If MinIdx = MaxIdx Then
                    X = (m_Xmin + (MinIdx * DeltaX) - m_EjeXMin) * pX
                    Y = m_Muestras(MinIdx) * pY
                    If X > -3 And X < W + 3 And Y > -H And Y < H Then
                        g.FillEllipse(SB, X - R, Y - R, 2 * R, 2 * R)
                    End If
                Else
                    ' Example with Fs = 1000 and t = 0.0025: indices 2 and 3, at times 0.002 and
                    ' 0.003, fraction 0.5, so the dot sits at index 2.5, halfway between the two
                    ' sample values.
                    Dim tMin As Single = MinIdx / m_Fs
                    Dim tMax As Single = MaxIdx / m_Fs
                    Dim xTrigger As Single = MinIdx + (MaxIdx - MinIdx) * (t - tMin) / (tMax - tMin)
                    Dim yTrigger As Single = m_Muestras(MinIdx) + (m_Muestras(MaxIdx) - m_Muestras(MinIdx)) * (t - tMin) / (tMax - tMin)
                    X = (m_Xmin + (xTrigger * DeltaX) - m_EjeXMin) * pX
                    Y = yTrigger * pY
                    If X > -3 And X < W + 3 And Y > -H And Y < H Then
                        g.FillEllipse(SB, X - R, Y - R, 2 * R, 2 * R)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Draws the visible stretch of the waveform, then X-shaped markers where the periodic,
    ''' secondary and principal cursors meet it. Sets PuntosDibujados when individual sample dots
    ''' were drawn. On screen paints it also stores the cursor values and marker positions read by
    ''' SetTablas and the Actualizar routines.
    ''' </summary>
    Private Sub DibujarFdo(ByVal g As Graphics, ByVal W As Single, ByVal H As Single, ByRef PuntosDibujados As Boolean, ByVal Exportar As Boolean, ByVal Imprimir As Boolean)
        If m_Muestras Is Nothing Then Exit Sub
        If m_Muestras.Length <= 1 Then Exit Sub
        Dim pX As Single = W / (m_EjeXMax - m_EjeXMin)
        ' Scale factors: pX is pixels per X unit and pY pixels per Y unit, with EjeYMax at half
        ' the height. With EjeYMax = 10 and H = 200, pY = 10, and a sample of 5 sits 50 px above
        ' the centre line.
        Dim pY As Single = H / (2 * m_EjeYMax)
        Dim FdoColor As Color
        Dim FdoAnch As Single
        If m_FdoResaltada Then
            FdoColor = GetColorTrans(Preferencias.ColorFdoBold, Imprimir)
            FdoAnch = 2
        Else
            FdoColor = GetColorTrans(Preferencias.ColorFdo, Imprimir)
            FdoAnch = 0.2
        End If
        Dim FdoPen As New Pen(FdoColor, FdoAnch)
        ' Y is clamped to ten control heights either way, keeping far out-of-range samples at
        ' bounded coordinates while the clip hides them.
        Dim MaxPen As Single = 10 * Me.Height
        Dim MinPen As Single = -10 * Me.Height

        Dim DeltaX As Double = (m_Xmax - m_Xmin) / (m_Muestras.Length - 1)
        ' Index range of the visible samples. Floor and Ceiling include one sample beyond each
        ' edge of the window, so the line reaches the plot borders; both ends are then clamped to
        ' the buffer.
        Dim xMin As Integer = Math.Floor((m_EjeXMin - m_Xmin) / DeltaX)
        If xMin < 0 Then xMin = 0
        If xMin >= m_Muestras.Length Then xMin = m_Muestras.Length - 1
        Dim xMax As Integer = Math.Ceiling((m_EjeXMax - m_Xmin) / DeltaX)
        If xMax < 0 Then xMax = 0
        If xMax >= m_Muestras.Length Then xMax = m_Muestras.Length - 1

        ' One point per visible sample, with X measured from the plot's left edge.
        Dim Points(xMax - xMin) As PointF
        Dim i2 As Integer = 0
        For i As Integer = xMin To xMax
            Points(i2).X = (m_Xmin + (i * DeltaX) - m_EjeXMin) * pX
            Dim Y As Single = m_Muestras(i) * pY
            If Y > MaxPen Then
                Y = MaxPen
            End If
            If Y < MinPen Then
                Y = MinPen
            End If
            Points(i2).Y = Y
            i2 += 1
        Next

        'Dibujamos las muestras de la onda:
        If Points.Length < CANT_PUNTOS * 2 Then
            ' Up to 2 * CANT_PUNTOS points are drawn as one polyline.
            Try
                g.DrawLines(FdoPen, Points)
            Catch ex As Exception

            End Try
        Else
            ' Beyond that, points are grouped Mult at a time. Each group puts its highest point in
            ' the first half of NPoints and its lowest point in the second half, in reverse, so
            ' the array runs along the upper envelope left to right and back along the lower one,
            ' and is filled as a closed shape. 10,000 points give Mult = 4, 2,500 groups and 5,000
            ' outline points; group 0 writes NPoints(0) and NPoints(4999).
            Dim Mult As Integer = Math.Floor(Points.Length / CANT_PUNTOS)
            Dim Cant As Integer = Math.Ceiling(Points.Length / Mult)
            Dim NPoints(2 * Cant - 1) As PointF
            For x As Integer = 0 To Cant - 1
                Dim mIni As Integer = x * Mult
                Dim mFin As Integer = mIni + Mult
                Dim nFin As Integer = NPoints.Length - x - 1
                If mFin > Points.Length Then mFin = Points.Length
                NPoints(x) = Points(mIni)
                NPoints(nFin) = Points(mIni)
                For Y As Integer = mIni + 1 To mFin - 1
                    If Points(Y).Y > NPoints(x).Y Then
                        NPoints(x) = Points(Y)
                    End If
                    If Points(Y).Y < NPoints(nFin).Y Then
                        NPoints(nFin) = Points(Y)
                    End If
                Next
            Next
            ' The outline is stroked at 0.2 px even in bold mode.
            FdoPen.Width = 0.2
            g.FillClosedCurve(New SolidBrush(FdoColor), NPoints)
            g.DrawLines(FdoPen, NPoints)
        End If

        ' Individual samples get dots once there are more than 5 pixels per point, e.g. fewer than
        ' 80 visible samples in a 400-pixel plot.
        If Points.Length * 5 < W Then
            'A medida que se amplia el gráfico se dibujan los puntos.
            Dim R As Integer = 2
            Using Pincel As New SolidBrush(FdoPen.Color)
                For Each p As PointF In Points
                    g.FillEllipse(Pincel, p.X - R, p.Y - R, 2 * R, 2 * R)
                Next
            End Using
            PuntosDibujados = True
        End If

        'Dibujar cursor x ciclo periodico:
        If m_CursorPerdVisible Then
            For I As Integer = 0 To CURSOR_MAX_PERD - 1
                ' Each line's X is converted to the nearest sample index, so the marker sits on
                ' that sample rather than at the exact X.
                Dim X As Integer = (m_CursorPerdX + I * m_CursorPerdDelta - m_Xmin) / DeltaX
                If X >= 0 And X < m_Muestras.Length Then
                    Dim oX As Single = (m_Xmin + (X * DeltaX) - m_EjeXMin) * pX
                    Dim oY As Single = m_Muestras(X) * pY
                    If oY > MaxPen Then oY = MaxPen
                    If oY < MinPen Then oY = MinPen
                    If Not Exportar Then
                        ' Marker positions are turned back into control pixels. The centre line is
                        ' at m_GYmax - H / 2 and up is negative, so with m_GYmax = 300, H = 200
                        ' and oY = 50 the stored Y is 150.
                        m_CursorPerdPoscX(I) = m_GXmin + oX
                        m_CursorPerdPoscY(I) = m_GYmax - oY - H / 2
                    End If
                    If oX > -3 And oX < W + 3 And oY > -H And oY < H Then
                        FdoPen.Color = Preferencias.ColorCursorPerd
                        g.DrawLine(FdoPen, oX - 3, oY - 3, oX + 3, oY + 3)
                        g.DrawLine(FdoPen, oX - 3, oY + 3, oX + 3, oY - 3)
                    End If
                End If
            Next
        End If

        'Dibujar cursor secundario:
        If m_CursorSecdVisible And m_CursorSecdX >= m_EjeXMin And m_CursorSecdX <= m_EjeXMax Then
            ' The principal and secondary markers are updated only while the cursor is inside the
            ' window; otherwise the stored value and position keep the last ones computed.
            Dim X As Integer = (m_CursorSecdX - m_Xmin) / DeltaX
            If X >= 0 And X < m_Muestras.Length Then
                m_CursorSecdValor = m_Muestras(X)
                Dim oX As Single = (m_Xmin + (X * DeltaX) - m_EjeXMin) * pX
                Dim oY As Single = m_CursorSecdValor * pY
                If oY > MaxPen Then oY = MaxPen
                If oY < MinPen Then oY = MinPen
                If Not Exportar Then
                    m_CursorSecdPosX = m_GXmin + oX
                    m_CursorSecdPosY = m_GYmax - oY - H / 2
                End If
                If oX > -3 And oX < W + 3 And oY > -H And oY < H Then
                    FdoPen.Color = Preferencias.ColorCursorSecd
                    g.DrawLine(FdoPen, oX - 3, oY - 3, oX + 3, oY + 3)
                    g.DrawLine(FdoPen, oX - 3, oY + 3, oX + 3, oY - 3)
                End If
            End If
        End If
        'Dibujamos los cursores:
        'Cursor principal:
        If m_CursorPpalVisible And m_CursorPpalX >= m_EjeXMin And m_CursorPpalX <= m_EjeXMax Then
            Dim X As Integer = (m_CursorPpalX - m_Xmin) / DeltaX
            If X >= 0 And X < m_Muestras.Length Then
                m_CursorPpalValor = m_Muestras(X)
                Dim oX As Single = (m_Xmin + (X * DeltaX) - m_EjeXMin) * pX
                Dim oY As Single = m_CursorPpalValor * pY
                If oY > MaxPen Then oY = MaxPen
                If oY < MinPen Then oY = MinPen
                If Not Exportar Then
                    m_CursorPpalPosX = m_GXmin + oX
                    m_CursorPpalPosY = m_GYmax - oY - H / 2
                End If
                If oX > -3 And oX < W + 3 And oY > -H And oY < H Then
                    FdoPen.Color = Preferencias.ColorCursorPpal
                    g.DrawLine(FdoPen, oX - 3, oY - 3, oX + 3, oY + 3)
                    g.DrawLine(FdoPen, oX - 3, oY + 3, oX + 3, oY - 3)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Screen selector band in the centre-origin space, covering the full plot height from -H/2. It
    ''' is drawn after the waveform and triggers.
    ''' </summary>
    Private Sub DibujarSelector(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        If m_SelectorVisible = False Then Exit Sub
        Dim WF As Single = m_EjeXMax - m_EjeXMin
        Dim X1 As Single = (m_SelectorX1 - m_EjeXMin) * W / WF
        Dim X2 As Single = (m_SelectorX2 - m_EjeXMin) * W / WF
        If X2 > X1 Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorTransparente()), X1, -H / 2, X2 - X1, H)
        End If
        If X1 > X2 Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorTransparente()), X2, -H / 2, X1 - X2, H)
        End If
    End Sub
    ''' <summary>
    ''' Print version of the band, in the bottom-left-origin space and drawn before the grid.
    ''' </summary>
    Private Sub DibujarSelectorImp(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        If m_SelectorVisible = False Then Exit Sub
        Dim WF As Single = m_EjeXMax - m_EjeXMin
        Dim X1 As Single = (m_SelectorX1 - m_EjeXMin) * W / WF
        Dim X2 As Single = (m_SelectorX2 - m_EjeXMin) * W / WF
        If X2 > X1 Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorImpresion()), X1, -H, X2 - X1, H)
        End If
        If X1 > X2 Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorImpresion()), X2, -H, X1 - X2, H)
        End If
    End Sub
    ''' <summary>
    ''' Vertical lines for each cursor, from -H to H in centre-origin space so they run past both
    ''' edges and are cut by the clip. The principal is drawn last, on top, and lines outside the
    ''' window are not drawn.
    ''' </summary>
    Private Sub DibujarCursores(ByVal g As Graphics, ByVal W As Single, ByVal H As Single, ByVal Exportar As Boolean)
        Dim CursorPen As Pen
        'Dibujamos las curvas de cada cursor x ciclo periodico:
        If m_CursorPerdVisible Then
            CursorPen = New Pen(Preferencias.ColorCursorPerd, 0.2)
            CursorPen.DashStyle = Preferencias.EstiloCursorAux
            Try
                Dim X As Single = m_CursorPerdX
                For I As Integer = 0 To CURSOR_MAX_PERD - 1 'Cursor máximo
                    Dim PX As Integer = W * (X - m_EjeXMin) / (m_EjeXMax - m_EjeXMin)
                    If PX >= 0 And PX <= W Then
                        g.DrawLine(CursorPen, PX, -H, PX, H)
                    End If
                    X += m_CursorPerdDelta
                    CursorPen.DashStyle = Preferencias.EstiloCursorAux
                    ' All 50 line positions are stored, including those off the plot, so
                    ' ActualizarCursorPerd knows where to repaint next time.
                    If Not Exportar Then m_CursorPerdPosX(I) = PX + m_GXmin
                Next
            Catch ex As Exception

            End Try
        End If

        'Dibujamos la posición del cursor secundario:
        If m_CursorSecdVisible Then
            Dim X As Integer
            CursorPen = New Pen(Preferencias.ColorCursorSecd, 0.2)
            CursorPen.DashStyle = Preferencias.EstiloCursorAux
            Try
                X = W * (m_CursorSecdX - m_EjeXMin) / (m_EjeXMax - m_EjeXMin)
                If X >= 0 And X <= W Then
                    g.DrawLine(CursorPen, X, -H, X, H)
                End If
            Catch ex As Exception
            End Try
        End If

        'Dibujamos la posición del cursor principal:
        If m_CursorPpalVisible Then
            Dim X As Integer
            CursorPen = New Pen(Preferencias.ColorCursorPpal, 0.2)
            CursorPen.DashStyle = Preferencias.EstiloCursor
            Try
                X = W * (m_CursorPpalX - m_EjeXMin) / (m_EjeXMax - m_EjeXMin)
                If X >= 0 And X <= W Then
                    g.DrawLine(CursorPen, X, -H, X, H)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Tables are stacked downward from 2 pixels inside the plot's top-right corner, in the order
    ''' name, selector, cursors, periodic cursor; hidden tables take no space.
    ''' </summary>
    Private Sub DibujarTablas(ByVal g As Graphics, ByVal X As Single, ByVal Y As Single, ByVal Exportar As Boolean)
        'Preparacion de las tablas:
        SetTablas(g)
        Dim H As Integer = g.MeasureString("0", Preferencias.Fuente).Height
        Dim gX As Single = X - 2
        Dim gY As Single = Y + 2
        gY += DibujarTabla(m_RefNombre, g, gX, gY, H, Exportar)
        gY += DibujarTabla(m_RefSelector, g, gX, gY, H, Exportar)
        gY += DibujarTabla(m_RefCursores, g, gX, gY, H, Exportar)
        gY += DibujarTabla(m_RefCurPerd, g, gX, gY, H, Exportar)
    End Sub
    ''' <summary>
    ''' Returns the height used: the visible rows, the title row and a 5-pixel gap, or 0 for a
    ''' hidden table.
    ''' </summary>
    Private Function DibujarTabla(ByVal T As Tabla, ByVal g As Graphics, ByVal X As Single, ByVal Y As Single, ByVal Hf As Single, ByVal Exportar As Boolean) As Single
        If Not T.Visible Then Return 0
        Dim W As Integer = T.GetTotalWidth
        Dim H As Integer = T.GetFilasCount * Hf
        DibujarRecuadro(T, g, Hf, X, Y, W, H, Exportar)
        Return H + Hf + 5
    End Function
    ''' <summary>
    ''' Draws one table right-aligned at X. rC holds the cells below a title row of height Hfila,
    ''' and RecRef adds the title row and a 3-pixel border. Lines are drawn between visible rows and
    ''' between visible columns, and texts are centred in their cells. Hidden rows and columns take
    ''' no space.
    ''' </summary>
    Private Sub DibujarRecuadro(ByVal T As Tabla, ByVal g As Graphics, ByVal Hfila As Integer, ByVal X As Single, ByVal Y As Single, ByVal W As Single, ByVal H As Single, ByVal Exportar As Boolean)
        Dim LinePen As New Pen(Color.FromArgb(102, 102, 126), 1)
        Dim rC As New Rectangle(X - W - 3, Y + Hfila, W, H)
        Dim RecRef As New Rectangle(rC.Left - 3, rC.Top - Hfila, rC.Width + 6, rC.Height + Hfila + 3)
        g.FillRectangle(Brushes.White, RecRef)
        g.DrawRectangle(LinePen, RecRef)
        g.FillRectangle(Brushes.LightGray, rC.Left - 1, rC.Top - Hfila + 1, rC.Width + 3, Hfila - 1)
        g.DrawLine(New Pen(Color.FromArgb(200, 201, 216)), rC.Left - 2, rC.Top - Hfila + 1, rC.Left - 2, rC.Bottom - 1)
        g.DrawLine(New Pen(Color.FromArgb(200, 201, 216)), rC.Right + 2, rC.Top - Hfila + 1, rC.Right + 2, rC.Bottom - 1)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), rC.Left, rC.Top - 1, rC.Right, rC.Top - 1)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), rC.Left - 1, rC.Bottom + 1, rC.Right + 1, rC.Bottom + 1)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), rC.Left - 1, rC.Top, rC.Left - 1, rC.Bottom)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), rC.Right + 1, rC.Top, rC.Right + 1, rC.Bottom)
        g.DrawRectangle(Pens.LightGray, rC.Left - 2, rC.Top - 2, rC.Width + 4, rC.Height + 4)

        Dim LPen As New Pen(Preferencias.ColorDivisiones)
        Dim SB As New SolidBrush(Preferencias.ColorFuente)
        'Dibujar linea verticales y horizontales de la tabla
        Dim rY As Integer = rC.Top
        For i As Integer = 0 To T.GetFilasCount - 2
            rY += Hfila
            g.DrawLine(LPen, rC.Left, rY, rC.Right, rY)
        Next
        Dim rX As Integer = rC.Left
        For I As Integer = 0 To T.Columnas - 2
            If T.ColumnaVisibles(I) Then
                rX += T.GetColWidth(I)
                g.DrawLine(LPen, rX, rC.Top, rX, rC.Bottom)
            End If
        Next

        'Dibujar Textos:
        Dim SF As New StringFormat
        SF.Alignment = StringAlignment.Center
        SF.LineAlignment = StringAlignment.Center
        rX = rC.Left
        For I1 As Integer = 0 To T.Columnas - 1
            If T.ColumnaVisibles(I1) Then
                rY = rC.Top
                Dim AnchoCol As Integer = T.GetColWidth(I1)
                For I2 As Integer = 0 To T.Filas - 1
                    If T.FilaVisibles(I2) Then
                        g.DrawString(T.Texto(I2, I1), Preferencias.Fuente, SB, New RectangleF(rX, rY, AnchoCol, Hfila), SF)
                        rY += Hfila
                    End If
                Next
                rX += AnchoCol
            End If
        Next

        'Dibujar Titulo:
        If Not T.Titulo Is Nothing Then
            SF.LineAlignment = StringAlignment.Near
            g.DrawString(T.Titulo, Preferencias.Fuente, SB, rC.Left + rC.Width / 2, RecRef.Top, SF)
        End If

        ' The frame rectangle is stored only on screen paints. Hit tests and invalidation use it,
        ' so an export drawn at another size does not move them.
        If Not Exportar Then T.SetRec(RecRef.X, RecRef.Y, RecRef.Width, RecRef.Height)
    End Sub
    Private Function GetColorTrans(ByVal Clr As Color, ByVal Imprimir As Boolean) As Color
        If Imprimir Then
            Return Clr
        Else
            ' On screen the colour keeps its RGB but takes alpha &HB0 (176 of 255), so the curve
            ' is partly transparent; printing keeps the original colour.
            Return Color.FromArgb(Clr.ToArgb And &HFFFFFF Or &HB0000000)
        End If
    End Function
    Private Function GetColorOscuro(ByVal Clr As Color, ByVal Imprimir As Boolean) As Color
        Dim B As Single = Clr.GetBrightness / 2
        Dim R As Integer = Clr.R * 3 / 4
        Dim G As Integer = Clr.G * 3 / 4
        Dim B2 As Integer = Clr.B * 3 / 4
        If Imprimir Then
            Return Color.FromArgb(R, G, B2)
        Else
            Return Color.FromArgb(R << 16 Or G << 8 Or B2 Or &HD0000000)
        End If
    End Function
    ''' <summary>
    ''' Fills the four tables from the current state just before they are drawn and decides which
    ''' are visible. Value columns are sized from the axis maximum plus padding text rather than
    ''' from the current value, so their width stays the same as cursors move.
    ''' </summary>
    Private Sub SetTablas(ByVal g As Graphics)
        Dim WF As Single = m_EjeXMax - m_EjeXMin
        Dim WY As Single = 2 * m_EjeYMax
        'Tabla del nombre:
        If m_RefNombre(0, 0) Is Nothing OrElse m_RefNombre(0, 0).Length = 0 Then
            ' The name table appears only while the name is non-empty, sized to the wider of the
            ' name and the title.
            m_RefNombre.Visible = False
        Else
            m_RefNombre.Visible = True
            m_RefNombre.Width(0, 0) = CInt(Math.Max( _
                g.MeasureString(m_RefNombre(0, 0), Preferencias.Fuente).Width, _
                g.MeasureString(m_RefNombre.Titulo, Preferencias.Fuente).Width))
        End If
        'Tabla del selector:
        If m_SelectorVisible Then
            ' Selector rows hold the RMS over the band, then its start and its end.
            m_RefSelector.Visible = True
            m_RefSelector(0, 0) = TxtRms
            m_RefSelector(1, 0) = TxtDesde
            m_RefSelector(2, 0) = TxtHasta
            m_RefSelector(0, 1) = GetRmsString(m_SelectorX1, m_SelectorX2)
            m_RefSelector(1, 1) = ValorEjeXToString(m_SelectorX1, WF, 4) & " " & m_UnidadX
            m_RefSelector(2, 1) = ValorEjeXToString(m_SelectorX2, WF, 4) & " " & m_UnidadX
            m_RefSelector.Width(0, 0) = CInt(g.MeasureString(m_RefSelector(0, 0), Preferencias.Fuente).Width)
            m_RefSelector.Width(1, 0) = CInt(g.MeasureString(m_RefSelector(1, 0), Preferencias.Fuente).Width)
            m_RefSelector.Width(2, 0) = CInt(g.MeasureString(m_RefSelector(2, 0), Preferencias.Fuente).Width)
            m_RefSelector.Width(0, 1) = CInt(g.MeasureString(ValorToString(Math.Abs(m_EjeYMax), WY, 4) & "-  " & m_UnidadY, Preferencias.Fuente).Width)
            m_RefSelector.Width(1, 1) = CInt(g.MeasureString(ValorEjeXToString(m_EjeXMax, WF, 4) & "-  " & m_UnidadX, Preferencias.Fuente).Width)
            m_RefSelector.Width(2, 1) = m_RefSelector.Width(1, 1)
        Else
            m_RefSelector.Visible = False
        End If
        If m_CursorPpalVisible Or m_CursorSecdVisible Then
            ' In the cursor table, row 0 holds column headers and rows 1 to 3 hold the principal,
            ' the secondary and their difference (principal minus secondary, in both value and X).
            ' The label column shows only when both cursors are visible; with one cursor, only its
            ' value and X remain.
            m_RefCursores.Visible = True
            'Textos:
            m_RefCursores(0, 0) = ""
            m_RefCursores.Width(0, 0) = CInt(g.MeasureString(m_RefCursores(0, 0), Preferencias.Fuente).Width)
            m_RefCursores(0, 1) = TxtValor
            m_RefCursores.Width(0, 1) = CInt(g.MeasureString(m_RefCursores(0, 1), Preferencias.Fuente).Width)
            m_RefCursores(0, 2) = m_LeyendaX
            m_RefCursores.Width(0, 2) = CInt(g.MeasureString(m_RefCursores(0, 2), Preferencias.Fuente).Width)
            'Columnas visibles:
            m_RefCursores.ColumnaVisibles(0) = m_CursorPpalVisible And m_CursorSecdVisible
            Dim SizeYmax As Single = g.MeasureString(ValorToString(m_EjeYMax, WY, 4) & "-  " & m_UnidadY, Preferencias.Fuente).Width
            Dim SizeXmax As Single = g.MeasureString(ValorEjeXToString(m_EjeXMax, WF, 4) & "-  " & m_UnidadX, Preferencias.Fuente).Width
            If m_CursorPpalVisible Then
                'Visibles:
                m_RefCursores.FilaVisibles(1) = True
                'Textos:
                m_RefCursores(1, 0) = TxtPpal
                m_RefCursores.Width(1, 0) = CInt(g.MeasureString(m_RefCursores(1, 0), Preferencias.Fuente).Width)
                m_RefCursores(1, 1) = ValorToString(m_CursorPpalValor, WY, 4) & " " & m_UnidadY
                m_RefCursores.Width(1, 1) = CInt(SizeYmax)
                m_RefCursores(1, 2) = ValorEjeXToString(m_CursorPpalX, WF, 4) & " " & m_UnidadX
                m_RefCursores.Width(1, 2) = CInt(SizeXmax)
            Else
                m_RefCursores.FilaVisibles(1) = False
            End If
            If m_CursorSecdVisible Then
                'Visibles:
                m_RefCursores.FilaVisibles(2) = True
                'Textos:
                m_RefCursores(2, 0) = TxtSec
                m_RefCursores.Width(2, 0) = CInt(g.MeasureString(m_RefCursores(2, 0), Preferencias.Fuente).Width)
                m_RefCursores(2, 1) = ValorToString(m_CursorSecdValor, WY, 4) & " " & m_UnidadY
                m_RefCursores.Width(2, 1) = CInt(SizeYmax)
                m_RefCursores(2, 2) = ValorEjeXToString(m_CursorSecdX, WF, 4) & " " & m_UnidadX
                m_RefCursores.Width(2, 2) = CInt(SizeXmax)
            Else
                m_RefCursores.FilaVisibles(2) = False
            End If
            If m_CursorPpalVisible And m_CursorSecdVisible Then
                'Visibles:
                m_RefCursores.FilaVisibles(3) = True
                'Textos:
                m_RefCursores(3, 0) = TxtDif
                m_RefCursores.Width(3, 0) = CInt(g.MeasureString(m_RefCursores(3, 0), Preferencias.Fuente).Width)
                m_RefCursores(3, 1) = ValorToString(m_CursorPpalValor - m_CursorSecdValor, WY, 4) & " " & m_UnidadY
                m_RefCursores.Width(3, 1) = CInt(SizeYmax)
                m_RefCursores(3, 2) = ValorEjeXToString(m_CursorPpalX - m_CursorSecdX, WF, 4) & " " & m_UnidadX
                m_RefCursores.Width(3, 2) = CInt(SizeXmax)
            Else
                m_RefCursores.FilaVisibles(3) = False
            End If
        Else
            m_RefCursores.Visible = False
        End If
        If m_CursorPerdVisible Then
            ' The periodic table shows the spacing between lines and the frequency derived from
            ' it. The frequency column is sized for the text 10000 Hz.
            m_RefCurPerd.Visible = True
            m_RefCurPerd(0, 0) = TxtDelta
            m_RefCurPerd(1, 0) = TxtFrec
            m_RefCurPerd(0, 1) = ValorEjeXToString(m_CursorPerdDelta, WF, 4) & " " & m_UnidadX
            m_RefCurPerd(1, 1) = GetFrecString()
            m_RefCurPerd.Width(0, 0) = CInt(g.MeasureString(m_RefCurPerd(0, 0), Preferencias.Fuente).Width)
            m_RefCurPerd.Width(1, 0) = CInt(g.MeasureString(m_RefCurPerd(1, 0), Preferencias.Fuente).Width)
            m_RefCurPerd.Width(0, 1) = CInt(g.MeasureString(ValorEjeXToString(m_EjeXMax, WF, 4) & "-  " & m_UnidadX, Preferencias.Fuente).Width)
            m_RefCurPerd.Width(1, 1) = CInt(g.MeasureString("10000 Hz", Preferencias.Fuente).Width)
        Else
            m_RefCurPerd.Visible = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' X values and their scale are both multiplied by KUnidadX before formatting, so the rounding
    ''' follows the displayed unit.
    ''' </summary>
    Private Function ValorEjeXToString(ByVal Valor As Decimal, ByVal Escala As Decimal, ByVal DigSig As Integer) As String
        Escala *= m_KUnidadX
        Valor *= m_KUnidadX
        Return ValorToString(Valor, Escala, DigSig)
    End Function
    ''' <summary>
    ''' Wraps a unit in brackets. Nothing stays Nothing, so a legend without a unit ends with just a
    ''' space.
    ''' </summary>
    Private Function UnidadToString(ByVal Unidad As String) As String
        If Unidad Is Nothing Then Return Nothing
        Return "[" & Unidad & "]"
    End Function
    ''' <summary>
    ''' Rounds Valor to the coarsest power of ten that still leaves DigSig digits across Escala.
    ''' Escala 20 with 3 digits gives a step of 0.1 (the first power of ten at or above 0.02), so
    ''' 3.14159 becomes 31, then 3.1. In Decimal, 31 * 0.1 is exactly 3.1. Math.Round on a Decimal
    ''' rounds halves to even.
    ''' </summary>
    Private Function ValorToString(ByVal Valor As Decimal, ByVal Escala As Decimal, ByVal DigSig As Integer) As String
        Dim Cota As Decimal = GetCota(Escala / (10 ^ DigSig))
        Valor /= Cota
        Valor = Math.Round(Valor, 0)
        Valor *= Cota
        Return Valor.ToString
    End Function
    ''' <summary>
    ''' Returns the first power of ten from 1e-8 to 1e8 that is at least Escala; a larger Escala
    ''' falls back to 0.01.
    ''' </summary>
    Private Function GetCota(ByVal Escala As Decimal) As Decimal
        For i As Integer = -8 To 8
            Dim Cota As Decimal = Math.Pow(10, i)
            If Cota >= Escala Then Return Cota
        Next
        Return 0.01
    End Function

#Region "Calculo de rms y PAP"

    ''' <summary>
    ''' RMS over the samples whose X lies within X1..X2; Ceiling and Floor keep only samples inside.
    ''' With the first X at 0, spacing 0.001, X1 = 0.0015 and X2 = 0.0042, samples 2 to 4 are used
    ''' and the sum of squares is divided by 3. Fewer than two samples in the band give the dashed
    ''' placeholder.
    ''' </summary>
    Private Function GetRmsString(ByVal X1 As Single, ByVal X2 As Single) As String
        If m_Muestras Is Nothing Then Return "--- " & m_UnidadY
        If m_Muestras.Length = 0 Then Return "--- " & m_UnidadY
        Dim Rms As Double = 0
        Dim DeltaX As Double = (m_Xmax - m_Xmin) / (m_Muestras.Length - 1)
        Dim xMin As Integer = Math.Ceiling((X1 - m_Xmin) / DeltaX)
        If xMin < 0 Then xMin = 0
        If xMin >= m_Muestras.Length Then xMin = m_Muestras.Length - 1
        Dim xMax As Integer = Math.Floor((X2 - m_Xmin) / DeltaX)
        If xMax < 0 Then xMax = 0
        If xMax >= m_Muestras.Length Then xMax = m_Muestras.Length - 1
        If xMax <= xMin Then Return "--- " & m_UnidadY
        For i As Integer = xMin To xMax
            Rms += (m_Muestras(i) ^ 2)
        Next
        Return ValorToString(Math.Sqrt(Rms / (xMax - xMin + 1)), 2 * m_EjeYMax, 4) & " " & m_UnidadY
    End Function
    ''' <summary>
    ''' RMS of the whole buffer, not just the visible window. Returns -1 with no samples, which the
    ''' &gt; 0 test in DibujarEjeX hides.
    ''' </summary>
    Private Function GetValorRms() As Single
        If m_Muestras Is Nothing Then Return -1
        If m_Muestras.Length = 0 Then Return -1
        Dim Rms As Double = 0
        For i As Integer = 0 To m_Muestras.Length - 1
            Rms += (m_Muestras(i) ^ 2)
        Next
        Return Math.Sqrt(Rms / m_Muestras.Length)
    End Function
    ''' <summary>
    ''' Largest signed sample, via LINQ, rather than the largest magnitude. When no sample is
    ''' positive the result fails the &gt; 0 test in DibujarEjeX and is not shown.
    ''' </summary>
    Private Function GetValorMaximo() As Single
        If m_Muestras Is Nothing Then Return -1
        If m_Muestras.Length = 0 Then Return -1
        Return Enumerable.Max(m_Muestras)
    End Function

#End Region

#Region "Cursor Períodico"
    'Cursor periodico
    Private Function GetFrecString() As String
        ' Frequency of the periodic cursor: spacing / DeltaX is the period in samples, and Fs
        ' divided by that is the frequency. With Fs = 10000, DeltaX = 0.0001 and a spacing of
        ' 0.02, 200 samples per period give 50 Hz. Fewer than 5 samples, or a spacing or Fs that
        ' is not positive, give the placeholder.
        If m_Muestras Is Nothing Then Return "--.-- Hz"
        If m_Muestras.Length < 5 Then Return "--.-- Hz"
        If m_CursorPerdDelta <= 0 Then Return "--.-- Hz"
        If m_Fs <= 0 Then Return "--.-- Hz"
        Dim Frec As Single = (m_Fs * GetDeltaX()) / m_CursorPerdDelta
        ' Decimals shrink as the value grows, and kHz and MHz take over, keeping five to six
        ' significant digits: 1234.567 Hz shows as 1234.6 Hz and 12345.6 Hz as 12.346 kHz.
        If Frec < 100 Then Return Math.Round(Frec, 3).ToString & " Hz"
        If Frec < 1000 Then Return Math.Round(Frec, 2).ToString & " Hz"
        If Frec < 10000 Then Return Math.Round(Frec, 1).ToString & " Hz"
        If Frec < 100000 Then Return Math.Round(Frec / 1000, 3).ToString & " kHz"
        If Frec < 1000000 Then Return Math.Round(Frec / 1000, 2).ToString & " kHz"
        If Frec < 10000000 Then Return Math.Round(Frec / 1000, 1).ToString & " kHz"
        Return Math.Round(Frec / 1000000, 3).ToString & " MHz"
    End Function
    Private Function SetCursorPerd() As Boolean
        If m_Triggers Is Nothing Then Return False
        Dim DeltaX As Single = GetDeltaX()
        Dim t As Single
        For i As Integer = 0 To m_Triggers.Length - 2
            ' Trigger time to X: t * Fs is a sample index, and multiplying by DeltaX and adding
            ' the first sample's X gives its position.
            t = m_Xmin + (m_Triggers(i) * m_Fs * DeltaX)
            If t >= m_EjeXMin Then
                For ii As Integer = Math.Min(i + CURSOR_MAX_PERD, m_Triggers.Length) - 1 To i + 1 Step -1
                    Dim tf As Single = m_Xmin + (m_Triggers(ii) * m_Fs * DeltaX)
                    If tf <= m_EjeXMax Then
                        m_CursorPerdX = t
                        m_CursorPerdDelta = (tf - t) / (ii - i)
                        Return True
                    End If
                Next
                Return False
            End If
        Next
        Return False
    End Function

#End Region

#Region "Tablas"

    ''' <summary>
    ''' A small grid of cell texts with a measured width per cell, visibility per row and per
    ''' column, a title, and the screen rectangle from the last paint. The default indexer lets
    ''' T(fila, columna) read or write a cell.
    ''' </summary>
    Private Class Tabla
        Private m_Fil As Integer
        Private m_Col As Integer
        Private m_Visible As Boolean = False
        Private m_Textos(,) As String
        Private m_FilasVisibles() As Boolean
        Private m_ColumnasVisibles() As Boolean
        Private m_Width(,) As Integer
        Private m_Rec As Rectangle = New Rectangle
        Private m_Titulo As String

        ''' <summary>
        ''' All rows and columns start visible and the table itself hidden; SetTablas decides
        ''' visibility on every paint.
        ''' </summary>
        Public Sub New(ByVal Fil As Integer, ByVal Col As Integer)
            m_Fil = Fil
            m_Col = Col
            ReDim m_Textos(m_Fil - 1, m_Col - 1)
            ReDim m_Width(m_Fil - 1, m_Col - 1)
            ReDim m_FilasVisibles(m_Fil - 1)
            ReDim m_ColumnasVisibles(m_Col - 1)
            For i As Integer = 0 To m_FilasVisibles.Length - 1
                m_FilasVisibles(i) = True
            Next
            For i As Integer = 0 To m_ColumnasVisibles.Length - 1
                m_ColumnasVisibles(i) = True
            Next
        End Sub

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal Value As Boolean)
                m_Visible = Value
            End Set
        End Property
        Public Property Titulo() As String
            Get
                Return m_Titulo
            End Get
            Set(ByVal Value As String)
                m_Titulo = Value
            End Set
        End Property
        Default Public Property Texto(ByVal Fila As Integer, ByVal Columna As Integer) As String
            Get
                Return m_Textos(Fila, Columna)
            End Get
            Set(ByVal Value As String)
                m_Textos(Fila, Columna) = Value
            End Set
        End Property
        Public Property FilaVisibles(ByVal Fila As Integer) As Boolean
            Get
                Return m_FilasVisibles(Fila)
            End Get
            Set(ByVal Value As Boolean)
                m_FilasVisibles(Fila) = Value
            End Set
        End Property
        Public Property ColumnaVisibles(ByVal Columna As Integer) As Boolean
            Get
                Return m_ColumnasVisibles(Columna)
            End Get
            Set(ByVal Value As Boolean)
                m_ColumnasVisibles(Columna) = Value
            End Set
        End Property
        Public Property Width(ByVal Fila As Integer, ByVal Columna As Integer) As Integer
            Get
                Return m_Width(Fila, Columna)
            End Get
            Set(ByVal Value As Integer)
                m_Width(Fila, Columna) = Value
            End Set
        End Property
        Public ReadOnly Property Filas() As Integer
            Get
                Return m_Fil
            End Get
        End Property
        Public ReadOnly Property Columnas() As Integer
            Get
                Return m_Col
            End Get
        End Property
        Public ReadOnly Property Rec() As Rectangle
            Get
                Return m_Rec
            End Get
        End Property

        Public Function GetFilasCount() As Integer
            Dim Cant As Integer = 0
            For Each Vis As Boolean In m_FilasVisibles
                If Vis Then Cant += 1
            Next
            Return Cant
        End Function
        ''' <summary>
        ''' A column is as wide as its widest cell among visible rows, plus 5 pixels of padding; a
        ''' hidden column is 0 wide.
        ''' </summary>
        Public Function GetColWidth(ByVal Columna As Integer) As Integer
            If Not m_ColumnasVisibles(Columna) Then Return 0
            Dim Max As Integer = 0
            For Fila As Integer = 0 To m_Fil - 1
                If m_FilasVisibles(Fila) Then
                    Max = Math.Max(Max, m_Width(Fila, Columna))
                End If
            Next
            Return Max + 5
        End Function
        Public Function GetTotalWidth() As Integer
            Dim Total As Integer = 0
            For Columna As Integer = 0 To m_Col - 1
                Total += GetColWidth(Columna)
            Next
            Return Total
        End Function
        Public Sub SetRec(ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer)
            m_Rec.X = X
            m_Rec.Y = Y
            m_Rec.Width = W
            m_Rec.Height = H
        End Sub
        ''' <summary>
        ''' Hit test against the last painted frame, edges included. A hidden table never matches,
        ''' even while its old rectangle is still stored.
        ''' </summary>
        Public Function RecInside(ByVal X As Integer, ByVal Y As Integer) As Boolean
            If Not m_Visible Then Return False
            If X < Rec.Left Then Return False
            If X > Rec.Right Then Return False
            If Y < Rec.Top Then Return False
            If Y > Rec.Bottom Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Emits RTF table rows. First comes a title row with one bordered, bold, centred cell
        ''' shaded with colour 1 of the document's colour table. Then each visible row gets one
        ''' bordered cell per visible column. Cell right edges are given in RTF units, at 10 per
        ''' pixel of width plus 200 per column.
        ''' </summary>
        Public Function GetRTFString() As String
            Dim Texto As String = "\fs16\trowd\trgaph0\trleft0\trrh0"
            ' The title cell's width adds 200 for every column, hidden or not, while the data rows
            ' add it only for visible columns.
            Dim AnchoTotal As Integer = 10 * GetTotalWidth() + 200 * m_Col
            Texto = Texto & "\clbrdrt\brdrs \clbrdrl\brdrs \clbrdrb\brdrs \clbrdrr\brdrs \cellx" & AnchoTotal.ToString
            Texto = Texto & "\pard\intbl\qc\b\cbpat1 " & m_Titulo & "  \b0\cell"
            Texto &= "\pard\intbl\row"
            For Fila As Integer = 0 To m_Fil - 1
                If m_FilasVisibles(Fila) Then
                    Texto &= "\trowd\trgaph0\trleft0\trrh0"
                    Dim Pos As Integer = 0
                    For Columna As Integer = 0 To m_Col - 1
                        If m_ColumnasVisibles(Columna) Then
                            Pos += 10 * GetColWidth(Columna) + 200
                            Texto = Texto & "\clbrdrt\brdrs \clbrdrl\brdrs \clbrdrb\brdrs \clbrdrr\brdrs \cellx" & Pos.ToString
                        End If
                    Next
                    For Columna As Integer = 0 To m_Col - 1
                        If m_ColumnasVisibles(Columna) Then
                            Texto = Texto & "\pard\intbl\qc " & m_Textos(Fila, Columna) & "\cell"
                        End If
                    Next
                    Texto &= "\pard\intbl\row"
                End If
            Next
            Return Texto
        End Function
    End Class

#End Region

#Region "Enumeraciones"

    ''' <summary>
    ''' Values taken by MousePosicion after each mouse press, move or release.
    ''' </summary>
    Public Enum EMousePlace
        EjeX
        EjeY
        Grafico
        Referencia
        None
    End Enum

    Public Enum EValorCart
        Rms
        Pap
    End Enum

#End Region

End Class
