' Holds a spectrum display control's measured and reference amplitude arrays, the shaft speed, the
' label collection and the localizable captions, and draws the chart from them. Setting the
' measured or reference array recomputes its cached maximum and smallest positive value, raises a
' change event and repaints. Zoom steps move the linear top of scale along a 1-2-5 sequence, or
' shift the top decade on a log scale. DibujarGrafico lays out the axes and plot area, flips the
' coordinate system so amplitude grows upward, and draws the grid, reference, spectrum, cursors,
' labels and side tables in that order, clipped to the plot.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class DEspectro

#Region "Declaraciones"

    Private Const CURSOR_MAX_PICOS As Integer = 10

#End Region

#Region "Espectro"
    'Common

    Public Event LineasChanged As LineasChangedEventHandler
    Public Event RpmChanged As RpmChangedEventHandler

    Public Property Lineas() As Single()
        Get
            Lineas = m_Lineas
        End Get
        Set(ByVal value() As Single)
            ' The cached maximum and minimum are recomputed before LineasChanged is raised, so
            ' handlers and the following repaint already see values that match the new array.
            m_Lineas = value
            m_LineaMax = GetMaximo()
            m_LineaMin = GetMinimo()
            SetAjustarCursorEnable()
            RaiseEvent LineasChanged()
            Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Like the Txt properties below, this setter only stores the value: it raises no event and
    ''' does not call Refresh, so the change shows at the next repaint.
    ''' </summary>
    Public Property Fmax() As Single
        Get
            Fmax = m_Fmax
        End Get
        Set(ByVal Value As Single)
            m_Fmax = Value
        End Set
    End Property
    Public Property Fw() As Single
        Get
            Fw = m_Fw
        End Get
        Set(ByVal Value As Single)
            m_Fw = Value
        End Set
    End Property
    Public Property Rpm() As Single
        Get
            Rpm = m_Rpm
        End Get
        Set(ByVal Value As Single)
            ' Assigning the current value returns early, so RpmChanged fires only on a real
            ' change.
            If m_Rpm = Value Then Exit Property
            m_Rpm = Value
            RaiseEvent RpmChanged()
            ' Label frequencies depend on the speed and on whether it is valid, so the enabled
            ' state of the labels is recomputed here as well as when the collection changes.
            M_Etiquetas_OnEtiquetasChanged()
            Refresh()
        End Set
    End Property
    Public Property EspResaltado() As Boolean
        Get
            EspResaltado = m_EspResaltado
        End Get
        Set(ByVal Value As Boolean)
            If Value = m_EspResaltado Then Exit Property
            m_EspResaltado = Value
            Refresh()
        End Set
    End Property
    <Localizable(True)> Public Property Nombre() As String
        Get
            ' Nombre and RefNombre share m_RefNombre, using first index 0 and 1 respectively.
            Nombre = m_RefNombre.Texto(0, 1)
        End Get
        Set(ByVal value As String)
            m_RefNombre.Texto(0, 1) = value
        End Set
    End Property

    Private ReadOnly Property RpmValida() As Boolean
        Get
            ' A speed counts as valid only in the range above 0 up to 1,000,000; this flag is
            ' passed to each label when its frequency is computed.
            If m_Rpm <= 0 Then Return False
            If m_Rpm > 1000000 Then Return False
            Return True
        End Get
    End Property

    'Etiquetas 
    Public Event OnEtiquetasVisiblesChange As OnEtiquetasVisiblesChangeEventHandler
    Public Event OnEtiquetasEnableChanged As OnEtiquetasEnableChangedEventHandler
    Public ReadOnly Property Etiquetas() As ColeccionDeEtiquetas
        Get
            Etiquetas = M_Etiquetas
        End Get
    End Property
    Public Property EtiquetasVisibles() As Boolean
        Get
            EtiquetasVisibles = m_EtiquetasVisibles
        End Get
        Set(ByVal Value As Boolean)
            ' The event and repaint happen only when the value really changes.
            If Not m_EtiquetasVisibles = Value Then
                m_EtiquetasVisibles = Value
                RaiseEvent OnEtiquetasVisiblesChange()
                Refresh()
            End If
        End Set
    End Property
    Public ReadOnly Property EtiquetasEnable() As Boolean
        Get
            EtiquetasEnable = m_EtiquetasEnable
        End Get
    End Property
    Private Sub M_Etiquetas_OnEtiquetasChanged() Handles M_Etiquetas.OnEtiquetasChanged
        Dim Enable As Boolean

        ' Labels are enabled as soon as one label yields a positive frequency for the current
        ' speed; an empty collection or all non-positive frequencies leaves them disabled.
        For Each E As IEtiqueta In M_Etiquetas
            If E.GetFrecuencia(RpmValida, m_Rpm) > 0 Then
                Enable = True
                Exit For
            End If
        Next

        ' OnEtiquetasEnableChanged is raised only when the computed state differs from the stored
        ' one.
        If Enable = m_EtiquetasEnable Then Exit Sub
        m_EtiquetasEnable = Enable
        RaiseEvent OnEtiquetasEnableChanged()
    End Sub

    'Referencia
    Public Event RefLineasChanged As RefLineasChangedEventHandler
    Public Event RefVisibleChanged As RefVisibleChangedEventHandler
    Public Property RefFmax() As Single
        Get
            RefFmax = m_RefFmax
        End Get
        Set(ByVal Value As Single)
            m_RefFmax = Value
        End Set
    End Property
    Public Property RefLineas() As Single()
        Get
            RefLineas = m_RefLineas
        End Get
        Set(ByVal value() As Single)
            ' Unlike Lineas, this setter does not call SetAjustarCursorEnable; it only refreshes
            ' the reference extremes, raises the event and repaints.
            m_RefLineas = value
            m_RefMax = GetRefMaximo()
            m_RefMin = GetRefMinimo()
            RaiseEvent RefLineasChanged()
            Refresh()
        End Set
    End Property
    Public Property RefVisible() As Boolean
        Get
            RefVisible = m_RefVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not m_RefVisible = Value Then
                m_RefVisible = Value
                RaiseEvent RefVisibleChanged()
                Refresh()
            End If
        End Set
    End Property
    <Localizable(True)> Public Property RefNombre() As String
        Get
            RefNombre = m_RefNombre.Texto(1, 1)
        End Get
        Set(ByVal value As String)
            m_RefNombre.Texto(1, 1) = value
        End Set
    End Property


    'Zoom Control 

    ' Amp Escala
    '  Lin : [EjeYMax = Escala Creciente...] Variable [EjeYMax] [...Decreciente]
    '  Log: [EjeYLogMax = Valor Creciente ..] Fijo [EjeYLogMin]  [Decreciente]

    Public Sub ZoomMas()
        ' On a linear scale zooming in lowers the top of scale to the previous 1-2-5 step, for
        ' example from 5 to 2.
        If m_EscalaAmp = EscAmp.Lineal Then
            EjeYMax = GetPreviousEscala(EjeYMax) 'Lin : Decreciente
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            ' On a log scale at least one decade must remain between the top and the fixed bottom,
            ' so the top stops one decade above m_EjeYLogMin.
            If m_EjeYLogMax <= m_EjeYLogMin + 1 Then Exit Sub 'Log: Decreciente
            m_EjeYLogMax -= 1
            RaiseEvent OnEjeYChanged()
            Refresh()
        End If
    End Sub
    Public Sub ZoomMenos()
        If m_EscalaAmp = EscAmp.Lineal Then
            EjeYMax = GetNextEscala(EjeYMax) 'Lin : Creciente
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            ' Zooming out on a log scale stops once the top decade exponent reaches 8.
            If m_EjeYLogMax >= 8 Then Exit Sub 'Log: Creciente
            m_EjeYLogMax += 1
            RaiseEvent OnEjeYChanged()
            Refresh()
        End If
    End Sub
    Private Function GetNextEscala(ByVal ValorActual As Single) As Single
        ' Scans the 1-2-5 steps upward from 1e-6 to 1e6 and returns the first one strictly above
        ' the current value, for example 5 gives 10 and 3 gives 5. Values of 1e6 or more get 1e6
        ' back, the last step computed.
        Dim iEscala As Integer = -18
        Dim Escala As Single

        Do
            Escala = GetEscala(iEscala)
            If Escala > ValorActual Then Return Escala
            iEscala += 1
        Loop Until iEscala > 18

        Return Escala
    End Function
    Private Function GetPreviousEscala(ByVal ValorActual As Single) As Single
        ' Scans downward from 1e6 and returns the first step strictly below the current value, for
        ' example 5 gives 2. Values of 1e-6 or less get 1e-6 back.
        Dim iEscala As Integer = 18
        Dim Escala As Single

        Do
            Escala = GetEscala(iEscala)
            If Escala < ValorActual Then Return Escala
            iEscala -= 1
        Loop Until iEscala < -18

        Return Escala
    End Function
    Private Function GetEscala(ByVal Index As Integer) As Single
        ' Index / 3 is a floating division, so Floor rounds negative indices down, for example -1
        ' gives exponent -1, while Mod keeps the sign of Index. This is why the negative cases are
        ' listed separately.
        Dim Exp As Integer = Math.Floor(Index / 3)

        Select Case Index Mod 3
            Case 0
                Return 10 ^ Exp
            Case 1
                Return 2 * (10 ^ Exp)
            Case 2
                Return 5 * (10 ^ Exp)
            'Si Index es negativo los resultados de: index mod 3 son los siguientes...
            Case -1
                ' With these cases the sequence stays continuous across zero: -3 gives 0.1, -2
                ' gives 0.2, -1 gives 0.5, 0 gives 1, 1 gives 2, 2 gives 5 and 3 gives 10. Index
                ' -18 maps to 1e-6 and 18 maps to 1e6.
                Return 5 * (10 ^ Exp)
            Case -2
                Return 2 * (10 ^ Exp)
            Case Else
                Return 10 ^ Exp
        End Select
    End Function

    ' Max-Min Lineas Aux
    Private Function GetMaximo() As Single
        Dim Max As Single

        ' An empty or missing array reports 10 as its maximum, whereas GetRefMaximo reports -1 for
        ' the same case.
        If m_Lineas Is Nothing OrElse m_Lineas.Length = 0 Then Return 10

        Max = m_Lineas(0)
        For i As Int32 = 1 To m_Lineas.Length - 1
            If m_Lineas(i) > Max Then Max = m_Lineas(i)
        Next

        Return Max
    End Function

    Private Function GetMinimo() As Single
        Dim Min As Single
        Dim j As Int32

        ' The minimum is the smallest strictly positive value, or -1 when there is none.
        If m_Lineas Is Nothing OrElse m_Lineas.Length = 0 Then Return -1

        Min = -1 'Minimo
        ' The first loop finds the first positive value and leaves j on its index. If none is
        ' found, j ends at Length and the second loop does not run. Example: [0, 3, 0.5, 2] starts
        ' at 3 with j = 1, then lowers Min to 0.5.
        For j = 0 To m_Lineas.Length - 1
            If m_Lineas(j) > 0 Then
                Min = m_Lineas(j)
                Exit For
            End If
        Next

        For i As Int32 = j + 1 To m_Lineas.Length - 1
            If m_Lineas(i) > 0 And m_Lineas(i) < Min Then Min = m_Lineas(i)
        Next

        Return Min
    End Function

    ' Max-Min Lineas ref Aux
    Private Function GetRefMaximo() As Single
        Dim Max As Single

        If m_RefLineas Is Nothing OrElse m_RefLineas.Length = 0 Then Return -1

        Max = m_RefLineas(0)
        For i As Int32 = 1 To m_RefLineas.Length - 1
            If m_RefLineas(i) > Max Then Max = m_RefLineas(i)
        Next

        Return Max
    End Function
    Private Function GetRefMinimo() As Single
        Dim Min As Single
        Dim j As Int32

        ' Same smallest-positive rule as GetMinimo, applied to the reference array.
        If m_RefLineas Is Nothing OrElse m_RefLineas.Length = 0 Then Return -1

        Min = -1 'Minimo
        For j = 0 To m_RefLineas.Length - 1
            If m_RefLineas(j) > 0 Then
                Min = m_RefLineas(j)
                Exit For
            End If
        Next

        For i As Int32 = j + 1 To m_RefLineas.Length - 1
            If m_RefLineas(i) > 0 And m_RefLineas(i) < Min Then Min = m_RefLineas(i)
        Next

        Return Min
    End Function

    ' Calcula el valor de la frecuencia maxima visible en el grafico 
    Private Function GetFrecMaximoVisible() As Single
        Dim DivF As Single
        Dim iFsup As Int32

        If m_Lineas Is Nothing OrElse Lineas.Length = 0 Then
            Return (m_Finf + m_Fsup) / 2
        Else
            ' There are Length - 1 intervals between 0 and Fmax, so bin i sits at frequency i *
            ' DivF.
            DivF = m_Fmax / (m_Lineas.Length - 1)

            ' The window runs from the first bin at or above m_Finf to the last bin at or below
            ' m_Fsup, both clamped into the array. Example: Fmax 100 with 101 bins gives DivF 1;
            ' Finf 10.2 and Fsup 20.7 give 11 and 20.
            iFsup = Math.Ceiling(m_Finf / DivF)
            If iFsup < 0 Then iFsup = 0
            If iFsup >= m_Lineas.Length Then iFsup = m_Lineas.Length - 1

            Dim iFMax As Int32 = Math.Floor(m_Fsup / DivF)
            If iFMax < 0 Then iFMax = 0
            If iFMax >= m_Lineas.Length Then iFMax = m_Lineas.Length - 1

            Dim iMaxLineas As Int32 = -1
            ' Only values above 1e-7 can win, and the scan starts one bin past the lower index.
            ' With the example above it checks bins 12 to 20 and returns the frequency of the
            ' largest.
            Dim tmpMax As Single = 0.0000001

            For i As Int32 = iFsup + 1 To iFMax
                If Lineas(i) > tmpMax Then
                    tmpMax = Lineas(i)
                    iMaxLineas = i
                End If
            Next

            If iMaxLineas < 0 Then
                ' If no bin in the window exceeds the threshold, the midpoint of the window is
                ' returned instead of a peak.
                Return (m_Finf + m_Fsup) / 2
            Else
                Return iMaxLineas * DivF
            End If
        End If
    End Function
    ''' <summary>
    ''' Same search as the parameterless overload, but over the given Finf to Fsup window instead of
    ''' the stored one.
    ''' </summary>
    Private Function GetFrecMaximoVisible(ByVal Finf As Single, ByVal Fsup As Single) As Single
        Dim DivF As Single
        Dim iFsup As Int32

        If m_Lineas Is Nothing OrElse Lineas.Length = 0 Then
            Return (Finf + Fsup) / 2
        Else
            DivF = m_Fmax / (m_Lineas.Length - 1)

            iFsup = Math.Ceiling(Finf / DivF)
            If iFsup < 0 Then iFsup = 0
            If iFsup >= m_Lineas.Length Then iFsup = m_Lineas.Length - 1

            Dim iFMax As Int32 = Math.Floor(Fsup / DivF)
            If iFMax < 0 Then iFMax = 0
            If iFMax >= m_Lineas.Length Then iFMax = m_Lineas.Length - 1

            Dim iMaxLineas As Int32 = -1
            Dim tmpMax As Single = 0.0000001

            For i As Int32 = iFsup + 1 To iFMax
                If Lineas(i) > tmpMax Then
                    tmpMax = Lineas(i)
                    iMaxLineas = i
                End If
            Next

            If iMaxLineas < 0 Then
                Return (Finf + Fsup) / 2
            Else
                Return iMaxLineas * DivF
            End If
        End If
    End Function

    ''' <summary>
    ''' Rounds 1.1 * |Value| up to the next 1-2-5 step, using strict comparisons. Example: 4 gives
    ''' 4.4 and then 5, 9.5 gives 10.45 and then 20, 1 gives 1.1 and then 2, and 0 gives 1e-6.
    ''' Exponents run from -6 to 10, so anything of 5e10 or more returns 1e11.
    ''' </summary>
    Private Function SetEscala125(ByVal Value As Single) As Single
        Dim M As Single = 1.1F * Math.Abs(Value)

        For i As Int32 = -6 To 10
            If M < 10 ^ i Then
                Return 10 ^ i
            ElseIf M < 2 * (10 ^ i) Then
                Return 2 * (10 ^ i)
            ElseIf M < 5 * (10 ^ i) Then
                Return 5 * (10 ^ i)
            End If
        Next
        Return 1.0E+11
    End Function

    'Textos traduccion

    <Localizable(True)> Public Property TxtFrecuencia() As String
        Get
            TxtFrecuencia = m_TxtFrecuencia
        End Get
        Set(ByVal Value As String)
            m_TxtFrecuencia = Value
        End Set
    End Property
    ''' <summary>
    ''' Each caption property only stores its text for later drawing and raises nothing.
    ''' </summary>
    <Localizable(True)> Public Property TxtRMSTotal() As String
        Get
            TxtRMSTotal = m_TxtRMSTotal
        End Get
        Set(ByVal Value As String)
            m_TxtRMSTotal = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtEsp() As String
        Get
            TxtEsp = m_TxtEsp
        End Get
        Set(ByVal Value As String)
            m_TxtEsp = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtRef() As String
        Get
            TxtRef = m_TxtRef
        End Get
        Set(ByVal Value As String)
            m_TxtRef = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtRMS() As String
        Get
            TxtRMS = m_TxtRMS
        End Get
        Set(ByVal Value As String)
            m_TxtRMS = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtFrecInf() As String
        Get
            TxtFrecInf = m_TxtFrecInf
        End Get
        Set(ByVal Value As String)
            m_TxtFrecInf = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtFrecSup() As String
        Get
            TxtFrecSup = m_TxtFrecSup
        End Get
        Set(ByVal Value As String)
            m_TxtFrecSup = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtAmp() As String
        Get
            TxtAmp = m_TxtAmp
        End Get
        Set(ByVal Value As String)
            m_TxtAmp = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtFrec() As String
        Get
            TxtFrec = m_TxtFrec
        End Get
        Set(ByVal Value As String)
            m_TxtFrec = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtOrden() As String
        Get
            TxtOrden = m_TxtOrden
        End Get
        Set(ByVal Value As String)
            m_TxtOrden = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtFund() As String
        Get
            TxtFund = m_TxtFund
        End Get
        Set(ByVal Value As String)
            m_TxtFund = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtCentral() As String
        Get
            TxtCentral = m_TxtCentral
        End Get
        Set(ByVal Value As String)
            m_TxtCentral = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtDelta() As String
        Get
            TxtDelta = m_TxtDelta
        End Get
        Set(ByVal Value As String)
            m_TxtDelta = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtNombre() As String
        Get
            TxtNombre = m_TxtNombre
        End Get
        Set(ByVal Value As String)
            m_TxtNombre = Value
        End Set
    End Property
    <Localizable(True)> Public Property TxtDeterminante() As String
        Get
            TxtDeterminante = m_TxtDeterminante
        End Get
        Set(ByVal Value As String)
            m_TxtDeterminante = Value
        End Set
    End Property

    Public Event OnGetEscalasWidth As OnGetEscalasWidthEventHandler

