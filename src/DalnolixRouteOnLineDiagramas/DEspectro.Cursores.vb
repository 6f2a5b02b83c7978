' Provides the spectrum control's interactive overlays: a frequency cursor, a harmonic cursor, a
' sideband cursor and a horizontal peak-level line, plus panning of a zoomed frequency window and
' hover feedback over the selector. The frequency-type Visible setters place their cursor at the
' largest visible maximum refined by BuscarMaximo; the harmonic and sideband cursors use m_Rpm /
' 60 instead when RpmValida. Every value setter clamps its input, makes its cursor active and
' raises its change event only when the stored value actually changes. Mouse handlers return True
' when they handled the event: hover tests choose the pointer shape, DesplazarMouseDown takes a
' snapshot that DesplazarMove shifts, and CursorMove sends pointer positions back through the same
' setters.
Option Explicit On
Partial Public Class DEspectro

#Region "Cursor"

    Public Event OnCursorFrecChanged As OnCursorFrecChangedEventHandler
    Public Event OnCursorVisibleChanged As OnCursorVisibleChangedEventHandler
#End Region
#Region "CursorArm"
    ''' <summary>
    ''' Number of harmonic lines hit-tested by CursorMouseMove (the fundamental times 1 to 15). It
    ''' is also the divisor that sets the smallest fundamental CursorArmFrec accepts.
    ''' </summary>
    Private Const CURSOR_MAX_ARM As Integer = 15
    Public Event OnCursorArmChanged As OnCursorArmChangedEventHandler
    Public Event OnCursorArmVisibleChanged As OnCursorArmVisibleChangedEventHandler
#End Region
#Region "CursorBandas"
    Public Event OnCursorBandasChanged As OnCursorBandasChangedEventHandler
    Public Event OnCursorBandasVisibleChanged As OnCursorBandasVisibleChangedEventHandler
#End Region
#Region "CursorPicos"
    Public Event OnCursorPicosChanged As OnCursorPicosChangedEventHandler
    Public Event OnCursorPicosVisibleChanged As OnCursorPicosVisibleChangedEventHandler
#End Region
#Region "Selector"
    ''' <summary>
    ''' Hover test for the selector band, run only while no selector operation is in progress. It
    ''' returns True when it has set the pointer shape: a split arrow within 3 px of either edge, a
    ''' move arrow strictly between the edges.
    ''' </summary>
    Private Function SelectorMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If m_SelectorVisible = False Then Return False
        If m_SelectorStatus <> ESelectorEstados.Nada Then Return False

        If e.X < m_Xmin Or e.X > m_Xmax Or e.Y < m_Ymin Or e.Y > m_Ymax Then Return False

        Dim xSelectorInf As Integer
        Dim xSelectorSup As Integer
        xSelectorInf = GetXFromFrec(m_SelectorFinf)
        xSelectorSup = GetXFromFrec(m_SelectorFsup)
        ' Edges are tested before the interior, so a pointer near an edge gets the resize shape
        ' rather than the move shape.
        If Math.Abs(e.X - xSelectorInf) < 3 Then
            Cursor = Cursors.VSplit
            Return True
        ElseIf Math.Abs(e.X - xSelectorSup) < 3 Then
            Cursor = Cursors.VSplit
            Return True
        ElseIf e.X > xSelectorInf And e.X < xSelectorSup Then
            Cursor = Cursors.SizeAll
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returning the status to Nada lets SelectorMouseMove resume its hover tests.
    ''' </summary>
    Private Sub SelectorMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_SelectorStatus = ESelectorEstados.Nada
    End Sub
    
