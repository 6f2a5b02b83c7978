' Draws a spectrum chart and its overlays onto a Graphics surface of width W and height H.
' DibujarEsp maps the amplitude array m_Lineas onto the frequency window m_Finf..m_Fsup, using
' either a linear or a log10 amplitude scale. It then marks labels, peaks, sidebands, harmonics
' and the main cursor on the trace. DibujarCursores, DibujarEtiquetas and the selector methods add
' the vertical and horizontal guide lines, and DibujarTablas stacks the info tables. The drawing
' code treats positive Y as up, so text is drawn between ScaleTransform(1, -1) flips. When
' Exportar is False, marker and table positions are stored in control coordinates (m_Xmin + x,
' m_Ymax - y) in shared fields.
Imports System.Drawing.Drawing2D

Partial Public Class DEspectro

#Region " Declaraciones "
    'Eje Y Amplitud

    'Limites del eje X

    'Escala de amplitud

    'Límites de las líneas

    'Margenes de la grafica

    'Tablas

    'Selector

    'Cursor

    'Cursor armonicos

    'Cursor bandas laterales

    'Cursor de picos

#End Region

#Region " Dibujar "
    ''' <summary>
    ''' Builds one point per spectral line inside the visible window and draws them as a polyline,
    ''' or as a filled min/max band when there are many points. It then overlays X-shaped markers at
    ''' label, peak, sideband, harmonic and cursor frequencies and stores their amplitudes back into
    ''' the cursor fields.
    ''' </summary>
    Private Sub DibujarEsp(ByVal g As System.Drawing.Graphics, ByVal W As Single, ByVal H As Single, ByVal Exportar As Boolean, ByVal Imprimir As Boolean)
        ' At least two lines are required because the line spacing below divides by Length - 1.
        If m_Lineas Is Nothing OrElse m_Lineas.Length <= 1 Then
            Exit Sub
        End If

        Dim FacX As Single
        Dim FacY As Single
        Dim FacLin As Single
        Dim p As Pen
        Dim MaxDibujo As Single
        Dim MinDibujo As Single
        Dim InterCuantificacion As Single
        Dim DeltaIni As Integer
        Dim DeltaFin As Integer
        Dim i As Integer
        Dim ValorEscalado As Single
        Dim Puntos() As PointF
        Dim XF As Single
        Dim YF As Single

        ' FacX is pixels per frequency unit, FacY is pixels per amplitude unit, and FacLin is
        ' pixels per decade on the log scale. For example, W = 500 with a 0..1000 window gives
        ' FacX = 0.5.
        FacX = W / (m_Fsup - m_Finf)
        FacY = H / m_EjeYMax
        FacLin = H / (m_EjeYLogMax - m_EjeYLogMin)
        Puntos = Nothing

        If m_EspResaltado Then
            p = New Pen(GetColorTrans(Preferencias.ColorEspBold, Imprimir), 2)
        Else
            p = New Pen(GetColorTrans(Preferencias.ColorEsp, Imprimir), 0.2)
        End If

        ' Scaled values are clamped to ten times the control height so that huge or infinite
        ' amplitudes still give finite coordinates for GDI+.
        MaxDibujo = 10 * Me.Height
        MinDibujo = -10 * Me.Height

        ' Line n sits at frequency n * InterCuantificacion. For example, m_Fmax = 1000 with 401
        ' lines gives a spacing of 2.5.
        InterCuantificacion = m_Fmax / (m_Lineas.Length - 1)

        DeltaIni = CInt(Math.Floor(m_Finf / InterCuantificacion))

        If DeltaIni < 0 Then DeltaIni = 0
        If DeltaIni >= m_Lineas.Length Then DeltaIni = m_Lineas.Length - 1

        DeltaFin = CInt(Math.Ceiling(m_Fsup / InterCuantificacion))

        If DeltaFin < 0 Then DeltaFin = 0
        If DeltaFin >= m_Lineas.Length Then DeltaFin = m_Lineas.Length - 1

        ' ReDim takes an upper bound, so the array holds DeltaFin - DeltaIni + 1 points, one per
        ' line in the range.
        ReDim Puntos(DeltaFin - DeltaIni)

        i = 0

        If m_EscalaAmp = EscAmp.Lineal Then
            For n As Integer = DeltaIni To DeltaFin
                Puntos(i).X = (n * InterCuantificacion - m_Finf) * FacX
                ValorEscalado = m_Lineas(n) * FacY
                If ValorEscalado > MaxDibujo Then ValorEscalado = MaxDibujo
                If ValorEscalado < MinDibujo Then ValorEscalado = MinDibujo
                Puntos(i).Y = ValorEscalado
                i += 1
            Next
        Else
            For n As Integer = DeltaIni To DeltaFin
                Puntos(i).X = (n * InterCuantificacion - m_Finf) * FacX
                ' Log10 is undefined for values of zero or below, so those lines are pinned to the
                ' bottom clamp.
                If m_Lineas(n) > 0 Then
                    ValorEscalado = (Math.Log10(m_Lineas(n)) - m_EjeYLogMin) * FacLin
                Else
                    ValorEscalado = MinDibujo
                End If

                If ValorEscalado > MaxDibujo Then ValorEscalado = MaxDibujo
                If ValorEscalado < MinDibujo Then ValorEscalado = MinDibujo

                Puntos(i).Y = ValorEscalado
                i += 1
            Next
        End If

        ' Below twice CANT_PUNTOS points, every point is drawn. DrawLines throws when given fewer
        ' than two points, and that exception is swallowed.
        If Puntos.Length < CANT_PUNTOS * 2 Then
            Try
                g.DrawLines(p, Puntos)
            Catch ex As Exception
            End Try
        Else
            ' Decimation splits the points into NP buckets of Delta points each. Each bucket's
            ' highest point fills PtosL from the front and its lowest point fills it from the
            ' back. PtosL therefore traces the upper envelope left to right and returns along the
            ' lower envelope, which gives a closed outline. For example, 1000 points with Delta =
            ' 3 give NP = 334 and 668 outline points.
            Dim Delta As Integer = CInt(Math.Floor(Puntos.Length / CANT_PUNTOS))
            Dim NP As Integer = CInt(Math.Ceiling(Puntos.Length / Delta))
            Dim pto As Integer
            Dim pto2 As Integer
            Dim ptoInv As Integer
            Dim PtosL(2 * NP - 1) As PointF

            For i2 = 0 To NP - 1
                ptoInv = PtosL.Length - i2 - 1
                pto = i2 * Delta

                pto2 = pto + Delta
                ' The last bucket can be short, so pto2 is capped at the array length. pto itself
                ' stays in range because i2 < NP = ceil(Length / Delta).
                If pto2 > Puntos.Length Then pto2 = Puntos.Length

                ' Both envelope slots start from the bucket's first point, and the inner loop then
                ' replaces them with the bucket's maximum and minimum.
                PtosL(i2) = Puntos(pto)
                PtosL(ptoInv) = Puntos(pto)

                For index As Integer = pto + 1 To pto2 - 1
                    If Puntos(index).Y > PtosL(i2).Y Then
                        PtosL(i2) = Puntos(index)
                    End If

                    If Puntos(index).Y < PtosL(ptoInv).Y Then
                        PtosL(ptoInv) = Puntos(index)
                    End If
                Next
            Next

            p.Width = 0.25
            If m_EspResaltado Then
                g.FillClosedCurve(New SolidBrush(Preferencias.ColorEspBold), PtosL)
            Else
                g.FillClosedCurve(New SolidBrush(Preferencias.ColorEsp), PtosL)
            End If
            g.DrawLines(p, PtosL)
        End If

        ' Points are dotted only when they are sparser than one per 5 pixels. For example, 100
        ' points on W = 800 gives 500 < 800, so dots of radius 2 are drawn.
        p.Width = 0.5
        If Puntos.Length * 5 < W Then
            Dim R As Integer = 2

            Dim Bs As New SolidBrush(p.Color)

            For Each Pt As PointF In Puntos
                g.FillEllipse(Bs, CSng(Pt.X - R), CSng(Pt.Y - R), 2 * R, 2 * R)
            Next
        End If

        ' A label frequency below zero means the label does not apply. Otherwise the frequency is
        ' rounded to the nearest line, and its amplitude is written to Valor. Valor becomes -1
        ' when the frequency has no line.
        If m_EtiquetasVisibles Then
            Dim FI As Single

            p.Color = Preferencias.ColorEtiquetas

            For Each et2 As IEtiqueta In M_Etiquetas
                FI = et2.GetFrecuencia(RpmValida(), m_Rpm)

                If FI >= 0 Then
                    i = CInt(Math.Round(FI / InterCuantificacion))

                    If i >= 0 And i < m_Lineas.Length Then
                        et2.Valor = m_Lineas(i)
                        XF = (i * InterCuantificacion - m_Finf) * FacX

                        If m_EscalaAmp = EscAmp.Lineal Then
                            YF = et2.Valor * FacY
                        Else
                            YF = (Math.Log10(et2.Valor) - m_EjeYLogMin) * FacLin
                        End If

                        ' The 3-pixel margin matches the half-width of the cross, so markers
                        ' partly outside the window are still drawn.
                        If XF > -3 And XF < W + 3 And YF > -H And YF < H Then
                            g.DrawLine(p, XF - 3, YF - 3, XF + 3, YF + 3)
                            g.DrawLine(p, XF - 3, YF + 3, XF + 3, YF - 3)
                        End If
                    Else
                        et2.Valor = -1
                    End If
                Else
                    et2.Valor = -1
                End If
            Next
        End If

        ' Peak markers are shown only when the threshold level lies within the linear Y range
        ' 0..m_EjeYMax.
        If m_CursorPicosVisible And m_CursorPicosNivel >= 0 And _
        m_CursorPicosNivel <= m_EjeYMax Then
            Dim Indice As Integer
            Dim ValorX As Single
            Dim ValorY As Single
            Dim Bs As New SolidBrush(Preferencias.ColorCursorPicos)
            Dim SF As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far}

            p.Color = Preferencias.ColorCursorPicos

            ' BuscarPicos must run first, because it fills m_CursorPicosCount and
            ' m_CursorPicosIndices, which the loop reads.
            BuscarPicos()

            Dim Fnt As New Font(Preferencias.Fuente.FontFamily, 7)

            For n As Integer = 0 To m_CursorPicosCount - 1
                Indice = m_CursorPicosIndices(n)
                ' Only peaks inside the drawn line range are marked, even if they exist elsewhere
                ' in the spectrum.
                If Indice >= DeltaIni And Indice <= DeltaFin Then
                    ValorX = (Indice * InterCuantificacion - m_Finf) * FacX

                    If m_EscalaAmp = EscAmp.Lineal Then
                        ValorY = m_Lineas(Indice) * FacY
                    Else
                        ValorY = (Math.Log10(m_Lineas(Indice)) - m_EjeYLogMin) * FacLin
                    End If

                    If ValorX > -3 And ValorX < W + 3 And ValorY > -H And ValorY < H Then
                        ' The stored position converts upward chart coordinates into downward
                        ' control coordinates. It is skipped on export so that an export-sized
                        ' render does not overwrite the on-screen positions.
                        If Exportar = False Then
                            m_CursorPicosValorX(n) = CInt(m_Xmin + ValorX)
                            m_CursorPicosValorY(n) = CInt(m_Ymax - ValorY)
                        End If

                        g.DrawLine(p, ValorX - 3, ValorY - 3, ValorX + 3, ValorY + 3)
                        g.DrawLine(p, ValorX - 3, ValorY + 3, ValorX + 3, ValorY - 3)

                        ' Text is flipped so it is not drawn mirrored, which is why the Y
                        ' coordinate is negated. The second flip restores the transform.
                        g.ScaleTransform(1, -1)
                        g.DrawString(CStr(n + 1), Fnt, Bs, CSng(ValorX + 1), CSng(-ValorY - 2), SF)
                        g.ScaleTransform(1, -1)
                    End If
                End If
            Next
        End If

        ' Sidebands sit at the centre frequency plus and minus multiples of m_CursorBandasDelta.
        ' For example, a centre of 100 with a delta of 10 puts ii = 2 at 120 and 80. At ii = 0 the
        ' upper and lower markers both land on the centre.
        If m_CursorBandasVisible Then
            Dim Fbnd As Integer
            Dim FDeltaBnd As Integer

            p.Color = Preferencias.ColorCursorBandas

            Fbnd = CInt(Math.Round(m_CursorBandasFrec / InterCuantificacion))
            If Fbnd >= 0 And Fbnd < m_Lineas.Length Then
                m_CursorBandasValor = m_Lineas(Fbnd)
            End If

            For ii As Integer = 0 To CURSOR_MAX_BANDAS - 1
                FDeltaBnd = CInt(Math.Round((m_CursorBandasFrec + ii * m_CursorBandasDelta) / InterCuantificacion))
                If FDeltaBnd >= 0 AndAlso FDeltaBnd < m_Lineas.Length Then
                    XF = (FDeltaBnd * InterCuantificacion - m_Finf) * FacX

                    If m_EscalaAmp = EscAmp.Lineal Then
                        YF = m_Lineas(FDeltaBnd) * FacY
                    Else
                        YF = (Math.Log10(m_Lineas(FDeltaBnd)) - m_EjeYLogMin) * FacLin
                    End If

                    If XF > -3 AndAlso XF < W + 3 AndAlso YF > -H AndAlso YF < H Then
                        If Exportar = False Then
                            m_CursorBandasValorSupX(ii) = CInt(m_Xmin + XF)
                            m_CursorBandasValorSupY(ii) = CInt(m_Ymax - YF)
                        End If

                        g.DrawLine(p, XF - 3, YF - 3, XF + 3, YF + 3)
                        g.DrawLine(p, XF - 3, YF + 3, XF + 3, YF - 3)
                    End If
                End If

                FDeltaBnd = CInt(Math.Round((m_CursorBandasFrec - ii * m_CursorBandasDelta) / InterCuantificacion))

                If FDeltaBnd >= 0 AndAlso FDeltaBnd < m_Lineas.Length Then
                    XF = (FDeltaBnd * InterCuantificacion - m_Finf) * FacX

                    If m_EscalaAmp = EscAmp.Lineal Then
                        YF = m_Lineas(FDeltaBnd) * FacY
                    Else
                        YF = (Math.Log10(m_Lineas(FDeltaBnd)) - m_EjeYLogMin) * FacLin
                    End If

                    If XF > -3 AndAlso XF < W + 3 AndAlso YF > -H AndAlso YF < H Then
                        If Exportar = False Then
                            m_CursorBandasValorInfX(ii) = CInt(m_Xmin + XF)
                            m_CursorBandasValorInfY(ii) = CInt(m_Ymax - YF)
                        End If

                        g.DrawLine(p, XF - 3, YF - 3, XF + 3, YF + 3)
                        g.DrawLine(p, XF - 3, YF + 3, XF + 3, YF - 3)
                    End If
                End If
            Next
        End If

        ' Harmonic ii is at (ii + 1) times the base frequency. Harmonics beyond the last line get
        ' the value -1.
        If m_CursorArmVisible Then
            Dim FArm As Integer
            p.Color = Preferencias.ColorCursorArm

            For ii As Integer = 0 To CURSOR_MAX_ARM - 1
                FArm = CInt(Math.Round(m_CursorArmFrec * (ii + 1) / InterCuantificacion))
                If FArm >= 0 And FArm < m_Lineas.Length Then
                    m_CursorArmValor(ii) = m_Lineas(FArm)
                    XF = (FArm * InterCuantificacion - m_Finf) * FacX

                    If m_EscalaAmp = EscAmp.Lineal Then
                        YF = m_CursorArmValor(ii) * FacY
                    Else
                        YF = (Math.Log10(m_CursorArmValor(ii)) - m_EjeYLogMin) * FacLin
                    End If

                    If XF > -3 And XF < W + 3 And YF > -H And YF < H Then
                        If Exportar = False Then
                            m_CursorArmValorX(ii) = CInt(m_Xmin + XF)
                            m_CursorArmValorY(ii) = CInt(m_Ymax - YF)
                        End If

                        g.DrawLine(p, XF - 3, YF - 3, XF + 3, YF + 3)
                        g.DrawLine(p, XF - 3, YF + 3, XF + 3, YF - 3)
                    End If
                Else
                    m_CursorArmValor(ii) = -1
                End If
            Next
        End If

        If m_CursorVisible Then
            ' The main cursor is marked only while its frequency lies inside the visible window.
            ' Its value becomes -1 if the frequency has no line.
            If m_CursorFrec >= m_Finf And m_CursorFrec <= m_Fsup Then
                Dim FC As Integer
                FC = CInt(Math.Round(m_CursorFrec / InterCuantificacion))
                If FC >= 0 And FC < m_Lineas.Length Then
                    m_CursorValor = m_Lineas(FC)
                    XF = (FC * InterCuantificacion - m_Finf) * FacX

                    If m_EscalaAmp = EscAmp.Lineal Then
                        YF = m_CursorValor * FacY
                    Else
                        YF = (Math.Log10(m_CursorValor) - m_EjeYLogMin) * FacLin
                    End If

                    If XF > -3 And XF < W + 3 And YF > -H And YF < H Then
                        If Exportar = False Then
                            m_CursorValorX = CInt(m_Xmin + XF)
                            m_CursorValorY = CInt(m_Ymax - YF)
                        End If

                        p.Color = Preferencias.ColorCursor
                        g.DrawLine(p, XF - 3, YF - 3, XF + 3, YF + 3)
                        g.DrawLine(p, XF - 3, YF + 3, XF + 3, YF - 3)
                    End If
                Else
                    m_CursorValor = -1
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shades the band between the two selector frequencies whichever order they are in, and draws
    ''' nothing when they are equal. The band covers Y from 0 to H.
    ''' </summary>
    Private Sub DibujarSelector(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        If m_SelectorVisible = False Then Exit Sub

        Dim R As Single
        Dim Xinf As Single
        Dim Xsup As Single

        R = m_Fsup - m_Finf
        Xinf = (m_SelectorFinf - m_Finf) * W / R
        Xsup = (m_SelectorFsup - m_Finf) * W / R

        If Xsup > Xinf Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorTransparente), _
                            Xinf, 0, Xsup - Xinf, H)
        End If

        If Xinf > Xsup Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorTransparente), _
                            Xsup, 0, Xinf - Xsup, H)
        End If
    End Sub

    ''' <summary>
    ''' Does the same as DibujarSelector but with the print colour, and covers Y from -H to 0.
    ''' </summary>
    Private Sub DibujarSelectorImp(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        If m_SelectorVisible = False Then Exit Sub

        Dim R As Single
        Dim Xinf As Single
        Dim Xsup As Single

        R = m_Fsup - m_Finf
        Xinf = (m_SelectorFinf - m_Finf) * W / R
        Xsup = (m_SelectorFsup - m_Finf) * W / R

        If Xsup > Xinf Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorImpresion), _
                            Xinf, -H, Xsup - Xinf, H)
        End If

        If Xinf > Xsup Then
            g.FillRectangle(New SolidBrush(Preferencias.GetColorSelectorImpresion), _
                            Xsup, -H, Xinf - Xsup, H)
        End If
    End Sub

    ''' <summary>
    ''' Draws the full-height vertical cursor lines, and the horizontal peak-threshold line, using
    ''' the same frequency-to-pixel mapping as DibujarEsp. When not exporting, it records their
    ''' control X positions for later use.
    ''' </summary>
    Private Sub DibujarCursores(ByVal g As System.Drawing.Graphics, ByVal W As Single, ByVal H As Single, ByVal Exportar As Boolean)
        If m_CursorPicosVisible Then
            Dim p As Pen
            Dim alturaCursor As Integer

            p = New Pen(Preferencias.ColorCursorPicos, 0.2)
            p.DashStyle = Preferencias.EstiloCursor
            Try
                If m_EscalaAmp = EscAmp.Lineal Then
                    ' On the log scale, a threshold of zero or below gives an infinite height.
                    ' CInt then throws, the exception is caught, and no line is drawn or recorded.
                    alturaCursor = CInt(m_CursorPicosNivel * H / m_EjeYMax)
                Else
                    alturaCursor = CInt((Math.Log10(m_CursorPicosNivel) - m_EjeYLogMin) * H / (m_EjeYLogMax - m_EjeYLogMin))
                End If

                If Exportar = False Then m_CursorPicosPosY = CInt(m_Ymax - alturaCursor)
                If alturaCursor >= 0 And alturaCursor <= H Then
                    g.DrawLine(p, 0, alturaCursor, W, alturaCursor)
                End If
            Catch ex As Exception
            End Try
        End If

        If m_CursorBandasVisible Then
            Try
                Dim p As New Pen(Preferencias.ColorCursorBandas, 0.2)
                Dim Fc As Single
                Dim FCabs As Integer
                Dim FCaux1 As Single
                Dim FCaux2 As Single

                p.DashStyle = Preferencias.EstiloCursorAux

                FCaux1 = m_CursorBandasFrec
                FCaux2 = m_CursorBandasFrec

                ' Exactly five sidebands per side are drawn here, with indices 1..5 of the
                ' position arrays. Index 0 receives the centre line afterwards.
                For n As Integer = 1 To 5
                    FCaux1 += m_CursorBandasDelta
                    FCabs = CInt(W * (FCaux1 - m_Finf) / (m_Fsup - m_Finf))
                    If Exportar = False Then m_CursorBandasPosSupX(n) = CInt(FCabs + m_Xmin)
                    If FCabs >= 0 And FCabs <= W Then
                        g.DrawLine(p, FCabs, -H, FCabs, +H)
                    End If

                    FCaux2 -= m_CursorBandasDelta
                    FCabs = CInt(W * (FCaux2 - m_Finf) / (m_Fsup - m_Finf))
                    If Exportar = False Then m_CursorBandasPosInfX(n) = CInt(FCabs + m_Xmin)
                    If FCabs >= 0 And FCabs <= W Then
                        g.DrawLine(p, FCabs, -H, FCabs, +H)
                    End If
                Next

                p.DashStyle = Preferencias.EstiloCursor

                Fc = m_CursorBandasFrec
                FCabs = CInt(W * (Fc - m_Finf) / (m_Fsup - m_Finf))
                If FCabs >= 0 And FCabs <= W Then
                    g.DrawLine(p, FCabs, -H, FCabs, +H)
                End If

                If Exportar = False Then m_CursorBandasPosSupX(0) = CInt(FCabs + m_Xmin)
                If Exportar = False Then m_CursorBandasPosInfX(0) = CInt(FCabs + m_Xmin)
            Catch ex As Exception
            End Try
        End If

        If m_CursorArmVisible Then
            Dim p As Pen
            Dim Fc As Single
            Dim FCabs As Integer

            p = New Pen(Preferencias.ColorCursorArm, 0.2)
            Try
                Fc = m_CursorArmFrec

                ' Lines are drawn at Fc, 2Fc, 3Fc and so on. Only the fundamental uses the main
                ' dash style, and the rest use the auxiliary style.
                For ii As Integer = 0 To CURSOR_MAX_ARM - 1
                    FCabs = CInt(W * (Fc - m_Finf) / (m_Fsup - m_Finf))
                    If Exportar = False Then m_CursorArmPosX(ii) = CInt(FCabs + m_Xmin)
                    If ii = 0 Then
                        p.DashStyle = Preferencias.EstiloCursor
                    Else
                        p.DashStyle = Preferencias.EstiloCursorAux
                    End If

                    If FCabs >= 0 And FCabs <= W Then
                        g.DrawLine(p, FCabs, -H, FCabs, +H)
                    End If

                    Fc = Fc + m_CursorArmFrec

                Next
            Catch ex As Exception
            End Try
        End If

        If m_CursorVisible Then
            Dim p As New Pen(Preferencias.ColorCursor, 0.2)
            Dim Fc As Single
            Dim FCabs As Integer
            p.DashStyle = Preferencias.EstiloCursor
            Try
                Fc = m_CursorFrec
                FCabs = CInt(W * (Fc - m_Finf) / (m_Fsup - m_Finf))
                If Exportar = False Then m_CursorPosX = CInt(FCabs + m_Xmin)
                If FCabs >= 0 And FCabs <= W Then
                    g.DrawLine(p, FCabs, -H, FCabs, +H)
                End If
            Catch ex As Exception
            End Try
        End If

        ' These flags record which cursors were visible when this render ran.
        m_CursorDibujado = m_CursorVisible
        m_CursorArmDibujado = m_CursorArmVisible
        m_CursorBandasDibujado = m_CursorBandasVisible
        m_CursorPicosDibujado = m_CursorPicosVisible
    End Sub

    ''' <summary>
    ''' For each label that applies and falls inside the window, draws a dashed vertical line with a
    ''' boxed, rotated name at the top edge.
    ''' </summary>
    Private Sub DibujarEtiquetas(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        If m_EtiquetasVisibles = False Then Exit Sub
        Dim FbandaAbs As Integer
        Dim p As Pen
        Dim fnt As Font
        Dim Bs As SolidBrush
        Dim Bs2 As SolidBrush
        Dim SF As StringFormat
        Dim Fase As Single
        Dim Dim2F As SizeF
        Dim UM As Drawing2D.Matrix

        fnt = New Font(Preferencias.Fuente.FontFamily, 8)
        p = New Pen(Preferencias.ColorEtiquetas, 0.2)
        Bs = New SolidBrush(Preferencias.ColorEtiquetas)
        Bs2 = New SolidBrush(Preferencias.ColorGrafico)
        SF = New StringFormat With {.LineAlignment = StringAlignment.Near, .Alignment = StringAlignment.Center}

        For Each et2 As IEtiqueta In M_Etiquetas
            Fase = CSng(et2.GetFrecuencia(RpmValida(), m_Rpm))

            If Fase >= 0 Then
                FbandaAbs = CInt(W * (Fase - m_Finf) / (m_Fsup - m_Finf))

                If FbandaAbs >= 0 And FbandaAbs <= W Then
                    Dim2F = g.MeasureString(et2.Nombre, fnt)
                    Dim2F.Width += 2
                    Dim2F.Height += 2

                    Try
                        p.DashStyle = Preferencias.EstiloCursor
                        g.DrawLine(p, FbandaAbs, -H, FbandaAbs, +H) 'vert
                        p.DashStyle = DashStyle.Solid

                        ' Width and height are swapped because the text is drawn rotated. The box
                        ' sits against the top edge at H.
                        g.FillRectangle(Bs2, FbandaAbs - Dim2F.Height / 2, _
                                    H - Dim2F.Width, Dim2F.Height, Dim2F.Width)

                        g.DrawRectangle(p, FbandaAbs - Dim2F.Height / 2, _
                                    H - Dim2F.Width, Dim2F.Height, Dim2F.Width)
                    Catch ex As Exception
                    End Try

                    ' The transform is saved and then reassigned from UM, so the flip and rotation
                    ' used for the vertical text do not leak into later drawing.
                    UM = g.Transform
                    g.ScaleTransform(1, -1)
                    g.RotateTransform(270)

                    SF.LineAlignment = StringAlignment.Center
                    SF.Alignment = StringAlignment.Far
                    Try
                        g.DrawString(et2.Nombre, fnt, Bs, H, CSng(FbandaAbs + 1), SF)
                    Catch ex As Exception
                    End Try

                    g.Transform = UM
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stacks the tables downward from Y + 2 in a fixed order. Each call returns the height it
    ''' used, and hidden tables return 0, so they leave no gap. The measured line height of "0"
    ''' serves as the row height.
    ''' </summary>
    Private Sub DibujarTablas(ByVal g As System.Drawing.Graphics, ByVal X As Single, ByVal Y As Single, ByVal Exportar As Boolean)
        Dim AnchoLetra As Integer
        Dim Yc As Single

        SetTablas(g)

        AnchoLetra = CInt(g.MeasureString("0", Preferencias.Fuente).Height)
        Yc = Y + 2

        Yc += DibujarTabla(m_RefNombre, g, X - 2, Yc, AnchoLetra, Exportar)

        Yc += DibujarTabla(m_RefSelector, g, X - 2, Yc, AnchoLetra, Exportar)

        Yc += DibujarTabla(m_RefCursor, g, X - 2, Yc, AnchoLetra, Exportar)

        Yc += DibujarTabla(m_RefCursorArm, g, X - 2, Yc, AnchoLetra, Exportar)

        Yc += DibujarTabla(m_RefCursorBnd, g, X - 2, Yc, AnchoLetra, Exportar)

        Yc += DibujarTabla(m_RefCursorPic, g, X - 2, Yc, AnchoLetra, Exportar)

        Yc += DibujarTabla(m_RefEtiquetas, g, X - 2, Yc, AnchoLetra, Exportar)
    End Sub
    ''' <summary>
    ''' Returns the body rows plus one header row plus a 5-pixel gap. For example, 3 rows at Hf = 14
    ''' give 42 + 14 + 5 = 61.
    ''' </summary>
    Private Function DibujarTabla(ByVal T As Tabla, ByVal g As System.Drawing.Graphics, ByVal X As Single, ByVal Y As Single, ByVal Hf As Single, ByVal Exportar As Boolean) As Single
        If T.Visible = False Then Return 0

        Dim AnchoTabla As Integer = T.GetTotalWidth
        Dim AltoTabla As Integer = CInt(T.GetFilasCount() * Hf)

        DibujarRecuadro(T, g, CInt(Hf), X, Y, AnchoTabla, AltoTabla, Exportar)

        Return AltoTabla + Hf + 5
    End Function

    ''' <summary>
    ''' Draws a table right-aligned to X: the body rectangle R ends 3 pixels left of X and starts
    ''' one row below Y, which leaves room for the header. Rt is the outer frame and includes the
    ''' header row and the padding.
    ''' </summary>
    Private Sub DibujarRecuadro(ByVal T As Tabla, ByVal g As System.Drawing.Graphics, _
                                ByVal Hfila As Integer, ByVal X As Single, ByVal Y As Single, _
                                ByVal W As Single, ByVal H As Single, ByVal Exportar As Boolean)
        Dim p As New Pen(Color.FromArgb(102, 102, 126))
        Dim R As Rectangle = New Rectangle(CInt(X - W - 3), CInt(Y + Hfila), CInt(W), CInt(H))

        Dim Rt As New Rectangle(R.Left - 3, R.Top - Hfila, R.Width + 6, R.Height + Hfila + 3)

        g.FillRectangle(Brushes.White, Rt)
        g.DrawRectangle(p, Rt)

        'fila encabezado
        g.FillRectangle(Brushes.LightGray, R.Left - 1, R.Top - Hfila + 1, R.Width + 3, Hfila - 1)
        g.DrawLine(New Pen(Color.FromArgb(200, 201, 216)), R.Left - 2, R.Top - Hfila + 1, R.Left - 2, R.Bottom - 1)
        g.DrawLine(New Pen(Color.FromArgb(200, 201, 216)), R.Right + 2, R.Top - Hfila + 1, R.Right + 2, R.Bottom - 1)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), R.Left, R.Top - 1, R.Right, R.Top - 1)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), R.Left - 1, R.Bottom + 1, R.Right + 1, R.Bottom + 1)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), R.Left - 1, R.Top, R.Left - 1, R.Bottom)
        g.DrawLine(New Pen(Color.FromArgb(102, 102, 126)), R.Right + 1, R.Top, R.Right + 1, R.Bottom)

        g.DrawRectangle(Pens.LightGray, R.Left - 2, R.Top - 2, R.Width + 4, R.Height + 4)

        Dim Pen As New Pen(Preferencias.ColorDivisiones)
        Dim Bs As New SolidBrush(Preferencias.ColorFuente)

        'horizontales
        Dim Yact As Integer
        Dim NF As Integer
        Dim SF As StringFormat

        Yact = R.Top
        ' There are GetFilasCount - 1 separators, one between each pair of rows.
        For fila As Integer = 0 To T.GetFilasCount - 2
            Yact += Hfila
            g.DrawLine(Pen, R.Left, Yact, R.Right, Yact)
        Next

        'líneas verticales
        Dim XL As Integer
        XL = R.Left
        ' Separators are drawn only after visible columns. The last column has none, because the
        ' frame closes it.
        For columna As Integer = 0 To T.Columnas - 2
            If T.ColumnaVisibles(columna) = True Then
                XL += T.GetColWidth(columna)
                g.DrawLine(Pen, XL, R.Top, XL, R.Bottom)
            End If
        Next

        SF = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

        'Contenido
        XL = R.Left

        ' Text is laid out column by column, so hidden rows and columns take no space. Visibility
        ' here comes from Filas and FilaVisibles, while the frame height comes from GetFilasCount.
        For columna As Integer = 0 To T.Columnas - 1
            If T.ColumnaVisibles(columna) = True Then
                Yact = R.Top
                NF = T.GetColWidth(columna)

                For fila As Integer = 0 To T.Filas - 1
                    If T.FilaVisibles(fila) = True Then
                        g.DrawString(T.Texto(fila, columna), Preferencias.Fuente, Bs, _
                                        New RectangleF(XL, Yact, CSng(NF), CSng(Hfila)), SF)
                        Yact += Hfila
                    End If
                Next

                XL += NF
            End If
        Next

        'Titulos
        If T.Titulo IsNot Nothing Then
            SF.LineAlignment = StringAlignment.Near
            g.DrawString(T.Titulo, Preferencias.Fuente, Bs, CSng(Rt.Left + Rt.Width / 2), CSng(Rt.Top), SF)
        End If

        ' The slightly enlarged outer rectangle is stored on the table only for on-screen renders.
        If Exportar = False Then
            T.SetRec(Rt.X - 1, Rt.Y - 1, Rt.Width + 3, Rt.Height + 3)
        End If
    End Sub

    ''' <summary>
    ''' For the screen, keeps the RGB bits and replaces the alpha with &amp;HB0 (176 of 255). For
    ''' printing, returns the colour unchanged. And binds tighter than Or, so the mask is applied
    ''' before the alpha is added.
    ''' </summary>
    Private Function GetColorTrans(ByVal Clr As Color, ByVal Imprimir As Boolean) As Color
        If Imprimir Then
            Return Clr
        Else
            Dim N As Integer
            N = Clr.ToArgb

            Return Color.FromArgb(N And (16777215) Or &HB0000000)
        End If
    End Function

    ''' <summary>
    ''' Scales each channel to 75 percent, for example 200 becomes 150. The screen version gets
    ''' alpha &amp;HD0 (208), and the print version is opaque.
    ''' </summary>
    Private Function GetColorOscuro(ByVal Clr As Color, ByVal Imprimir As Boolean) As Color
        Dim R, G, B As Integer
        Dim BM As Single

        BM = Clr.GetBrightness() / 2 'Luminosidad no tiene tanto efecto
        R = CInt(Clr.R * 0.75)
        G = CInt(Clr.G * 0.75)
        B = CInt(Clr.B * 0.75)

        If Imprimir Then
            Return Color.FromArgb(R, G, B)
        Else
            Return Color.FromArgb((R << 16) Or (G << 8) Or B Or &HD0000000)
        End If
    End Function

#End Region
End Class
