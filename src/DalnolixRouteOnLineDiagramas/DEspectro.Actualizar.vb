' Handles the interactive cursors of the spectrum plot: which cursor has focus, moving cursors by
' mouse or keyboard, and repainting only the screen areas they touch. m_CursorActivo holds cursor
' kinds in most-recently-focused order, and CursorActivo and CursorActivoFrec walk it to act on
' the first visible entry, so the arrow-key steps from CursorKey land on that cursor.
' CursorMouseDown hit-tests each visible cursor line first, then falls back to moving the focused
' cursor to the click; CursorMouseUp ends every drag. The Actualizar routines invalidate overlay
' boxes and cursor strips, then force a paint twice. Painting is skipped while BeginUpdate calls
' outnumber EndUpdate calls, and GetXFromFrec and GetFrecFromX map between frequency and pixel
' column.
Option Explicit On
Imports System.Math

Partial Public Class DEspectro

#Region " Cursor "
#Region " Propiedades "
    ''' <summary>
    ''' Tipo de cursor activo
    ''' </summary>
    Private Property CursorActivo() As TipoDeCursor
        Get
            ' Walks the list from the most recently focused kind and returns the first whose
            ' visibility flag is set. BandasFrec and BandasDelta share m_CursorBandasVisible. If
            ' none is visible, the result is None.
            Dim Index As TipoDeCursor
            For Each Index In m_CursorActivo
                Select Case Index
                    Case TipoDeCursor.Principal
                        If m_CursorVisible Then Return TipoDeCursor.Principal
                    Case TipoDeCursor.ArmonicoFrec
                        If m_CursorArmVisible Then Return TipoDeCursor.ArmonicoFrec
                    Case TipoDeCursor.BandasFrec
                        If m_CursorBandasVisible Then Return TipoDeCursor.BandasFrec
                    Case TipoDeCursor.BandasDelta
                        If m_CursorBandasVisible Then Return TipoDeCursor.BandasDelta
                    Case TipoDeCursor.Picos
                        If m_CursorPicosVisible Then Return TipoDeCursor.Picos
                End Select
            Next
            Return TipoDeCursor.None
        End Get
        Set(ByVal value As TipoDeCursor)
            ' Moves value to slot 0 and shifts the entries ahead of its old slot back by one.
            ' Example: {Principal, Picos, ArmonicoFrec, ...} set to ArmonicoFrec (slot 2) becomes
            ' {ArmonicoFrec, Principal, Picos, ...}. If value is not in slots 1 to 5, only slot 0
            ' is overwritten.
            If value = TipoDeCursor.None Then Exit Property
            If value = m_CursorActivo(0) Then Exit Property
            If value = m_CursorActivo(1) Then
                m_CursorActivo(1) = m_CursorActivo(0)
            ElseIf value = m_CursorActivo(2) Then
                m_CursorActivo(2) = m_CursorActivo(1)
                m_CursorActivo(1) = m_CursorActivo(0)
            ElseIf value = m_CursorActivo(3) Then
                m_CursorActivo(3) = m_CursorActivo(2)
                m_CursorActivo(2) = m_CursorActivo(1)
                m_CursorActivo(1) = m_CursorActivo(0)
            ElseIf value = m_CursorActivo(4) Then
                m_CursorActivo(4) = m_CursorActivo(3)
                m_CursorActivo(3) = m_CursorActivo(2)
                m_CursorActivo(2) = m_CursorActivo(1)
                m_CursorActivo(1) = m_CursorActivo(0)
            ElseIf value = m_CursorActivo(5) Then
                m_CursorActivo(5) = m_CursorActivo(4)
                m_CursorActivo(4) = m_CursorActivo(3)
                m_CursorActivo(3) = m_CursorActivo(2)
                m_CursorActivo(2) = m_CursorActivo(1)
                m_CursorActivo(1) = m_CursorActivo(0)
            End If
            m_CursorActivo(0) = value
        End Set
    End Property

    ''' <summary>
    ''' Retorna la frecuencia del cursor activo
    ''' </summary>
    Private Property CursorActivoFrec() As Single
        Get
            ' Uses the same walk as CursorActivo but yields a frequency. A harmonic gives base
            ' times (index + 1), e.g. 50 Hz with index 2 gives 150 Hz. A band sideline gives
            ' centre + index * delta, e.g. 1000 + (-3) * 25 = 925 Hz. Picos has no case here, so a
            ' focused peak cursor is passed over and the next visible entry answers.
            Dim Index As TipoDeCursor
            For Each Index In m_CursorActivo
                Select Case Index
                    Case TipoDeCursor.Principal
                        If m_CursorVisible Then Return m_CursorFrec
                    Case TipoDeCursor.ArmonicoFrec
                        If m_CursorArmVisible Then Return m_CursorArmFrec * (m_CursorArmIndice + 1)
                    Case TipoDeCursor.BandasFrec
                        If m_CursorBandasVisible Then Return m_CursorBandasFrec
                    Case TipoDeCursor.BandasDelta
                        If m_CursorBandasVisible Then Return m_CursorBandasFrec + m_CursorBandasDeltaIndice * m_CursorBandasDelta
                End Select
            Next
            ' Nothing becomes 0 for a Single, so with no visible frequency cursor the getter
            ' reports 0.
            Return Nothing
        End Get
        Set(ByVal value As Single)
            ' Inverts the getter so the line that was grabbed ends up at value. Example: value 925
            ' with centre 1000 and sideline index -3 sets the delta to (925 - 1000) / -3 = 25.
            Dim Index As TipoDeCursor
            For Each Index In m_CursorActivo
                Select Case Index
                    Case TipoDeCursor.Principal
                        If m_CursorVisible Then
                            CursorFrec = value
                            Return
                        End If
                    Case TipoDeCursor.ArmonicoFrec
                        If m_CursorArmVisible Then
                            ' Divides by the harmonic number so the chosen harmonic, not the base,
                            ' lands on value; e.g. 300 Hz on index 2 sets the base to 100 Hz.
                            CursorArmFrec = value / (m_CursorArmIndice + 1)
                            Return
                        End If
                    Case TipoDeCursor.BandasFrec
                        If m_CursorBandasVisible Then
                            CursorBandasFrec = value
                            Return
                        End If
                    Case TipoDeCursor.BandasDelta
                        If m_CursorBandasVisible Then
                            CursorBandasDelta = (value - CursorBandasFrec) / m_CursorBandasDeltaIndice
                            Return
                        End If
                End Select
            Next
        End Set
    End Property