#End Region
#Region "Desplazar"
    ''' <summary>
    ''' Pans the visible window while the left button drags. Positions are mapped through the window
    ''' captured at mouse-down, not the current one, so each move gives an absolute offset and
    ''' offsets do not pile up as FrecInf and FrecSup change.
    ''' </summary>
    Private Function DesplazarMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False

        ' Nonzero only between DesplazarMouseDown (which sets -1) and DesplazarMouseUp.
        If m_DesplazarMoviendo <> 0 Then
            Dim frec As Single
            ' Offset is the frequency under the clamped X in the snapshot window minus the
            ' frequency grabbed. Example: snapshot 100 to 200 Hz, m_Xmin 0, m_Xmax 100,
            ' m_DesplazarF 150, pointer at 70 gives 100 + 70 * 100 / 100 - 150 = 20, so the window
            ' becomes 80 to 180 Hz and the content follows the pointer.
            frec = m_DesplazarFinf + (Math.Max(Math.Min(e.X, m_Xmax), m_Xmin) - m_Xmin) * (m_DesplazarFsup - m_DesplazarFinf) / (m_Xmax - m_Xmin) - m_DesplazarF
            Dim finf As Single = m_DesplazarFinf - frec
            Dim fsup As Single = m_DesplazarFsup - frec
            ' At either end the window is pinned to 0 or m_Fmax while keeping its snapshot width,
            ' so panning never zooms.
            If finf < 0 Then
                fsup = m_DesplazarFsup - m_DesplazarFinf
                finf = 0
            End If
            If fsup > m_Fmax Then
                finf = m_Fmax - (m_DesplazarFsup - m_DesplazarFinf)
                fsup = m_Fmax
            End If
            ' Both bounds are set between BeginUpdate and EndUpdate, and Refresh then redraws the
            ' control.
            BeginUpdate()

            FrecInf = finf
            FrecSup = fsup
            EndUpdate()

            Refresh()
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Starts a pan on a left press inside the plot area. It needs at least two spectral lines and
    ''' a window narrower than the full 0 to m_Fmax range, because otherwise there is nothing to
    ''' pan.
    ''' </summary>
    Private Function DesplazarMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False

        If e.X < m_Xmin Or e.X > m_Xmax Or e.Y < m_Ymin Or e.Y > m_Ymax Then Return False

        If m_Lineas Is Nothing Then Return False
        If m_Lineas.Length < 2 Then Return False

        If m_Finf > 0 OrElse m_Fsup < m_Fmax Then
            Cursor = Cursors.NoMoveHoriz
            ' Records the grabbed frequency and the current window, which DesplazarMove uses as
            ' its fixed reference.
            m_DesplazarF = GetFrecFromX(e.X)
            m_DesplazarFsup = m_Fsup
            m_DesplazarFinf = m_Finf
            m_DesplazarMoviendo = -1
            Return True
        Else
            Return False
        End If
    End Function
    Private Sub DesplazarMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_DesplazarMoviendo = 0
    End Sub