#Region "Dibujar"
    Private Sub DibujarGrafico(ByVal g As Graphics, ByVal R As RectangleF, ByVal Exportar As Boolean, ByVal Imprimir As Boolean)
        Dim RegionOld As Region = g.Clip
        ' The width of the left axis scale is measured from the current Graphics unless
        ' AnchoEscalaFijo keeps the stored width.
        If Not AnchoEscalaFijo Then m_Wesc = GetEjeYWidth(g)

        Dim RegionZoom As Region
        Dim WidthZoom As Integer
        Dim HeightZoom As Integer
        Dim HeightEjeF As Integer = GetEjeFHeight(g)
        Dim HeightEjeX As Integer = GetEjeXHeight(g)

        Dim dWidthTable As Integer = 0
        Dim dHeightTable As Integer = 0

        Dim Xg As Integer
        Dim Yg As Integer

        ' Handlers can widen the left scale through dWidthTable, which only ever enlarges m_Wesc.
        ' dHeightTable is subtracted from the plot width to leave room for the tables drawn at the
        ' right edge.
        RaiseEvent OnGetEscalasWidth(Me, g, dWidthTable, dHeightTable)
        If dWidthTable > m_Wesc Then m_Wesc = dWidthTable

        ' Example: R of 600 by 400, margin 5, scale width 50, no tables, frequency axis 20 and top
        ' axis 15 give a plot of 539 by 355.
        HeightZoom = R.Height - 2 * m_Margen - HeightEjeF - HeightEjeX   'Altura del grafico
        WidthZoom = R.Width - 2 * m_Margen - m_Wesc - dHeightTable - 1 'Width del grafico

        Xg = m_Margen + m_Wesc + R.X
        Yg = m_Margen + HeightEjeX + R.Y
        ' Exporting leaves the stored plot bounds and the control background untouched, so export
        ' output does not change the on-screen state used for scrolling.
        If Not Exportar Then
            'Obtenemos las propiedades de los limites del diagrama (El area de pintado: la tabla propia no tiene reglas de pintado): Se usan para scroll...
            m_Xmin = Xg
            m_Xmax = Xg + WidthZoom
            m_Ymax = Yg + HeightZoom
            m_Ymin = Yg

            'Rectangulo del control y del diagrama
            DibujarFondo(g, R)
        End If

        g.TranslateTransform(Xg, Yg)
        DibujarEjeX(g, WidthZoom, HeightZoom)
        ' After this translation y = 0 is the bottom of the plot and the plot spans negative y,
        ' which is why the fill and grid use -H.
        g.TranslateTransform(0, HeightZoom)

        DibujarFondoInterior(g, WidthZoom, HeightZoom)

        If Imprimir Then DibujarSelectorImp(g, WidthZoom, HeightZoom)

        DibujarDivisiones(g, WidthZoom, HeightZoom)
        If m_EscalaAmp = EscAmp.Lineal Then
            DibujarEjeYLin(g, m_Wesc, HeightZoom)
        Else
            DibujarEjeYLog(g, m_Wesc, HeightZoom)
        End If
        DibujarEjeF(g, WidthZoom, HeightEjeF)

        ' Data, cursors, labels and tables are drawn only at run time; in the designer only the
        ' frame, grid and axes appear.
        If Not Me.DesignMode Then
            RegionZoom = RegionOld.Clone
            ' The clip is the previous clip cut down to the plot, starting one pixel right of its
            ' left edge. The transform is reset first so this rectangle is taken in untransformed
            ' coordinates.
            RegionZoom.Intersect(New Rectangle(Xg + 1, Yg, WidthZoom - 1, HeightZoom))
            If Not Exportar Then g.SmoothingMode = SmoothingMode.HighQuality
            g.ResetTransform()
            g.Clip = RegionZoom
            RegionZoom.Dispose()

            g.TranslateTransform(Xg, Yg + HeightZoom)
            ' Flipping the y axis at the plot bottom makes positive amplitudes grow upward for the
            ' curve, cursor and label drawing routines.
            g.ScaleTransform(1, -1)

            ' The reference is drawn before the spectrum, so the spectrum lies on top where they
            ' overlap.
            DibujarRef(g, WidthZoom, HeightZoom, Exportar, Imprimir)
            DibujarEsp(g, WidthZoom, HeightZoom, Exportar, Imprimir)

            ' Antialiasing, enabled only for on-screen drawing, is switched off again before the
            ' cursors are drawn.
            g.SmoothingMode = SmoothingMode.Default
            DibujarCursores(g, WidthZoom, HeightZoom, Exportar)

            DibujarEtiquetas(g, WidthZoom, HeightZoom)

            If Not Imprimir Then DibujarSelector(g, WidthZoom, HeightZoom)

            g.ResetTransform()
            ' Tables are drawn with the transform reset, starting at the plot's right edge, and
            ' still under the plot clip; the previous clip is restored only afterwards.
            DibujarTablas(g, Xg + WidthZoom, Yg, Exportar)
            g.Clip = RegionOld
        End If
        RegionOld.Dispose()
    End Sub
