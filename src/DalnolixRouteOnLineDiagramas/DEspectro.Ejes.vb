' Draws the axes and the reference spectrum trace of a spectrum chart with GDI+: frequency labels
' below the plot, optional order labels above it, and a linear or logarithmic amplitude scale on
' the left. Each axis routine has a matching size function (GetEjeFHeight, GetEjeXHeight,
' GetEjeYWidth) that measures text with the same font, so the layout can reserve room before
' drawing. The routines share the displayed range m_Finf..m_Fsup, the amplitude limits m_EjeYMax
' or m_EjeYLogMin..m_EjeYLogMax, and the division counts in Preferencias. DibujarRef also writes
' cursor state (m_CursorRefValor and the cursor pixel position) that other members of the class
' can read.
Partial Public Class DEspectro

    ''' <summary>
    ''' Labels sit just below the baseline at y = 3 with top alignment, so they hang under the plot.
    ''' How many intermediate labels fit is chosen by comparing one label's width with the spacing
    ''' of the divisions.
    ''' </summary>
    Private Sub DibujarEjeF(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim i As Integer
        Dim s As String
        Dim x As Single
        Dim DeltaF As Single = m_Fsup - m_Finf

        Dim Pincel As New SolidBrush(Preferencias.ColorFuente)
        Dim Formato As New StringFormat
        Formato.LineAlignment = StringAlignment.Near
        Formato.Alignment = StringAlignment.Near
        '-- Valor mínimo en el origen
        s = FrecSinUndToString(m_Finf, DeltaF, 3)
        g.DrawString(s, Preferencias.Fuente, Pincel, 0, 3, Formato)
        '-- Valores intermedios en la horizontal o vertical según espacio disponible
        Dim localX As Single = g.MeasureString(FrecSinUndToString(DeltaF, DeltaF, 3), Preferencias.Fuente).Width
        If localX < (2 * W / Preferencias.EspDivisionesX / 3) Then
            Formato.Alignment = StringAlignment.Center
            For i = 1 To Preferencias.EspDivisionesX - 1
                x = i * W / Preferencias.EspDivisionesX
                s = FrecSinUndToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, 3, Formato)
            Next i
        ElseIf localX < (4 * W / Preferencias.EspDivisionesX / 3) Then
            Formato.Alignment = StringAlignment.Center
            For i = 2 To CInt(Preferencias.EspDivisionesX / 2 - 1) Step 2
                x = i * W / Preferencias.EspDivisionesX
                s = FrecSinUndToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, 3, Formato)
            Next i
            For i = Preferencias.EspDivisionesX - 2 To CInt(Preferencias.EspDivisionesX / 2 - 1) Step -2
                x = i * W / Preferencias.EspDivisionesX
                s = FrecSinUndToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, 3, Formato)
            Next i
        ElseIf localX < (8 * W / Preferencias.EspDivisionesX / 3) Then
            Formato.Alignment = StringAlignment.Center
            For i = 4 To CInt(Preferencias.EspDivisionesX / 4 - 1) Step 4
                x = i * W / Preferencias.EspDivisionesX
                s = FrecSinUndToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, 3, Formato)
            Next i
            For i = Preferencias.EspDivisionesX - 4 To CInt(Preferencias.EspDivisionesX / 4 - 1) Step -4
                x = i * W / Preferencias.EspDivisionesX
                s = FrecSinUndToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, 3, Formato)
            Next i
        End If

        '-- Máxima frecuencia en la derecha
        Formato.Alignment = StringAlignment.Far
        s = FrecSinUndToString(m_Fsup, DeltaF, 3)
        ' Far alignment at x = W makes the right edge of the text meet the right end of the axis,
        ' so the last label is not clipped.
        g.DrawString(s, Preferencias.Fuente, Pincel, W, 3, Formato)
        '-- Leyenda eje F
        Formato.LineAlignment = StringAlignment.Far
        Formato.Alignment = StringAlignment.Center
        ' The axis title is centred at W/2, with its bottom edge on H, on the second text row that
        ' GetEjeFHeight reserves.
        s = TxtFrecuencia & " " & UnidadFrecToString()
        g.DrawString(s, Preferencias.Fuente, Pincel, W / 2, H, Formato)
        '-- El valor RMS de la vibración total lo dibujamos en el máximo de la frecuencia
        Dim TotalRMSx As Single = GetRmsTotal()
        If TotalRMSx > 0 Then
            Dim locW1 As Integer, locW2 As Integer
            locW1 = CInt(g.MeasureString(s, Preferencias.Fuente).Width)
            s = TxtRMSTotal & " = " & ValorConUndEjeToString(TotalRMSx, 4)
            locW2 = CInt(g.MeasureString(s, Preferencias.Fuente).Width)
            ' The title spans W/2 ± locW1/2, and the RMS text spans W - locW2 to W. They stay
            ' apart only when W/2 + locW1/2 < W - locW2, which is the same as locW1 + 2*locW2 < W.
            ' Example: with W = 600 and a title 200 wide, the RMS text must be narrower than 200.
            If locW1 + 2 * locW2 < W Then
                Formato.LineAlignment = StringAlignment.Far
                Formato.Alignment = StringAlignment.Far
                g.DrawString(s, Preferencias.Fuente, Pincel, W, H, Formato)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Two rows of text (values and title) plus 5 units of margin. The height is measured on
    ''' m_Finf's text only to get one line of the font.
    ''' </summary>
    Private Function GetEjeFHeight(ByVal g As Graphics) As Integer
        Dim locAlto As Integer = CInt(g.MeasureString(m_Finf.ToString, Preferencias.Fuente).Height)
        Return 5 + 2 * locAlto
    End Function
    ''' <summary>
    ''' Draws the order axis above the plot, at y = -3 with bottom alignment, over the same
    ''' m_Finf..m_Fsup range but formatted with OrdenToString. It returns without drawing under the
    ''' same two conditions that make GetEjeXHeight return 0.
    ''' </summary>
    Private Sub DibujarEjeX(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        If Not m_OrdenVisible OrElse Not RpmValida Then Exit Sub
        Dim i As Integer
        Dim s As String
        Dim x As Single
        Dim DeltaF As Single = m_Fsup - m_Finf

        Dim Pincel As New SolidBrush(Preferencias.ColorFuente)
        Dim Formato As New StringFormat
        '-- Valor mínimo arriba a la izquierda
        Formato.LineAlignment = StringAlignment.Far
        Formato.Alignment = StringAlignment.Near
        s = OrdenToString(m_Finf, DeltaF, 3)
        g.DrawString(s, Preferencias.Fuente, Pincel, 0, -3, Formato)
        '-- Valores intermedios en la horizontal o vertical según espacio disponible
        Dim localX As Single = g.MeasureString(OrdenToString(DeltaF, DeltaF, 3), Preferencias.Fuente).Width
        If localX < (2 * W / Preferencias.EspDivisionesX / 3) Then
            Formato.Alignment = StringAlignment.Center
            For i = 1 To Preferencias.EspDivisionesX - 1
                x = i * W / Preferencias.EspDivisionesX
                s = OrdenToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, -3, Formato)
            Next i
        ElseIf localX < (4 * W / Preferencias.EspDivisionesX / 3) Then
            Formato.Alignment = StringAlignment.Center
            For i = 2 To CInt(Preferencias.EspDivisionesX / 2 - 1) Step 2
                x = i * W / Preferencias.EspDivisionesX
                s = OrdenToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, -3, Formato)
            Next i
            For i = Preferencias.EspDivisionesX - 2 To CInt(Preferencias.EspDivisionesX / 2 - 1) Step -2
                x = i * W / Preferencias.EspDivisionesX
                s = OrdenToString(m_Finf + i * DeltaF / Preferencias.EspDivisionesX, DeltaF, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, x, -3, Formato)
            Next i
        End If
        '-- Máxima frecuencia en la derecha
        Formato.Alignment = StringAlignment.Far
        s = OrdenToString(m_Fsup, DeltaF, 3)
        g.DrawString(s, Preferencias.Fuente, Pincel, W, -3, Formato)
    End Sub
    ''' <summary>
    ''' Returning 0 whenever DibujarEjeX would skip drawing means the layout reserves no empty band
    ''' for the order axis.
    ''' </summary>
    Private Function GetEjeXHeight(ByVal g As Graphics) As Integer
        If Not m_OrdenVisible Then Return 0
        If Not RpmValida Then Return 0
        Dim locAlto As Integer = CInt(g.MeasureString(m_Finf.ToString, Preferencias.Fuente).Height)
        Return 5 + locAlto
    End Function
    ''' <summary>
    ''' Y grows upward as negative values here: the origin is the bottom of the axis, and -H is its
    ''' top. Tick marks are drawn to the left of x = 0, and labels are right-aligned at x = -3.
    ''' </summary>
    Private Sub DibujarEjeYLin(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim i As Single
        Dim y As Single
        Dim s As String
        Dim j As Integer

        Dim Pincel As New SolidBrush(Preferencias.ColorFuente)
        Dim Lapiz As New Pen(Preferencias.ColorEje, 0.2)
        Dim Formato As New StringFormat

        '-- Divisiones pequeñas del eje Y
        For y = 0 To Preferencias.EspDivisionesY Step 0.2
            i = -y * H / Preferencias.EspDivisionesY
            g.DrawLine(Lapiz, -3, i, 0, i)
        Next y
        '-- Divisiones grandes del eje Y
        For j = 0 To Preferencias.EspDivisionesY
            y = -j * H / Preferencias.EspDivisionesY
            'División del eje
            g.DrawLine(Lapiz, -5, y, 0, y)
        Next j
        '-- Eje Y (obliga a g.SmoothingMode = Drawing2D.SmoothingMode.Default)
        g.DrawLine(Lapiz, 0, 0, 0, -H)

        '-- Rótulo del valor mínimo
        Formato.Alignment = StringAlignment.Far
        Formato.LineAlignment = StringAlignment.Far
        Dim locAlto As Integer
        s = ValorSinUnidadToString(0, 3)
        'Rótulo arriba a la derecha del eje
        g.DrawString(s, Preferencias.Fuente, Pincel, -3, 0, Formato)
        locAlto = CInt(g.MeasureString(s, Preferencias.Fuente).Height)
        ' Labels are thinned so that 1.5 label heights fit in the gap between labeled divisions.
        ' Example: with H = 300 and 10 divisions, the gap is 30, so a 14-high label (21 with the
        ' margin) fits on every division. A 25-high label falls to every second division.
        If locAlto * 1.5 < H / Preferencias.EspDivisionesY Then
            'Rótulos a todos los valores sin superposición
            Formato.LineAlignment = StringAlignment.Center
            For j = 1 To Preferencias.EspDivisionesY - 1
                y = j * H / Preferencias.EspDivisionesY
                s = ValorSinUnidadToString(j * m_EjeYMax / Preferencias.EspDivisionesY, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, -3, -y, Formato)
            Next j
        ElseIf locAlto * 1.5 < 2 * H / Preferencias.EspDivisionesY Then
            'Rótulo cada 2 valores sin superposición
            Formato.LineAlignment = StringAlignment.Center
            For j = 2 To Preferencias.EspDivisionesY - 2 Step 2
                y = j * H / Preferencias.EspDivisionesY
                s = ValorSinUnidadToString(j * m_EjeYMax / Preferencias.EspDivisionesY, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, -3, -y, Formato)
            Next j
        ElseIf locAlto * 1.5 < 4 * H / Preferencias.EspDivisionesY Then
            'Rótulo cada 4 valores sin superposición
            Formato.LineAlignment = StringAlignment.Center
            For j = 4 To Preferencias.EspDivisionesY - 4 Step 4
                y = j * H / Preferencias.EspDivisionesY
                s = ValorSinUnidadToString(j * m_EjeYMax / Preferencias.EspDivisionesY, 3)
                g.DrawString(s, Preferencias.Fuente, Pincel, -3, -y, Formato)
            Next j
        End If
        '-- Rótulos del valor máximo
        Formato.LineAlignment = StringAlignment.Near
        ' Near line alignment at -H makes the top label hang below the top of the axis instead of
        ' sticking out above it.
        s = ValorSinUnidadToString(m_EjeYMax, 3)
        g.DrawString(s, Preferencias.Fuente, Pincel, -3, -H, Formato)
        '-- Leyenda eje Y
        Dim initMatrix As Drawing2D.Matrix = g.Transform
        g.RotateTransform(270)
        Formato.LineAlignment = StringAlignment.Near
        Formato.Alignment = StringAlignment.Center
        s = LeyendaYToString()
        g.DrawString(s, Preferencias.Fuente, Pincel, H / 2, -W, Formato)
        ' Restoring the saved matrix keeps the rotation from affecting any drawing that comes
        ' after.
        g.Transform = initMatrix
    End Sub

    ''' <summary>
    ''' The logarithmic axis has one major division per decade from m_EjeYLogMin to m_EjeYLogMax.
    ''' Its labels are the powers 10^(min + j).
    ''' </summary>
    Private Sub DibujarEjeYLog(ByVal g As Graphics, ByVal W As Single, ByVal H As Single)
        Dim i As Integer
        Dim y As Single
        Dim s As String
        Dim j As Integer

        Dim Pincel As New SolidBrush(Preferencias.ColorFuente)
        Dim Lapiz As New Pen(Preferencias.ColorEje, 0.2)
        Dim Formato As New StringFormat
        ' Every vertical position below is a multiple of H / DeltaEjeYLog, the height of one
        ' decade.
        Dim DeltaEjeYLog = m_EjeYLogMax - m_EjeYLogMin

        '-- Divisiones pequeñas del eje Y
        For j = 2 To 9
            ' Minor ticks go at log10(2)..log10(9) inside each decade, the usual log grid.
            ' Example: with 3 decades in H = 300, the "2" tick sits about 30 units above each
            ' decade's base (0.301 × 100). Positions are rounded to whole units by CInt.
            Dim logIncr = CSng(Math.Log10(j))
            For i = 0 To DeltaEjeYLog - 1
                y = CInt(-(i + logIncr) * H / DeltaEjeYLog)
                g.DrawLine(Lapiz, -3, y, 0, y)
            Next
        Next
        '-- Divisiones grandes del eje Y
        For j = 0 To DeltaEjeYLog
            y = CInt(-j * H / DeltaEjeYLog)
            'División del eje
            g.DrawLine(Lapiz, -5, y, 0, y)
        Next j

        '-- Eje Y (obliga a g.SmoothingMode = Drawing2D.SmoothingMode.Default)
        g.DrawLine(Lapiz, 0, 0, 0, -H)

        '-- Rótulo del valor mínimo
        Formato.Alignment = StringAlignment.Far
        Formato.LineAlignment = StringAlignment.Far
        Dim locAlto As Integer
        Dim valorLog As Single = CSng(10 ^ m_EjeYLogMin)
        s = ValorSinUndEjeToString(valorLog, 1)
        'Rótulo arriba a la derecha del eje
        g.DrawString(s, Preferencias.Fuente, Pincel, -3, 0, Formato)
        locAlto = CInt(g.MeasureString(s, Preferencias.Fuente).Height)
        ' The same thinning rule as the linear axis, measured against the height of one decade
        ' instead of one division.
        If locAlto * 1.5 < H / DeltaEjeYLog Then
            'Rótulos a todos los valores
            Formato.LineAlignment = StringAlignment.Center
            For j = 1 To DeltaEjeYLog - 1
                y = CInt(j * H / DeltaEjeYLog)
                valorLog = CSng(10 ^ (m_EjeYLogMin + j))
                s = ValorSinUndEjeToString(valorLog, 1)
                g.DrawString(s, Preferencias.Fuente, Pincel, -3, -y, Formato)
            Next j
        ElseIf locAlto * 1.5 < 2 * H / DeltaEjeYLog Then
            'Rótulo cada 2 valores sin superposición
            Formato.LineAlignment = StringAlignment.Center
            For j = 2 To DeltaEjeYLog - 2 Step 2
                y = CInt(j * H / DeltaEjeYLog)
                valorLog = CSng(10 ^ (m_EjeYLogMin + j))
                s = ValorSinUndEjeToString(valorLog, 1)
                g.DrawString(s, Preferencias.Fuente, Pincel, -3, -y, Formato)
            Next j
        ElseIf locAlto * 1.5 < 4 * H / DeltaEjeYLog Then
            'Rótulo cada 4 valores sin superposición
            Formato.LineAlignment = StringAlignment.Center
            For j = 4 To DeltaEjeYLog - 4 Step 4
                y = CInt(j * H / DeltaEjeYLog)
                valorLog = CSng(10 ^ (m_EjeYLogMin + j))
                s = ValorSinUndEjeToString(valorLog, 1)
                g.DrawString(s, Preferencias.Fuente, Pincel, -3, -y, Formato)
            Next j
        End If
        '-- Rótulos del valor máximo
        Formato.LineAlignment = StringAlignment.Near
        valorLog = CSng(10 ^ m_EjeYLogMax)
        s = ValorSinUndEjeToString(valorLog, 1)
        g.DrawString(s, Preferencias.Fuente, Pincel, -3, -H, Formato)
        '-- Leyenda eje Y
        Dim initMatrix As Drawing2D.Matrix = g.Transform
        g.RotateTransform(270)
        Formato.LineAlignment = StringAlignment.Near
        Formato.Alignment = StringAlignment.Center
        s = LeyendaYToString()
        g.DrawString(s, Preferencias.Fuente, Pincel, H / 2, -W, Formato)
        g.Transform = initMatrix
    End Sub

    '-- Determina el ancho máximo del eje Y incluyendo la leyenda, porque el rótulo con mayor ancho se lo considera en dirección perpendicular al eje Y
    Public Function GetEjeYWidth(ByVal g As Graphics) As Integer
        Dim i As Single
        Dim s As String
        Dim locAncho As Integer = 0
        If m_EscalaAmp = EscAmp.Lineal Then
            For j As Integer = 0 To Preferencias.EspDivisionesY
                i = j * m_EjeYMax / Preferencias.EspDivisionesY
                s = ValorSinUndEjeToString(i, 3)
                locAncho = CInt(Math.Max(locAncho, g.MeasureString(s, Preferencias.Fuente).Width))
            Next j
        Else
            Dim locMax As Integer = m_EjeYLogMax - m_EjeYLogMin
            Dim x As Single
            For j As Integer = 0 To locMax
                x = CSng(10 ^ (m_EjeYLogMin + j))
                s = ValorSinUndEjeToString(x, 1)
                locAncho = CInt(Math.Max(locAncho, g.MeasureString(s, Preferencias.Fuente).Width))
            Next j
        End If
        locAncho = CInt(2 + locAncho + g.MeasureString(LeyendaYToString(), Preferencias.Fuente).Height)
        Return locAncho
    End Function

    ''' <summary>
    ''' Draws the stored reference spectrum as amplitude against frequency, limited to the visible
    ''' frequency range. It needs at least two lines to work out the line spacing. Amplitudes map to
    ''' positive Y here.
    ''' </summary>
    Private Sub DibujarRef(ByVal g As Graphics, ByVal W As Single, ByVal H As Single, ByVal Exportar As Boolean, ByVal Imprimir As Boolean)
        If Not m_RefVisible OrElse m_RefLineas Is Nothing OrElse m_RefLineas.Length <= 1 Then Exit Sub

        '-- Parámetro de escala X e Y
        Dim xw As Single = W / (m_Fsup - m_Finf)
        Dim yh As Single = H / m_EjeYMax
        Dim yhlog As Single = H / (m_EjeYLogMax - m_EjeYLogMin)
        '-- Configuración del color y grosor de líneas
        Dim GraficoLapiz As New Pen(GetColorTrans(Preferencias.ColorRef, Imprimir), 0.2)
        '-- Determina los valores máximos y mínimos del espectro
        Dim locValMax As Single = 10 * Me.Height
        Dim locValMin As Single = -10 * Me.Height
        '-- Dibuja el espectro con líneas verticales de frecuencia - amplitud
        Dim deltaF = m_RefFmax / (m_RefLineas.Length - 1)
        ' Floor for the first index and Ceiling for the last also take the lines just outside the
        ' view, so the trace reaches both edges. Both indexes are then clamped to the array.
        ' Example: with a view of 100..200 and deltaF = 2.5, the indexes are 40..80, which gives
        ' 41 points.
        Dim local_ti As Integer = CInt(Math.Floor(m_Finf / deltaF))
        If local_ti < 0 Then local_ti = 0
        If local_ti >= m_RefLineas.Length Then local_ti = m_RefLineas.Length - 1
        Dim local_tf As Integer = CInt(Math.Ceiling(m_Fsup / deltaF))
        If local_tf < 0 Then local_tf = 0
        If local_tf >= m_RefLineas.Length Then local_tf = m_RefLineas.Length - 1
        ' There is one point for each line from local_ti to local_tf inclusive, filled in order by
        ' locIndex.
        Dim locPoints(local_tf - local_ti) As PointF
        Dim locIndex As Integer = 0
        Dim locY As Single
        If m_EscalaAmp = EscAmp.Lineal Then
            For i As Integer = local_ti To local_tf
                locPoints(locIndex).X = (i * deltaF - m_Finf) * xw
                locY = m_RefLineas(i) * yh
                If locY > locValMax Then locY = locValMax
                If locY < locValMin Then locY = locValMin
                locPoints(locIndex).Y = locY
                locIndex += 1
            Next i
        Else
            For i As Integer = local_ti To local_tf
                locPoints(locIndex).X = (i * deltaF - m_Finf) * xw
                locY = CSng((Math.Log10(m_RefLineas(i)) - m_EjeYLogMin) * yhlog)
                If locY > locValMax Then locY = locValMax
                If locY < locValMin Then locY = locValMin
                locPoints(locIndex).Y = locY
                locIndex += 1
            Next i
        End If
        ' Up to CANT_PUNTOS * 2 = 4800 points are drawn one by one as a polyline. Above that, the trace is
        ' thinned into a filled envelope.
        If locPoints.Length < CANT_PUNTOS * 2 Then
            'Cuando son pocos puntos lo dibujamos en una polilínea 
            Try
                ' If DrawLines throws, the exception is swallowed and only the polyline is
                ' missing; the dots and cursor below are still drawn.
                g.DrawLines(GraficoLapiz, locPoints)
            Catch ex As System.Exception
            End Try
        Else
            ' Points are grouped so that roughly CANT_PUNTOS groups remain. Example: 10000 points
            ' with CANT_PUNTOS = 2400 gives 4 points per group and 2500 groups. The last group may
            ' be shorter.
            Dim PuntosXGrupo = CInt(Math.Floor(locPoints.Length / CANT_PUNTOS))
            Dim CantidadGrupos As Integer = CInt(Math.Ceiling(locPoints.Length / PuntosXGrupo))
            ' Each group gives two points: its highest Y, going from the front of Puntos, and its
            ' lowest Y, going from the back. Read in order, Puntos runs along the top edge from
            ' left to right and returns along the bottom edge from right to left, forming one
            ' closed outline.
            Dim Puntos(2 * CantidadGrupos - 1) As PointF
            'Cuando son muchos puntos dibujamos solo los extremos relativos y no todos los puntos
            Dim locIndiceInicial As Integer
            Dim locIndiceFinal As Integer
            Dim locIndiceFinalVallecito As Integer
            For i As Integer = 0 To CantidadGrupos - 1
                ' The mirrored slot for the minimum of group i is Length - 1 - i, so group 0's
                ' minimum closes the outline at the last position.
                locIndiceFinalVallecito = Puntos.Length - i - 1
                locIndiceInicial = i * PuntosXGrupo
                locIndiceFinal = locIndiceInicial + PuntosXGrupo
                If locIndiceFinal > locPoints.Length Then locIndiceFinal = locPoints.Length
                Puntos(i) = locPoints(locIndiceInicial)
                Puntos(locIndiceFinalVallecito) = locPoints(locIndiceInicial)
                For j As Integer = locIndiceInicial + 1 To locIndiceFinal - 1
                    If locPoints(j).Y > Puntos(i).Y Then Puntos(i) = locPoints(j)
                    If locPoints(j).Y < Puntos(locIndiceFinalVallecito).Y Then Puntos(locIndiceFinalVallecito) = locPoints(j)
                Next j
            Next i
            ' Filling the outline shows the band between the local minima and maxima. The outline
            ' is then stroked with the same pen as the sparse trace.
            g.FillClosedCurve(New SolidBrush(Preferencias.ColorRef), Puntos)
            g.DrawLines(GraficoLapiz, Puntos)
        End If

        '-- Máximo zoom mostramos los puntos del espectro
        If locPoints.Length * 5 < W Then
            Dim Radio As Integer = 2
            Using Pincel As New SolidBrush(GraficoLapiz.Color)
                For Each locPoint In locPoints
                    g.FillEllipse(Pincel, locPoint.X - Radio, locPoint.Y - Radio, 2 * Radio, 2 * Radio)
                Next
            End Using
        End If

        '-- Dibuja el cursor coincidente con la línea de referencia
        If m_CursorVisible And m_CursorFrec >= m_Finf And m_CursorFrec <= m_Fsup Then
            Dim Indice = CInt(m_CursorFrec / deltaF)
            If Indice >= 0 And Indice < m_RefLineas.Length Then
                m_CursorRefValor = m_RefLineas(Indice)
                Dim xIndice As Single = (Indice * deltaF - m_Finf) * xw
                Dim yIndice As Single
                If m_EscalaAmp = EscAmp.Lineal Then
                    yIndice = m_CursorRefValor * yh
                Else
                    yIndice = CSng((Math.Log10(m_CursorRefValor) - m_EjeYLogMin) * yhlog)
                End If
                ' The cursor pixel position is stored only for on-screen drawing, so an export
                ' does not overwrite it. The Y value is turned into a control pixel by subtracting
                ' it from m_Ymax.
                If Not Exportar Then
                    m_CursorValorRefX = CInt(m_Xmin + xIndice)
                    m_CursorValorRefY = CInt(m_Ymax - yIndice)
                End If
                ' The X-shaped marker (6 units across, in the cursor colour) is drawn only when
                ' its centre is within 3 units of the plot horizontally and within ±H vertically.
                ' The cursor state above is updated even when the marker is not drawn.
                If xIndice > -3 And xIndice < W + 3 And yIndice > -H And yIndice < H Then
                    GraficoLapiz.Color = Preferencias.ColorCursor
                    g.DrawLine(GraficoLapiz, CSng(xIndice - 3), CSng(yIndice - 3), CSng(xIndice + 3), CSng(yIndice + 3))
                    g.DrawLine(GraficoLapiz, CSng(xIndice - 3), CSng(yIndice + 3), CSng(xIndice + 3), CSng(yIndice - 3))
                End If
            Else
                m_CursorRefValor = -1
            End If
        End If
    End Sub

End Class