#End Region

#Region " Evento "
    ''' <summary>
    ''' Returns True when the click started a drag. Only the left button inside the plot rectangle
    ''' counts. Hit tests run in a fixed order that sets priority when lines overlap: principal,
    ''' harmonics, band centre, band sidelines, peak level. A line is hit when the pointer is within
    ''' one pixel of it (difference below 2).
    ''' </summary>
    Private Function CursorMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean
        If e.Button <> MouseButtons.Left Then Return False
        If e.X < m_Xmin Or e.X > m_Xmax Or e.Y < m_Ymin Or e.Y > m_Ymax Then Return False
        Dim i As Integer
        Dim x As Integer

        'Cursor
        If m_CursorVisible Then
            ' Grabbing the principal line also snaps it to the pointer column at once.
            x = GetXFromFrec(m_CursorFrec)
            If Abs(e.X - x) < 2 Then
                Cursor = Cursors.VSplit
                m_CursorMoviendo = True
                CursorFrec = GetFrecFromX(e.X)
                Return True
            End If
        End If

        'ArmonicosFrec
        If m_CursorArmVisible Then
            ' Each harmonic line sits at base * (i + 1). The grabbed harmonic number is kept in
            ' m_CursorArmIndice so later drags and key steps divide by the same i + 1.
            For i = 0 To CURSOR_MAX_ARM - 1
                x = GetXFromFrec(m_CursorArmFrec * (i + 1))
                If Abs(e.X - x) < 2 Then
                    Cursor = Cursors.VSplit
                    m_CursorArmMoviendo = True
                    m_CursorArmIndice = i
                    CursorArmFrec = GetFrecFromX(e.X) / (m_CursorArmIndice + 1)
                    Return True
                End If
            Next
        End If

        'BandasFrec
        If m_CursorBandasVisible Then
            ' The band centre is tested before its sidelines, so it wins when they coincide.
            x = GetXFromFrec(m_CursorBandasFrec)
            If Abs(e.X - x) < 2 Then
                Cursor = Cursors.VSplit
                m_CursorBandasFrecMoviendo = True
                CursorBandasFrec = GetFrecFromX(e.X)
                Return True
            End If
            ' i = 0 falls on the centre line, which was already tested above with the same
            ' position. So an index stored from this loop is never zero.
            For i = -5 To 5
                x = GetXFromFrec(m_CursorBandasFrec + i * m_CursorBandasDelta)
                If Abs(e.X - x) < 2 Then
                    Cursor = Cursors.VSplit
                    m_CursorBandasDeltaMoviendo = True
                    m_CursorBandasDeltaIndice = i
                    ' Derives the spacing from the grabbed sideline. Example: centre 1000 Hz and
                    ' sideline i = 2 dragged to 1060 Hz give a delta of 30 Hz.
                    CursorBandasDelta = (GetFrecFromX(e.X) - m_CursorBandasFrec) / m_CursorBandasDeltaIndice
                    Return True
                End If
            Next
        End If

        'PicosNivel
        If m_CursorPicosVisible Then
            ' The peak level is a horizontal line, so this test uses Y and the vertical axis
            ' mapping.
            Dim y As Integer = GetYFromAmp(m_CursorPicosNivel)
            If Abs(e.Y - y) < 2 Then
                Cursor = Cursors.HSplit
                m_CursorPicosMoviendo = True
                CursorPicosNivel = GetAmpFromY(e.Y)
                Return True
            End If
        End If

        'Activos
        If m_CursorVisible And CursorActivo = TipoDeCursor.Principal Then
            Cursor = Cursors.VSplit
            m_CursorMoviendo = True
            CursorFrec = BuscarFrecuenciaDeLaLineaMasCercana(e.Location)
            Return True
        ElseIf m_CursorArmVisible And CursorActivo = TipoDeCursor.ArmonicoFrec Then
            Cursor = Cursors.VSplit
            m_CursorArmMoviendo = True
            ' Reuses the harmonic number from the last grab, so the clicked point becomes that
            ' harmonic, not the base.
            CursorArmFrec = GetFrecFromX(e.X) / (m_CursorArmIndice + 1)
            Return True
        ElseIf m_CursorBandasVisible And CursorActivo = TipoDeCursor.BandasFrec Then
            Cursor = Cursors.VSplit
            m_CursorBandasFrecMoviendo = True
            CursorBandasFrec = GetFrecFromX(e.X)
            Return True
        ElseIf m_CursorBandasVisible And CursorActivo = TipoDeCursor.BandasDelta Then
            Cursor = Cursors.VSplit
            m_CursorBandasDeltaMoviendo = True
            ' Uses the sideline index from the last grab to turn the clicked frequency into a
            ' spacing.
            CursorBandasDelta = (GetFrecFromX(e.X) - m_CursorBandasFrec) / m_CursorBandasDeltaIndice
            Return True
        ElseIf m_CursorPicosVisible And CursorActivo = TipoDeCursor.Picos Then
            Cursor = Cursors.HSplit
            m_CursorPicosMoviendo = True
            CursorPicosNivel = GetAmpFromY(e.Y)
            Return True
        End If

        ' False lets the caller treat the click some other way.
        Return False
    End Function

    ''' <summary>
    ''' Clears all five drag flags whatever button was released, so no cursor keeps following the
    ''' mouse.
    ''' </summary>
    Private Sub CursorMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        m_CursorMoviendo = False
        m_CursorArmMoviendo = False
        m_CursorBandasFrecMoviendo = False
        m_CursorBandasDeltaMoviendo = False
        m_CursorPicosMoviendo = False
    End Sub

    ''' <summary>
    ''' Steps are fractions of one horizontal division. Example: a span from 0 to 1000 Hz with 10
    ''' divisions gives StepFrec = 1000 / 10 / 10 = 10 Hz, StepFrec2 = 0.5 Hz and StepFrec3 = 0.025
    ''' Hz. Returns True when the key was used for the cursor or the zoom.
    ''' </summary>
    Private Function CursorKey(ByVal KeyData As System.Windows.Forms.Keys) As Boolean
        Dim StepFrec As Single = (m_Fsup - m_Finf) / 10 / Preferencias.EspDivisionesX
        Dim StepFrec2 As Single = StepFrec / 20
        Dim StepFrec3 As Single = StepFrec2 / 20
        If KeyData = Keys.Left Then
            CursorActivoFrec -= StepFrec
            Return True
        ElseIf KeyData = Keys.Right Then
            CursorActivoFrec += StepFrec
            Return True
        ElseIf KeyData = (Keys.LButton Or Keys.MButton Or Keys.Space Or Keys.Control) Then
            CursorActivoFrec -= StepFrec2
            Return True
        ElseIf KeyData = (Keys.LButton Or Keys.RButton Or Keys.MButton Or Keys.Space Or Keys.Control) Then
            CursorActivoFrec += StepFrec2
            Return True
        ElseIf KeyData = (Keys.LButton Or Keys.MButton Or Keys.Space Or Keys.Alt) Then
            CursorActivoFrec -= StepFrec3
            Return True
        ElseIf KeyData = (Keys.LButton Or Keys.RButton Or Keys.MButton Or Keys.Space Or Keys.Alt) Then
            CursorActivoFrec += StepFrec3
            Return True
        ElseIf KeyData = Keys.Up Or KeyData = Keys.Add Or KeyData = Keys.Oemplus Then
            ZoomMas()
            Return True
        ElseIf KeyData = Keys.Down Or KeyData = Keys.Subtract Or KeyData = Keys.OemMinus Then
            ZoomMenos()
            Return True
        ElseIf m_CursorPicosVisible Then
            If m_EscalaAmp = EscAmp.Lineal Then
                If KeyData = Keys.PageUp Then
                    CursorPicosNivel += m_EjeYMax / Preferencias.EspDivisionesY / 5
                ElseIf KeyData = Keys.PageDown Then
                    CursorPicosNivel -= m_EjeYMax / Preferencias.EspDivisionesY / 5
                ElseIf KeyData = (Keys.LButton Or Keys.Space Or Keys.Control) Then
                    CursorPicosNivel += m_EjeYMax / Preferencias.EspDivisionesY / 50
                ElseIf KeyData = (Keys.RButton Or Keys.Space Or Keys.Control) Then
                    CursorPicosNivel -= m_EjeYMax / Preferencias.EspDivisionesY / 50
                ElseIf KeyData = (Keys.LButton Or Keys.Space Or Keys.Alt) Then
                    CursorPicosNivel += m_EjeYMax / Preferencias.EspDivisionesY / 500
                ElseIf KeyData = (Keys.RButton Or Keys.Space Or Keys.Alt) Then
                    CursorPicosNivel -= m_EjeYMax / Preferencias.EspDivisionesY / 500
                End If
            ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
                ' On a logarithmic scale the level is multiplied or divided instead, by factors of
                ' about 1.122, 1.0116 and 1.00115. This keeps each step the same size on screen at
                ' any level.
                If KeyData = Keys.PageUp Then
                    CursorPicosNivel *= Pow(10, 0.05)
                ElseIf KeyData = Keys.PageDown Then
                    CursorPicosNivel /= Pow(10, 0.05)
                ElseIf KeyData = (Keys.LButton Or Keys.Space Or Keys.Control) Then
                    CursorPicosNivel *= Pow(10, 0.005)
                ElseIf KeyData = (Keys.RButton Or Keys.Space Or Keys.Control) Then
                    CursorPicosNivel /= Pow(10, 0.005)
                ElseIf KeyData = (Keys.LButton Or Keys.Space Or Keys.Alt) Then
                    CursorPicosNivel *= Pow(10, 0.0005)
                ElseIf KeyData = (Keys.RButton Or Keys.Space Or Keys.Alt) Then
                    CursorPicosNivel /= Pow(10, 0.0005)
                End If
            End If
        End If
        ' Peak-level keys change the level but still reach this False, as do keys that were not
        ' recognised.
        Return False
    End Function
#End Region
#End Region

#Region " Dibujo "
    ''' <summary>
    ''' BeginUpdate and EndUpdate form a nesting counter. Paint draws only when it is back at zero,
    ''' so calls must be balanced.
    ''' </summary>
    Public Sub BeginUpdate()
        m_ActualizarEnable += 1
    End Sub

    Public Sub EndUpdate()
        m_ActualizarEnable -= 1
    End Sub

    Private Sub DiagramaDeEsp_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            ' Draws the whole control area. Any exception during drawing is caught here and leaves
            ' that paint unfinished.
            If m_ActualizarEnable = 0 Then DibujarGrafico(e.Graphics, New RectangleF(0, 0, Width, Height), False, False)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DiagramaDeEsp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The layout depends on the control size, so a resize repaints everything.
        Invalidate()
    End Sub
#Region " Dibujar Cursor "
    ''' <summary>
    ''' Invalidates every visible overlay box. If the cursor was drawn, it also invalidates a
    ''' 3-pixel strip around its column over the plot height and 10x10 boxes at its two value
    ''' markers. The 1x1 rectangle at the origin ensures Update always has a region to paint. The
    ''' second pass reads the same fields after the first paint, so any positions that paint stored
    ''' are repainted as well.
    ''' </summary>
    Private Sub ActualizarCursor()
        Dim Alto As Integer = m_Ymax - m_Ymin
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorDibujado Then
            Me.Invalidate(New Rectangle(m_CursorPosX - 1, m_Ymin, 3, Alto))
            Me.Invalidate(New Rectangle(m_CursorValorX - 5, m_CursorValorY - 5, 10, 10))
            Me.Invalidate(New Rectangle(m_CursorValorRefX - 5, m_CursorValorRefY - 5, 10, 10))
        End If
        Me.Invalidate(New Rectangle(0, 0, 1, 1))
        Me.Update()
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorDibujado Then
            Me.Invalidate(New Rectangle(m_CursorPosX - 1, m_Ymin, 3, Alto))
            Me.Invalidate(New Rectangle(m_CursorValorX - 5, m_CursorValorY - 5, 10, 10))
            Me.Invalidate(New Rectangle(m_CursorValorRefX - 5, m_CursorValorRefY - 5, 10, 10))
        End If
        Me.Update()
    End Sub

    ''' <summary>
    ''' Same two-pass scheme as ActualizarCursor, applied to the strip and value marker of each of
    ''' the CURSOR_MAX_ARM harmonic lines.
    ''' </summary>
    Private Sub ActualizarCursorArm()
        Dim Alto As Integer = m_Ymax - m_Ymin
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorArmDibujado Then
            For i As Integer = 0 To CURSOR_MAX_ARM - 1
                Me.Invalidate(New Rectangle(m_CursorArmPosX(i) - 1, m_Ymin, 3, Alto))
                Me.Invalidate(New Rectangle(m_CursorArmValorX(i) - 5, m_CursorArmValorY(i) - 5, 10, 10))
            Next
        End If
        Me.Invalidate(New Rectangle(0, 0, 1, 1))
        Me.Update()
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorArmDibujado Then
            For i As Integer = 0 To CURSOR_MAX_ARM - 1
                Me.Invalidate(New Rectangle(m_CursorArmPosX(i) - 1, m_Ymin, 3, Alto))
                Me.Invalidate(New Rectangle(m_CursorArmValorX(i) - 5, m_CursorArmValorY(i) - 5, 10, 10))
            Next
        End If
        Me.Update()
    End Sub

    ''' <summary>
    ''' Same two-pass scheme, applied to both the upper and lower lines and their value markers for
    ''' each of the CURSOR_MAX_BANDAS bands.
    ''' </summary>
    Private Sub ActualizarCursorBandas()
        Dim Alto As Integer = m_Ymax - m_Ymin
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorBandasDibujado Then
            For i As Integer = 0 To CURSOR_MAX_BANDAS - 1
                Me.Invalidate(New Rectangle(m_CursorBandasPosSupX(i) - 1, m_Ymin, 3, Alto))
                Me.Invalidate(New Rectangle(m_CursorBandasPosInfX(i) - 1, m_Ymin, 3, Alto))
                Me.Invalidate(New Rectangle(m_CursorBandasValorSupX(i) - 5, m_CursorBandasValorSupY(i) - 5, 10, 10))
                Me.Invalidate(New Rectangle(m_CursorBandasValorInfX(i) - 5, m_CursorBandasValorInfY(i) - 5, 10, 10))
            Next
        End If
        Me.Invalidate(New Rectangle(0, 0, 1, 1))
        Me.Update()
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorBandasDibujado Then
            For i As Integer = 0 To CURSOR_MAX_BANDAS - 1
                Me.Invalidate(New Rectangle(m_CursorBandasPosSupX(i) - 1, m_Ymin, 3, Alto))
                Me.Invalidate(New Rectangle(m_CursorBandasPosInfX(i) - 1, m_Ymin, 3, Alto))
                Me.Invalidate(New Rectangle(m_CursorBandasValorSupX(i) - 5, m_CursorBandasValorSupY(i) - 5, 10, 10))
                Me.Invalidate(New Rectangle(m_CursorBandasValorInfX(i) - 5, m_CursorBandasValorInfY(i) - 5, 10, 10))
            Next
        End If
        Me.Update()
    End Sub

    ''' <summary>
    ''' Same two-pass scheme for the peak level. The strip is horizontal, spans the plot width and
    ''' is 3 pixels tall. The boxes are 14x17 and sit mostly above each of the m_CursorPicosCount
    ''' peak markers.
    ''' </summary>
    Private Sub ActualizarCursorPicos()
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorPicosDibujado Then
            Me.Invalidate(New Rectangle(m_Xmin, m_CursorPicosPosY - 1, m_Xmax - m_Xmin, 3))
            For i As Integer = 0 To m_CursorPicosCount - 1
                Me.Invalidate(New Rectangle(m_CursorPicosValorX(i) - 7, m_CursorPicosValorY(i) - 12, 14, 17))
            Next i
        End If
        Invalidate(New Rectangle(0, 0, 1, 1))
        Update()
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        If m_CursorPicosDibujado Then
            Me.Invalidate(New Rectangle(m_Xmin, m_CursorPicosPosY - 1, m_Xmax - m_Xmin, 3))
            For i As Integer = 0 To m_CursorPicosCount - 1
                Me.Invalidate(New Rectangle(m_CursorPicosValorX(i) - 7, m_CursorPicosValorY(i) - 12, 14, 17))
            Next i
        End If
        Update()
    End Sub
#End Region

#Region " Dibujar Selector "
    ''' <summary>
    ''' Repaints the column span between the two ends with a 2-pixel margin; xMax is a width despite
    ''' its name. Example: Desde 120 and Hasta 80 give xMin 78 and width 120 - 78 + 4 = 46, covering
    ''' 78 to 124.
    ''' </summary>
    Private Sub ActualizarSelector(ByVal Desde As Integer, ByVal Hasta As Integer)
        Dim Alto As Integer = m_Ymax - m_Ymin
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        Dim xMin As Integer = Min(Desde, Hasta) - 2
        Dim xMax As Integer = Max(Desde, Hasta) - xMin + 4
        Invalidate(New Rectangle(xMin, m_Ymin, xMax, Alto))
        Update()
        If m_RefNombre.Visible Then Me.Invalidate(m_RefNombre.Rec)
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        If m_RefCursor.Visible Then Me.Invalidate(m_RefCursor.Rec)
        If m_RefCursorPic.Visible Then Me.Invalidate(m_RefCursorPic.Rec)
        If m_RefCursorArm.Visible Then Me.Invalidate(m_RefCursorArm.Rec)
        If m_RefCursorBnd.Visible Then Me.Invalidate(m_RefCursorBnd.Rec)
        If m_RefEtiquetas.Visible Then Me.Invalidate(m_RefEtiquetas.Rec)
        Update()
    End Sub

    ''' <summary>
    ''' Repaints two spans, for example the old and new extent of a selection, and refreshes only
    ''' the selector box among the overlays.
    ''' </summary>
    Private Sub ActualizarSelector(ByVal Desde1 As Integer, ByVal Hasta1 As Integer, ByVal Desde2 As Integer, ByVal Hasta2 As Integer)
        Dim Alto As Integer = m_Ymax - m_Ymin
        If m_RefSelector.Visible Then Me.Invalidate(m_RefSelector.Rec)
        Dim xMin1 As Integer = Min(Desde1, Hasta1) - 2
        Dim xMax1 As Integer = Max(Desde1, Hasta1) - xMin1 + 4
        Dim xMin2 As Integer = Min(Desde2, Hasta2) - 2
        Dim xMax2 As Integer = Max(Desde2, Hasta2) - xMin2 + 4
        Invalidate(New Rectangle(xMin1, m_Ymin, xMax1, Alto))
        Invalidate(New Rectangle(xMin2, m_Ymin, xMax2, Alto))
        Update()
        If m_RefSelector.Visible Then
            Me.Invalidate(m_RefSelector.Rec)
            Update()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Clamps to the plot edges outside m_Finf..m_Fsup, so off-range lines are drawn at the border.
    ''' Example: range 0 to 1000 Hz over columns 50 to 850 puts 250 Hz at 50 + 800 * 250 / 1000 =
    ''' 250.
    ''' </summary>
    Private Function GetXFromFrec(ByVal Value As Single) As Integer
        If Value < m_Finf Then
            Return m_Xmin
        ElseIf Value > m_Fsup Then
            Return m_Xmax
        End If
        Return m_Xmin + (m_Xmax - m_Xmin) * (Value - m_Finf) / (m_Fsup - m_Finf)
    End Function
    ''' <summary>
    ''' Inverse of GetXFromFrec without clamping, so a column outside the plot gives a frequency
    ''' outside the range. With the same numbers, column 250 gives 250 Hz.
    ''' </summary>
    Private Function GetFrecFromX(ByVal X As Integer) As Single
        Return m_Finf + (X - m_Xmin) * (m_Fsup - m_Finf) / (m_Xmax - m_Xmin)
    End Function
#End Region

End Class
