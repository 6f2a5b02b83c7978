<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class DEspectro
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base control is disposed even if disposing the components
        ' throws.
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
        components = New System.ComponentModel.Container()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font

    End Sub

    Public Sub New()
        InitializeComponent()
        ' UserPaint with AllPaintingInWmPaint skips the separate background erase, and
        ' DoubleBuffer draws off screen first, which keeps the plot from flickering on redraw.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
    End Sub

#Region " Clipboard "

    ''' <summary>
    ''' These user32 calls have to run in the order OpenClipboard, EmptyClipboard, SetClipboardData,
    ''' CloseClipboard. Until CloseClipboard runs, other applications cannot use the clipboard.
    ''' </summary>
    Private Declare Function SetClipboardData Lib "user32" (ByVal wFormat As Integer, ByVal hMem As IntPtr) As IntPtr
    Private Declare Function EmptyClipboard Lib "user32" () As Integer
    Private Declare Function CloseClipboard Lib "user32" () As Integer
    Private Declare Function OpenClipboard Lib "user32" (ByVal hwnd As IntPtr) As Integer

#End Region


#Region " Propiedades de Display "

    'Márgenes (del Control)
    Private m_Margen As Integer = 5
    ''' <summary>
    ''' Setting the margin does not repaint; it takes effect on the next draw.
    ''' </summary>
    Public Property Margen() As Integer
        Get
            Return m_Margen
        End Get
        Set(ByVal Value As Integer)
            m_Margen = Value
        End Set
    End Property

    Private m_MousePosicion As EMousePlace
    Public ReadOnly Property MousePosicion() As EMousePlace
        Get
            Return m_MousePosicion
        End Get
    End Property

    ''' <summary>
    ''' These title properties hold no state of their own; they read and write the Titulo of the
    ''' matching report table.
    ''' </summary>
    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefGeneral() As String
        Get
            Return m_RefNombre.Titulo
        End Get
        Set(ByVal value As String)
            m_RefNombre.Titulo = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefCursor() As String
        Get
            Return m_RefCursor.Titulo
        End Get
        Set(ByVal value As String)
            m_RefCursor.Titulo = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefEtiquetas() As String
        Get
            Return m_RefEtiquetas.Titulo
        End Get
        Set(ByVal value As String)
            m_RefEtiquetas.Titulo = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefCursorArm() As String
        Get
            Return m_RefCursorArm.Titulo
        End Get
        Set(ByVal value As String)
            m_RefCursorArm.Titulo = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefCursorBandas() As String
        Get
            Return m_RefCursorBnd.Titulo
        End Get
        Set(ByVal value As String)
            m_RefCursorBnd.Titulo = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefCursorPicos() As String
        Get
            Return m_RefCursorPic.Titulo
        End Get
        Set(ByVal value As String)
            m_RefCursorPic.Titulo = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)> _
    Public Property TituloRefSelector() As String
        Get
            Return m_RefSelector.Titulo
        End Get
        Set(ByVal value As String)
            m_RefSelector.Titulo = value
        End Set
    End Property
#End Region

#Region " Propiedades de Diagrama "

    'Unidades de Frecuecia
    Dim m_UnidadF As UndFrec

    Public Event UnidadDeFrecuenciaChanged As UnidadDeFrecuenciaChangedEventHandler
    ''' <summary>Devuelve o define la unidades del eje de frecuencia.</summary>
    Public Property UnidadF() As UndFrec
        Get
            Return m_UnidadF
        End Get
        Set(ByVal Value As UndFrec)
            ' Assigning the current value returns early, so a handler that writes the value back
            ' does not raise the event again.
            If Value = m_UnidadF Then
                Exit Property
            End If
            m_UnidadF = Value
            RaiseEvent UnidadDeFrecuenciaChanged()
            Refresh()
        End Set
    End Property

    'Unidades de Magnitud
    Dim m_UnidadY As String
    ''' <summary>Devuelve o define la unidad del eje Y.</summary>
    <System.ComponentModel.Localizable(True)> _
    Public Property UnidadY() As String
        Get
            Return m_UnidadY
        End Get
        Set(ByVal Value As String)
            ' No event and no repaint, so the new unit appears on the next draw.
            m_UnidadY = Value
        End Set
    End Property

    'Escala del eje de magnitud
    Dim m_LeyendaY As String 'Leyenda para el Eje Y
    Dim m_EjeYMax As Single = 10 ' Valor en eje de las magnitudes
    ''' <summary>
    ''' These are exponents, not amplitudes: the default logarithmic axis spans 10^-2 to 10^2, that
    ''' is 0.01 to 100.
    ''' </summary>
    Dim m_EjeYLogMax As Integer = 2 'Valor logarítmico del eje Y
    Dim m_EjeYLogMin As Integer = -2
    ''' <summary>
    ''' The default frequency span is 0 to 10000 Hz.
    ''' </summary>
    Dim m_Fsup As Single = 10000 'Valor en Hz de la Frecuencia Superior e Inferior del grafico 
    Dim m_Finf As Single = 0
    Dim m_OrdenVisible As Boolean 'Define si el orden es visible.
    Dim m_EscalaAmp As EscAmp

    Public Event EscalaDeAmplitudChanged As EscalaDeAmplitudChangedEventHandler   'Evento lanzado cuando cambia la escala.
    Public Event OnFrecSupChanged As OnFrecSupChangedEventHandler         'Evento lanzado cuando cambia la frecuencia superior.
    Public Event OnFrecInfChanged As OnFrecInfChangedEventHandler         'Evento lanzado cuando cambia la frecuencia inferior.
    Public Event OnEjeYChanged As OnEjeYChangedEventHandler            'Evento lanzado cuando cambia la escala del eje Y.
    Public Event OrdenVisibleChanged As OrdenVisibleChangedEventHandler      'Evento lanzado cuando cambia la visibilidad del orden.

    ''' <summary>Devuelve o define la escala de amplitud.</summary>
    Public Property EscalaAmp() As EscAmp
        Get
            Return m_EscalaAmp
        End Get
        Set(ByVal Value As EscAmp)
            ' Same early return, so an unchanged scale raises no event and causes no repaint.
            If Value = m_EscalaAmp Then
                Exit Property
            End If
            m_EscalaAmp = Value
            RaiseEvent EscalaDeAmplitudChanged()
            Refresh()
        End Set
    End Property

    ''' <summary>Devuelve o define la leyenda del eje Y.</summary>
    <System.ComponentModel.Localizable(True)> _
    Public Property LeyendaY() As String
        Get
            Return m_LeyendaY
        End Get
        Set(ByVal Value As String)
            m_LeyendaY = Value
        End Set
    End Property

    ''' <summary>Devuelve o define si el orden es visible.</summary>
    Public Property OrdenVisible() As Boolean
        Get
            Return m_OrdenVisible
        End Get
        Set(ByVal Value As Boolean)
            If m_OrdenVisible <> Value Then
                m_OrdenVisible = Value
                RaiseEvent OrdenVisibleChanged()
                Refresh()
            End If
        End Set
    End Property

    Public Property EjeYMax() As Single
        Get
            Return m_EjeYMax
        End Get
        Set(ByVal Value As Single)
            If m_EjeYMax <> Value Then
                m_EjeYMax = Value
                RaiseEvent OnEjeYChanged()
                ' The event is raised whatever the scale, but a repaint is needed only when the
                ' linear axis is the one drawn.
                If m_EscalaAmp = EscAmp.Lineal Then Refresh()
            End If
        End Set
    End Property

    Public Property EjeYLogMax() As Decimal
        Get
            ' Reading back gives a whole power of ten, not the value that was assigned.
            Return 10 ^ m_EjeYLogMax
        End Get
        Set(ByVal Value As Decimal)
            ' Stores only the decade exponent, rounded up so the top of the axis never sits below
            ' the value. For example, 250 gives log10 2.4, so the exponent is 3 and the getter
            ' returns 1000. A value of zero or less has no finite logarithm, which is why
            ' AjustarEjeY clamps before assigning.
            Dim v As Integer = CInt(Math.Ceiling(Math.Log10(Value)))
            If m_EjeYLogMax <> v Then
                m_EjeYLogMax = v
                RaiseEvent OnEjeYChanged()
                ' Only the logarithmic view uses the exponent, so the linear view is not redrawn.
                If m_EscalaAmp = EscAmp.Logaritmica Then Refresh()
            End If
        End Set
    End Property

    Public Property EjeYLogMin() As Decimal
        Get
            Return 10 ^ m_EjeYLogMin
        End Get
        Set(ByVal Value As Decimal)
            ' Rounded down here instead, so the bottom decade never sits above the value. For
            ' example, 0.035 gives log10 -1.46, so the exponent is -2 and it reads back as 0.01.
            Dim v As Integer = CInt(Math.Floor(Math.Log10(Value)))
            If m_EjeYLogMin <> v Then
                m_EjeYLogMin = v
                RaiseEvent OnEjeYChanged()
                If m_EscalaAmp = EscAmp.Logaritmica Then Refresh()
            End If
        End Set
    End Property

    'Frecuencia
    ''' <summary>
    '''  Devuelve o define la frecuencia superior.
    ''' </summary>
    ''' <value>Pasar la frecuencia superior en Hz</value>
    Public Property FrecSup() As Single
        Get
            Return m_Fsup
        End Get
        Set(ByVal Value As Single)
            ' Callers keep FrecInf below FrecSup; neither setter compares the two limits.
            If m_Fsup <> Value Then
                m_Fsup = Value
                RaiseEvent OnFrecSupChanged()
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    '''  Devuelve o define la frecuencia inferior.
    ''' </summary>
    ''' <value>Pasar la frecuencia inferior en Hz</value>
    Public Property FrecInf() As Single
        Get
            Return m_Finf
        End Get
        Set(ByVal Value As Single)
            If m_Finf <> Value Then
                m_Finf = Value
                RaiseEvent OnFrecInfChanged()
                Refresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ajusta la escala del eje Y a la amplitud máximo.
    ''' </summary>
    Public Sub AjustarEjeY()

        ' With no measured lines and no visible reference, the axis is left untouched.
        If m_Lineas IsNot Nothing AndAlso m_Lineas.Length > 0 Then

            Dim Max As Single = m_LineaMax
            Dim Min As Single = m_LineaMin

            If m_RefLineas IsNot Nothing AndAlso m_RefLineas.Length > 0 AndAlso m_RefVisible Then
                ' Reference values of zero or less are ignored; a larger positive reference
                ' maximum, or a smaller positive minimum, widens the axis so both traces fit.
                If m_RefMax > 0 And m_RefMax > Max Then Max = m_RefMax
                If m_RefMin > 0 And m_RefMin < Min Then Min = m_RefMin
            End If

            Me.EjeYMax = SetEscala125(Max)
            ' The floors keep Log10 finite and keep the top decade above the bottom one even for
            ' an all-zero spectrum: 1E-5 gives exponent -5 and 1E-6 gives -6.
            Me.EjeYLogMax = Math.Max(0.00001!, Max)
            Me.EjeYLogMin = Math.Max(0.000001!, Min)
            ' The setters repaint only when their value changed and their scale is the one shown,
            ' so this final Refresh makes sure the control is redrawn in every case.
            Refresh()

        ElseIf m_RefLineas IsNot Nothing AndAlso m_RefLineas.Length > 0 AndAlso m_RefVisible Then
            Dim Max As Single = m_RefMax
            Dim Min As Single = m_RefMin

            Me.EjeYMax = SetEscala125(Max)
            Me.EjeYLogMax = Math.Max(0.00001!, Max)
            Me.EjeYLogMin = Math.Max(0.000001!, Min)
            Refresh()
        End If

    End Sub


    ''' <summary>
    ''' Sets the frequency axis to run from 0 to the highest frequency of the measured spectrum, or
    ''' of the visible reference when that reaches higher. Does nothing when neither spectrum has
    ''' lines.
    ''' </summary>
    Public Sub AjustarEjeF()

        If m_Lineas IsNot Nothing AndAlso m_Lineas.Length > 0 Then

            ' Each setter raises its own event and repaints, so handlers see FrecInf at 0 before
            ' FrecSup moves.
            FrecInf = 0
            If m_RefLineas IsNot Nothing AndAlso m_RefLineas.Length > 0 AndAlso m_RefVisible Then
                ' With a visible reference the span covers whichever spectrum reaches higher.
                FrecSup = Math.Max(m_Fmax, m_RefFmax)
            Else
                FrecSup = m_Fmax
            End If
            Refresh()

        ElseIf m_RefLineas IsNot Nothing AndAlso m_RefLineas.Length > 0 AndAlso m_RefVisible Then

            FrecInf = 0
            FrecSup = m_RefFmax
            Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Indica si es posible ajustar la escala del eje Y a la amplitud máximo.
    ''' </summary>
    Public Function AjustarEjeYEnable() As Boolean


        If m_Lineas IsNot Nothing AndAlso m_Lineas.Length > 0 Then

            Dim Max As Single = m_LineaMax
            Dim Min As Single = m_LineaMin

            If m_RefLineas IsNot Nothing AndAlso m_RefLineas.Length > 0 AndAlso m_RefVisible Then
                If m_RefMax > 0 And m_RefMax > Max Then Max = m_RefMax
                If m_RefMin > 0 And m_RefMin < Min Then Min = m_RefMin
            End If

            ' Only the scale currently shown is checked, so the other axis may still differ while
            ' this returns False.
            Select Case Me.m_EscalaAmp
                Case EscAmp.Lineal
                    ' These comparisons mirror the values AjustarEjeY assigns, so a change to
                    ' either method must be made in both or the enable state will not match what
                    ' the adjustment does.
                    If Me.m_EjeYMax <> SetEscala125(Max) Then Return True
                Case Else
                    If Me.m_EjeYLogMax <> Math.Ceiling(Math.Log10(Math.Max(0.00001, Max))) Then Return True
                    If Me.m_EjeYLogMin <> Math.Floor(Math.Log10(Math.Max(0.000001, Min))) Then Return True
            End Select

        ElseIf m_RefLineas IsNot Nothing AndAlso m_RefLineas.Length > 0 AndAlso m_RefVisible Then
            Dim Max As Single = m_RefMax
            Dim Min As Single = m_RefMin

            Select Case Me.m_EscalaAmp
                Case EscAmp.Lineal
                    If Me.m_EjeYMax <> SetEscala125(Max) Then Return True
                Case Else
                    If Me.m_EjeYLogMax <> Math.Ceiling(Math.Log10(Math.Max(0.00001, Max))) Then Return True
                    If Me.m_EjeYLogMin <> Math.Floor(Math.Log10(Math.Max(0.000001, Min))) Then Return True
            End Select
        End If
        Return False

    End Function

    Public Function AjustarEjeFEnable() As Boolean

        If m_Lineas IsNot Nothing AndAlso m_Lineas.Length > 0 Then
            ' True when the axis is anywhere other than 0 to m_Fmax; only the measured spectrum is
            ' considered here.
            If Me.FrecSup <> Me.m_Fmax OrElse Me.FrecInf <> 0 Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region " Propiedades de Apariencia "

    'Ancho de la Escala.
    Dim m_Wesc As Integer = 0

    ''' <summary>Ancho de la escala del diagrama.</summary>
    <System.ComponentModel.Localizable(True)> _
    Public Property AnchoEscala() As Integer
        Get
            Return m_Wesc
        End Get
        Set(ByVal Value As Integer)
            m_Wesc = Value
        End Set
    End Property

    Dim _AnchoEscalaFijo As Boolean
    ''' <summary>Ancho de la escala del diagrama.</summary>
    <System.ComponentModel.Localizable(True)> _
    Public Property AnchoEscalaFijo() As Boolean
        Get
            Return _AnchoEscalaFijo
        End Get
        Set(ByVal Value As Boolean)
            _AnchoEscalaFijo = Value
        End Set
    End Property

#End Region

#Region " Propiedades Espectro "

    Dim m_Fmax As Single
    Dim m_Fw As Single
    Dim m_Lineas() As Single
    Dim m_Rpm As Single
    Dim m_LineaMax As Single
    Dim m_LineaMin As Single
    Dim m_EspResaltado As Boolean = False

#End Region

#Region " Propiedades Etiquetas "

    Private WithEvents M_Etiquetas As New ColeccionDeEtiquetas
    Private m_EtiquetasVisibles As Boolean = False
    Private m_EtiquetasEnable As Boolean = False

    ''' <summary>
    ''' The labels report table has one row more, for the titles.
    ''' </summary>
    Private Const ETIQUETAS_MAX_CANT As Integer = 100