#End Region
#Region "Cursor"
    ''' <summary>
    ''' Showing the cursor places it at the largest visible maximum. BuscarMaximo with 0.65 is tried
    ''' first, and its result is used only when positive. Both events are raised whether the cursor
    ''' is shown or hidden.
    ''' </summary>
    Public Property CursorVisible() As Boolean
        Get
            Return m_CursorVisible
        End Get
        Set(ByVal value As Boolean)
            If value = m_CursorVisible Then Exit Property
            m_CursorVisible = value
            If m_CursorVisible Then
                Dim frec As Single
                frec = GetFrecMaximoVisible()
                Dim frec2 As Single
                frec2 = BuscarMaximo(frec, 0.65)
                If frec2 > 0 Then
                    m_CursorFrec = frec2
                Else
                    m_CursorFrec = frec
                End If
                CursorActivo = TipoDeCursor.Principal
            End If
            ' Clears any drag in progress so a hidden or newly shown cursor does not keep
            ' following the mouse.
            m_CursorMoviendo = False
            ActualizarCursor()
            RaiseEvent OnCursorVisibleChanged()
            RaiseEvent OnCursorFrecChanged(m_CursorFrec)
            SetAjustarCursorEnable()
        End Set
    End Property
    Public Property CursorFrec() As Single
        Get
            Return m_CursorFrec
        End Get
        Set(ByVal value As Single)
            ' The frequency is clamped to the visible window [m_Finf, m_Fsup]. No event is raised
            ' when the clamped value equals the current one.
            If value < m_Finf Then value = m_Finf
            If value > m_Fsup Then value = m_Fsup
            If value <> m_CursorFrec Then
                m_CursorFrec = value
                CursorActivo = TipoDeCursor.Principal
                ActualizarCursor()
                RaiseEvent OnCursorFrecChanged(m_CursorFrec)
                SetAjustarCursorEnable()
            End If
        End Set
    End Property
#End Region
#Region "CursorArm"

    ''' <summary>
    ''' Showing the harmonic cursor puts the fundamental at the running speed (rpm / 60 gives
    ''' revolutions per second) when RpmValida. Otherwise it uses the refined largest visible
    ''' maximum, as CursorVisible does.
    ''' </summary>
    Public Property CursorArmVisible() As Boolean
        Get
            Return m_CursorArmVisible
        End Get
        Set(ByVal value As Boolean)
            If value = m_CursorArmVisible Then Exit Property
            m_CursorArmVisible = value
            If m_CursorArmVisible Then
                If RpmValida Then
                    m_CursorArmFrec = m_Rpm / 60
                Else
                    Dim frec As Single
                    frec = GetFrecMaximoVisible()
                    Dim frec2 As Single
                    frec2 = BuscarMaximo(frec, 0.65)
                    If frec2 > 0 Then
                        m_CursorArmFrec = frec2
                    Else
                        m_CursorArmFrec = frec
                    End If
                End If
                CursorActivo = TipoDeCursor.ArmonicoFrec
            End If
            m_CursorArmMoviendo = False
            ActualizarCursorArm()
            RaiseEvent OnCursorArmVisibleChanged()
            RaiseEvent OnCursorArmChanged(m_CursorArmFrec)
            SetAjustarCursorEnable()
        End Set
    End Property
    Public Property CursorArmFrec() As Single
        Get
            Return m_CursorArmFrec
        End Get
        Set(ByVal value As Single)
            If value < 0 Then value = 0
            If value > m_Fsup Then value = m_Fsup
            Dim frecMinimo As Single
            ' The lower bound is applied last, so it wins over the m_Fsup cap. Example: a window
            ' of 0 to 1000 Hz with EspDivisionesX 10 gives 1000 / (15 * 10), about 6.67 Hz, so the
            ' 15 harmonics span at least the window width divided by EspDivisionesX.
            frecMinimo = (m_Fsup - m_Finf) / (CURSOR_MAX_ARM * Preferencias.EspDivisionesX)
            If value < frecMinimo Then value = frecMinimo
            If value <> m_CursorArmFrec Then
                m_CursorArmFrec = value
                ActualizarCursorArm()
                CursorActivo = TipoDeCursor.ArmonicoFrec
                RaiseEvent OnCursorArmChanged(m_CursorArmFrec)
                SetAjustarCursorEnable()
            End If
        End Set
    End Property