#End Region
#End Region
#Region "Graficos"
    Private Sub DibujarFondo(ByVal g As Graphics, ByVal R As RectangleF)
        Dim Pincel As New SolidBrush(Preferencias.ColorFondo)
        g.FillRectangle(Pincel, R)
        Pincel.Dispose()
    End Sub
    Private Sub DibujarFondoInterior(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim Pincel As New SolidBrush(Preferencias.ColorGrafico)
        g.FillRectangle(Pincel, 0, -H, W, H)
        Pincel.Dispose()
    End Sub
    Private Sub DibujarDivisiones(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim Pluma As New Pen(Preferencias.ColorDivisiones, 0.2)
        Pluma.DashStyle = Preferencias.EstiloDivisiones
        Dim y As Int32

        If m_EscalaAmp = EscAmp.Lineal Then
            'Lineas
            For i As Int32 = 1 To Preferencias.EspDivisionesY - 1
                ' In linear mode the height is split into EspDivisionesY equal bands, and inner
                ' lines are drawn at negative y because the origin is at the plot bottom.
                y = (0 - i) * H / Preferencias.EspDivisionesY
                g.DrawLine(Pluma, 0, y, W, y)
            Next
        Else
            ' In log mode each decade between the bottom and top exponents gets one band, with a
            ' solid line at each inner decade boundary.
            Dim lineaLog As Int32 = m_EjeYLogMax - m_EjeYLogMin
            'Lineas Sólidos
            For i As Int32 = 1 To lineaLog - 1
                y = (0 - i) * H / lineaLog
                g.DrawLine(Pluma, 0, y, W, y)
            Next

            'Lineas Punteadas
            Pluma.DashStyle = Drawing2D.DashStyle.Dot
            ' Dotted lines mark 2 to 9 within each decade at log10(j) of the band. Example: 3
            ' decades over H = 300 puts the line for 2 at about y = -30, -130 and -230, rounded to
            ' whole pixels.
            For j As Int32 = 2 To 9
                Dim DXLog As Single = Math.Log10(j)
                For i As Int32 = 0 To lineaLog - 1
                    y = -(i + DXLog) * H / lineaLog
                    g.DrawLine(Pluma, 0, y, W, y)
                Next
            Next
            ' The pen is set back to solid, so in log mode the columns and border are solid, while
            ' in linear mode they keep the EstiloDivisiones dash style.
            Pluma.DashStyle = Drawing2D.DashStyle.Solid
        End If

        Dim X As Int32

        'Columnas
        For i As Int32 = 1 To Preferencias.EspDivisionesX - 1
            ' EspDivisionesX - 1 vertical lines split the width into equal columns, and the border
            ' rectangle closes the grid.
            X = i * W / Preferencias.EspDivisionesX
            g.DrawLine(Pluma, X, 0, X, -H)
        Next

        g.DrawRectangle(Pluma, 0, -H, W, H)
        Pluma.Dispose()
    End Sub

#End Region

End Class