#End Region

#Region " Propiedades Espectro de Referencia "

    Dim m_RefFmax As Single
    Dim m_RefLineas() As Single
    Dim m_RefVisible As Boolean
    Dim m_RefMax, m_RefMin As Single

#End Region

#Region " Propiedades Controles Especiales "

    ''' <summary>
    ''' Habilita que se puede hacer Zoom con la rueda del mouse.
    ''' </summary>
    Public Property WheelZoomEnabled As Boolean = False

#End Region

#Region " Textos "

    Dim m_TxtFrecuencia As String
    Dim m_TxtRMSTotal As String
    Dim m_TxtEsp As String
    Dim m_TxtRef As String
    Dim m_TxtRMS As String
    Dim m_TxtFrecInf As String
    Dim m_TxtFrecSup As String
    Dim m_TxtAmp As String
    Dim m_TxtFrec As String
    Dim m_TxtOrden As String
    Dim m_TxtFund As String
    Dim m_TxtCentral As String
    Dim m_TxtDelta As String
    Dim m_TxtNombre As String
    Dim m_TxtDeterminante As String

#End Region

#Region " Escalas "

    Dim m_Xmin As Single
    Dim m_Xmax As Single
    Dim m_Ymin As Single
    Dim m_Ymax As Single
    Const CANT_PUNTOS As Integer = 2400

#End Region

#Region " Informes "

    'Tabla de Reference general
    Private m_RefNombre As New Tabla(2, 2)

    'Tabla de referencias de cursor relativo
    Private m_RefCursor As New Tabla(4, 2)

    'Tabla de referencia del cursor armónico
    Private m_RefCursorArm As New Tabla(CURSOR_MAX_ARM + 1, 4)

    'Tabla de referencia del cursor de Picos
    Private m_RefCursorPic As New Tabla(CURSOR_MAX_PICOS + 1, 4)

    'Tabla de referencia del cursor de Bandas
    Private m_RefCursorBnd As New Tabla(3, 4)

    'Tabla de referencia de las etiquetas
    Private m_RefEtiquetas As New Tabla(ETIQUETAS_MAX_CANT + 1, 4) 'Agregar lugar para los títulos.

    'Tabla de referencia del selector
    Private m_RefSelector As New Tabla(3, 2)

#End Region

#Region " Selector "

    Private m_SelectorVisible As Boolean
    Private m_SelectorFinf As Single
    Private m_SelectorFsup As Single
    Private m_SelectorStatus As ESelectorEstados
    Private m_SelectorMD1 As Single
    Private m_SelectorMD2 As Single

#End Region

#Region " Cursores "

    'Cursor Norman
    Dim m_DesplazarF As Single
    Dim m_DesplazarFinf As Single
    Dim m_DesplazarFsup As Single
    Dim m_DesplazarMoviendo As Single

    'Cursor de Frecuencia
    Dim m_CursorFrec As Single = -1
    Dim m_CursorMoviendo As Boolean
    Dim m_CursorVisible As Boolean
    Dim m_CursorValor, m_CursorRefValor As Single
    Dim m_CursorDibujado As Boolean
    Dim m_CursorPosX, m_CursorValorX, m_CursorValorY, m_CursorValorRefX, m_CursorValorRefY As Integer

    'Cursor de Armónico
    Dim m_CursorArmVisible As Boolean
    Dim m_CursorArmFrec As Single
    Dim m_CursorArmMoviendo As Boolean
    Dim m_CursorArmIndice As Integer
    Dim m_CursorArmDibujado As Boolean
    ''' <summary>
    ''' VB array declarations give the upper index, so each of these holds CURSOR_MAX_ARM elements,
    ''' indices 0 to 14.
    ''' </summary>
    Dim m_CursorArmPosX(CURSOR_MAX_ARM - 1), m_CursorArmValorX(CURSOR_MAX_ARM - 1), m_CursorArmValorY(CURSOR_MAX_ARM - 1) As Integer
    Dim m_CursorArmValor(CURSOR_MAX_ARM - 1) As Single

    'Cursor de Bandas
    Const CURSOR_MAX_BANDAS As Integer = 6
    Dim m_CursorBandasVisible As Boolean
    Dim m_CursorBandasFrec As Single
    Dim m_CursorBandasDelta As Single
    Dim m_CursorBandasFrecMoviendo As Boolean
    Dim m_CursorBandasDeltaMoviendo As Boolean
    Dim m_CursorBandasDeltaIndice As Integer = 1
    Dim m_CursorBandasDibujado As Boolean
    ''' <summary>
    ''' Six slots each, indices 0 to 5, one per band for the upper and lower lines.
    ''' </summary>
    Dim m_CursorBandasPosSupX(CURSOR_MAX_BANDAS - 1), m_CursorBandasPosInfX(CURSOR_MAX_BANDAS - 1) As Integer
    Dim m_CursorBandasValorSupX(CURSOR_MAX_BANDAS - 1), m_CursorBandasValorSupY(CURSOR_MAX_BANDAS - 1) As Integer
    Dim m_CursorBandasValorInfX(CURSOR_MAX_BANDAS - 1), m_CursorBandasValorInfY(CURSOR_MAX_BANDAS - 1) As Integer
    Dim m_CursorBandasValor As Single

    'Cursor de Picos
    Dim m_CursorPicosNivel As Single
    Dim m_CursorPicosMoviendo As Boolean
    Dim m_CursorPicosVisible As Boolean
    Dim m_CursorPicosDibujado As Boolean
    Dim m_CursorPicosPosY As Integer
    Dim m_CursorPicosCount As Integer = 0
    ''' <summary>
    ''' Ten slots, indices 0 to 9.
    ''' </summary>
    Dim m_CursorPicosIndices(CURSOR_MAX_PICOS - 1) As Integer
    Dim m_CursorPicosValorX(CURSOR_MAX_PICOS - 1), m_CursorPicosValorY(CURSOR_MAX_PICOS - 1) As Integer


    'Cursor activo
    Dim m_CursorActivo() As TipoDeCursor = {TipoDeCursor.Principal, _
                                            TipoDeCursor.ArmonicoFrec, _
                                            TipoDeCursor.BandasFrec, _
                                            TipoDeCursor.BandasDelta, _
                                            TipoDeCursor.Picos}


#End Region

#Region " Propiedades Cambio de Escala "

    Dim m_ActualizarEnable As Integer = 0

#End Region

#Region " AjustarCursorEnable "

    Dim m_AjustarCursorEnable As Boolean

#End Region

End Class