#End Region
#Region "CursorBandas"

    ''' <summary>
    ''' Showing the sideband cursor uses the running speed for both centre and spacing when
    ''' RpmValida. Otherwise the centre is the refined largest visible maximum and the spacing is
    ''' the distance to the next maximum found above it.
    ''' </summary>
    Public Property CursorBandasVisible() As Boolean
        Get
            Return m_CursorBandasVisible
        End Get
        Set(ByVal value As Boolean)
            If value = m_CursorBandasVisible Then Exit Property
            m_CursorBandasVisible = value
            If m_CursorBandasVisible Then
                If RpmValida Then
                    m_CursorBandasFrec = m_Rpm / 60
                    m_CursorBandasDelta = m_Rpm / 60
                Else

                    Dim frec As Single
                    frec = GetFrecMaximoVisible()
                    Dim frec2 As Single
                    frec2 = BuscarMaximo(frec, 0.65)
                    If frec2 > 0 Then
                        m_CursorBandasFrec = frec2
                    Else
                        m_CursorBandasFrec = frec
                    End If

                    ' The search for the second maximum starts 1% of the window width above the
                    ' centre, so the centre peak itself is not found again.
                    Dim frecMin, frecMax As Single
                    frecMin = m_CursorBandasFrec + (m_Fsup - m_Finf) / 100
                    frecMax = m_Fsup

                    Dim frecD As Single


                    frecD = GetFrecMaximoVisible(frecMin, frecMax)
                    Dim frecD2 As Single
                    frecD2 = BuscarMaximo(frecD, 0.65)

                    Dim deltaMax As Single
                    Dim deltaMax2 As Single


                    deltaMax = frecD2 - m_CursorBandasFrec
                    deltaMax2 = frecD - m_CursorBandasFrec

                    ' Refined distance first, then the raw distance, then the 1% minimum. Example:
                    ' window 0 to 1000, centre 200, frecD 350, frecD2 352 gives a delta of 152. If
                    ' both distances were under 10, the delta would be 10.
                    If frecD2 > 0 And deltaMax > (m_Fsup - m_Finf) / 100 Then
                        m_CursorBandasDelta = deltaMax
                    ElseIf deltaMax2 > (m_Fsup - m_Finf) / 100 Then
                        m_CursorBandasDelta = deltaMax2
                    Else
                        m_CursorBandasDelta = (m_Fsup - m_Finf) / 100
                    End If


                End If
                CursorActivo = TipoDeCursor.BandasFrec
            End If
            m_CursorBandasFrecMoviendo = False
            m_CursorBandasDeltaMoviendo = False
            ActualizarCursorBandas()
            RaiseEvent OnCursorBandasVisibleChanged()
            RaiseEvent OnCursorBandasChanged(m_CursorBandasFrec, m_CursorBandasDelta)
            SetAjustarCursorEnable()
        End Set
    End Property
    Public Property CursorBandasFrec() As Single
        Get
            Return m_CursorBandasFrec
        End Get
        Set(ByVal value As Single)
            ' The centre is clamped to the visible window, like CursorFrec. The spacing is kept.
            If value < m_Finf Then value = m_Finf
            If value > m_Fsup Then value = m_Fsup
            If value <> m_CursorBandasFrec Then
                m_CursorBandasFrec = value
                ActualizarCursorBandas()
                CursorActivo = TipoDeCursor.BandasFrec
                RaiseEvent OnCursorBandasChanged(m_CursorBandasFrec, m_CursorBandasDelta)
                SetAjustarCursorEnable()
            End If

        End Set
    End Property
    Public Property CursorBandasDelta() As Single
        Get
            Return m_CursorBandasDelta
        End Get
        Set(ByVal value As Single)
            Dim minDelta As Single
            ' Spacing has a floor of 1% of the visible width and no ceiling. Values that are
            ' negative or too small, for example from dragging a line past the centre, become that
            ' floor.
            minDelta = (m_Fsup - m_Finf) / 100
            If value < minDelta Then value = minDelta
            If value <> m_CursorBandasDelta Then
                m_CursorBandasDelta = value
                ActualizarCursorBandas()
                CursorActivo = TipoDeCursor.BandasDelta
                RaiseEvent OnCursorBandasChanged(m_CursorBandasFrec, m_CursorBandasDelta)
                SetAjustarCursorEnable()
            End If

        End Set
    End Property
#End Region
#Region "CursorPicos"
    Public Property CursorPicosVisible() As Boolean
        Get
            Return m_CursorPicosVisible
        End Get
        Set(ByVal value As Boolean)
            If value = m_CursorPicosVisible Then Exit Property
            m_CursorPicosVisible = value
            If m_CursorPicosVisible Then
                ' The initial level comes from GetNivelInicial, so it sits just below the smallest
                ' peak that GetNivelInicial keeps.
                m_CursorPicosNivel = GetNivelInicial()
                CursorActivo = TipoDeCursor.Picos
            End If
            m_CursorPicosMoviendo = False
            ActualizarCursorPicos()
            RaiseEvent OnCursorPicosVisibleChanged()
            RaiseEvent OnCursorPicosChanged(m_CursorPicosNivel)
            SetAjustarCursorEnable()
        End Set
    End Property
    Public Property CursorPicosNivel() As Single
        Get
            Return m_CursorPicosNivel
        End Get
        Set(ByVal value As Single)
            ' Negative levels become 0. There is no upper limit.
            If value < 0 Then value = 0
            If value <> m_CursorPicosNivel Then
                m_CursorPicosNivel = value
                CursorActivo = TipoDeCursor.Picos
                ActualizarCursorPicos()
                RaiseEvent OnCursorPicosChanged(m_CursorPicosNivel)
                SetAjustarCursorEnable()
            End If

        End Set
    End Property
    ''' <summary>
    ''' Collects the local maxima above m_CursorPicosNivel inside the visible window into
    ''' m_CursorPicosIndices, sorted by descending amplitude. The array's length is its capacity,
    ''' and m_CursorPicosCount is the number of valid entries.
    ''' </summary>
    Private Sub BuscarPicos()
        m_CursorPicosCount = 0
        If m_Lineas Is Nothing Then Exit Sub
        If m_Lineas.Length < 5 Then Exit Sub

        Dim frec2 As Single
        ' Hz per spectral line, assuming the lines cover 0 to m_Fmax evenly. Example: 1025 lines
        ' with m_Fmax 1000 gives about 0.977 Hz.
        frec2 = m_Fmax / (m_Lineas.Length - 1)

        Dim i1 As Integer
        Dim i2 As Integer
        ' i1 is at least 1 and i2 at most Length - 2, so both neighbours i - 1 and i + 1 exist.
        ' With the example spacing, a window of 100 to 200 Hz scans indices 102 to 205.
        i1 = Math.Floor(m_Finf / frec2)
        If i1 < 1 Then i1 = 1
        If i1 >= m_Lineas.Length Then i1 = m_Lineas.Length - 1

        i2 = Math.Ceiling(m_Fsup / frec2)
        If i2 < 0 Then i2 = 0
        If i2 > m_Lineas.Length - 2 Then i2 = m_Lineas.Length - 2
        Dim pos As Integer = 0

        Dim i As Integer
        Dim j As Integer
        For i = i1 To i2
            ' A peak must be strictly higher than both neighbours, so flat tops are skipped.
            If m_Lineas(i) > m_CursorPicosNivel AndAlso (m_Lineas(i - 1) < m_Lineas(i) And m_Lineas(i) > m_Lineas(i + 1)) Then
                ' Finds the first stored peak that is lower than the new one and shifts it and the
                ' entries after it up by one, dropping the last entry when the array is full. If
                ' none is lower, the loop leaves pos equal to the count, which appends the peak.
                ' Equal peaks keep their arrival order.
                For pos = 0 To m_CursorPicosCount - 1
                    If m_Lineas(m_CursorPicosIndices(pos)) < m_Lineas(i) Then
                        For j = Math.Min(m_CursorPicosIndices.Length - 2, m_CursorPicosCount - 1) To pos Step -1
                            m_CursorPicosIndices(j + 1) = m_CursorPicosIndices(j)
                        Next
                        Exit For
                    End If
                Next
                ' pos reaches the capacity only when the array is full and the new peak is lower
                ' than every stored one, and then it is discarded.
                If pos < m_CursorPicosIndices.Length Then
                    m_CursorPicosIndices(pos) = i
                    If m_CursorPicosCount < m_CursorPicosIndices.Length Then
                        m_CursorPicosCount += 1
                    End If

                End If
            End If

        Next
    End Sub
    ''' <summary>
    ''' Runs the same sorted peak scan as BuscarPicos with no threshold, into a local array of
    ''' CURSOR_MAX_PICOS entries, and returns 75% of the lowest peak kept. Example: kept amplitudes
    ''' 10, 8 and 4 give 3. Without data, with fewer than 5 lines or with no peaks, it returns half
    ''' of m_EjeYMax.
    ''' </summary>
    Private Function GetNivelInicial() As Single
        Dim picosCount As Integer
        Dim picosIndices(CURSOR_MAX_PICOS - 1) As Integer

        picosCount = 0

        If m_Lineas Is Nothing Then Return m_EjeYMax / 2
        If m_Lineas.Length < 5 Then Return m_EjeYMax / 2

        Dim frec2 As Single
        frec2 = m_Fmax / (m_Lineas.Length - 1)

        Dim i1 As Integer
        Dim i2 As Integer
        i1 = Math.Floor(m_Finf / frec2)
        If i1 < 1 Then i1 = 1
        If i1 >= m_Lineas.Length Then i1 = m_Lineas.Length - 1

        i2 = Math.Ceiling(m_Fsup / frec2)
        If i2 < 0 Then i2 = 0
        If i2 > m_Lineas.Length - 2 Then i2 = m_Lineas.Length - 2
        Dim pos As Integer = 0

        Dim i As Integer
        Dim j As Integer
        For i = i1 To i2
            If m_Lineas(i - 1) < m_Lineas(i) And m_Lineas(i) > m_Lineas(i + 1) Then
                For pos = 0 To picosCount - 1
                    If m_Lineas(picosIndices(pos)) < m_Lineas(i) Then
                        For j = Math.Min(picosIndices.Length - 2, picosCount - 1) To pos Step -1
                            picosIndices(j + 1) = picosIndices(j)
                        Next
                        Exit For
                    End If
                Next
                If pos < picosIndices.Length Then
                    picosIndices(pos) = i
                    If picosCount < picosIndices.Length Then
                        picosCount += 1
                    End If

                End If
            End If

        Next

        If picosCount = 0 Then Return m_EjeYMax / 2
        Return m_Lineas(picosIndices(picosCount - 1)) * 0.75
    End Function
#End Region
#Region "Movimiento Cursores"
    ''' <summary>
    ''' Applies a left-button drag to the first cursor that is both visible and flagged as moving,
    ''' in a fixed order. The setters then do the clamping and raise the events.
    ''' </summary>
    Private Function CursorMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.Left Then Return False
        'Procedimiento
        If m_CursorVisible And m_CursorMoviendo Then
            CursorFrec = GetFrecFromX(e.X)
            Return True
        ElseIf m_CursorArmVisible And m_CursorArmMoviendo Then
            ' The dragged line is harmonic number m_CursorArmIndice + 1, so the fundamental is the
            ' pointer frequency divided by that number. Example: grabbing index 2 at 300 Hz sets
            ' the fundamental to 100 Hz.
            CursorArmFrec = GetFrecFromX(e.X) / (m_CursorArmIndice + 1)
            Return True
        ElseIf m_CursorBandasVisible And m_CursorBandasFrecMoviendo Then
            CursorBandasFrec = GetFrecFromX(e.X)
            Return True
        ElseIf m_CursorBandasVisible And m_CursorBandasDeltaMoviendo Then
            ' Sideband lines sit at centre + i * delta, so the delta is the offset from the centre
            ' divided by the dragged line's index. Example: index 2 dragged to 250 Hz with the
            ' centre at 200 gives 25. X is clamped to the plot first.
            CursorBandasDelta = (GetFrecFromX(Math.Max(Math.Min(e.X, m_Xmax), m_Xmin)) - m_CursorBandasFrec) / m_CursorBandasDeltaIndice
            Return True
        ElseIf m_CursorPicosVisible And m_CursorPicosMoviendo Then
            CursorPicosNivel = GetAmpFromY(e.Y)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Hover test with no button pressed. It gives a split pointer within 2 px of any cursor line,
    ''' checking the cursors in a fixed order, and returns True when it has set the pointer.
    ''' </summary>
    Private Function CursorMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> Windows.Forms.MouseButtons.None Then Return False

        If e.Y < m_Ymin Or e.Y > m_Ymax Then Return False

        Dim x As Integer

        If m_CursorVisible Then
            x = GetXFromFrec(m_CursorFrec)
            If Math.Abs(e.X - x) < 2 Then
                Cursor = Cursors.VSplit
                Return True
            End If
        End If
        If m_CursorArmVisible Then
            Dim i As Integer
            ' Tests every harmonic line, fundamental times 1 to CURSOR_MAX_ARM, so any of them can
            ' be grabbed.
            For i = 0 To CURSOR_MAX_ARM - 1
                x = GetXFromFrec(m_CursorArmFrec * (i + 1))
                If Math.Abs(e.X - x) < 2 Then
                    Cursor = Cursors.VSplit
                    Return True
                End If
            Next
        End If
        If m_CursorBandasVisible Then
            Dim i As Integer
            ' Tests the centre and five sidebands on each side, 11 lines in all.
            For i = -5 To 5
                x = GetXFromFrec(m_CursorBandasFrec + i * m_CursorBandasDelta)
                If Math.Abs(e.X - x) < 2 Then
                    Cursor = Cursors.VSplit
                    Return True
                End If
            Next
        End If
        ' The peak level is a horizontal line, so it is tested against Y and uses the horizontal
        ' split pointer.
        If m_CursorPicosVisible Then
            Dim y As Integer
            y = GetYFromAmp(m_CursorPicosNivel)
            If Math.Abs(e.Y - y) < 2 Then
                Cursor = Cursors.HSplit
                Return True
            End If
        End If
        Return False
    End Function

#End Region

End Class
