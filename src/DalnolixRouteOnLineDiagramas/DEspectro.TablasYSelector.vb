' Builds the text tables drawn on the spectrum control and handles its mouse, wheel and key input,
' including dragging the frequency selector band. SetTablas fills the cells of each table and
' measures their pixel widths with the Graphics it is given. Mouse events first classify the
' pointer with CheckMousePosition. They then offer the event to the selector, cursor and pan
' handlers in that fixed order, and the first handler that claims it stops the rest. The selector
' keeps a lower and an upper frequency inside m_Finf..m_Fsup. Every change to it redraws through
' ActualizarSelector and raises OnSelectorMoved.
Imports System.Math

Partial Public Class DEspectro

    ''' <summary>
    ''' Fills every table's texts, widths and row or column visibility from the current control
    ''' state. The value columns take template widths measured from the largest expected value, not
    ''' from the value shown, so a column does not resize as the cursor moves.
    ''' </summary>
    Private Sub SetTablas(ByVal g As Graphics)
        Dim DeltaFrec As Single = m_Fsup - m_Finf
        ' Widths come from the upper display frequency formatted with 4 digits, plus a trailing
        ' space for padding; later frequency cells reuse these three widths.
        Dim EspWidthFrec As Integer = g.MeasureString(FrecConUndToString(m_Fsup, DeltaFrec, 4) + " ", Preferencias.Fuente).Width
        Dim EspWidthFrecSinUnd As Integer = g.MeasureString(FrecSinUndToString(m_Fsup, DeltaFrec, 4) + " ", Preferencias.Fuente).Width
        Dim EspWidthOrden As Integer = g.MeasureString(OrdenToString(m_Fsup, DeltaFrec, 4) + " ", Preferencias.Fuente).Width
        Dim EspWidthAmp, EspWidthAmpSinUnd As Integer
        ' In linear scale the amplitude template is the axis maximum; otherwise a fixed sample
        ' string sets the width of every amplitude cell.
        If m_EscalaAmp = EscAmp.Lineal Then
            EspWidthAmp = g.MeasureString(ValorConUnidadToString(m_EjeYMax, 4) + " ", Preferencias.Fuente).Width
            EspWidthAmpSinUnd = g.MeasureString(ValorSinUnidadToString(m_EjeYMax, 4) + " ", Preferencias.Fuente).Width
        Else
            EspWidthAmp = g.MeasureString("-888,88 dB", Preferencias.Fuente).Width
            EspWidthAmpSinUnd = g.MeasureString("-888,88", Preferencias.Fuente).Width
        End If
        ' Column 0 holds the row labels (spectrum and reference); column 1 holds the names, which
        ' are read here but not assigned.
        m_RefNombre(0, 0) = TxtEsp
        m_RefNombre(1, 0) = TxtRef
        m_RefNombre.Width(0, 0) = g.MeasureString(m_RefNombre(0, 0), Preferencias.Fuente).Width
        m_RefNombre.Width(1, 0) = g.MeasureString(m_RefNombre(1, 0), Preferencias.Fuente).Width
        ' A Nothing or empty spectrum name hides its row.
        If m_RefNombre(0, 1) Is Nothing OrElse m_RefNombre(0, 1).Length = 0 Then
            m_RefNombre.FilaVisibles(0) = False
        Else
            m_RefNombre.FilaVisibles(0) = True
            m_RefNombre.Width(0, 1) = g.MeasureString(m_RefNombre(0, 1), Preferencias.Fuente).Width
        End If
        ' The reference row needs the reference switched on, reference lines loaded and a
        ' non-empty name; any missing condition hides it.
        If Not m_RefVisible OrElse m_RefLineas Is Nothing OrElse m_RefNombre(1, 1) Is Nothing OrElse m_RefNombre(1, 1).Length = 0 Then
            m_RefNombre.FilaVisibles(1) = False
        Else
            m_RefNombre.FilaVisibles(1) = True
            m_RefNombre.Width(1, 1) = g.MeasureString(m_RefNombre(1, 1), Preferencias.Fuente).Width
        End If
        ' The label column shows only when both rows are visible, so a single row shows just its
        ' name. The table as a whole hides when neither row is visible.
        m_RefNombre.ColumnaVisibles(0) = m_RefNombre.FilaVisibles(0) And m_RefNombre.FilaVisibles(1)
        m_RefNombre.Visible = m_RefNombre.FilaVisibles(0) Or m_RefNombre.FilaVisibles(1)
        ' A non-empty title wider than the content widens the name column. If the label column is
        ' shown, the widest label is subtracted first. Example: title 120, labels 40 and 50 gives
        ' Fw = 70, so a name cell 60 wide grows to 70.
        If m_RefNombre.Visible AndAlso m_RefNombre.Titulo IsNot Nothing AndAlso m_RefNombre.Titulo.Length > 0 Then
            Dim Fw As Single = g.MeasureString(m_RefNombre.Titulo, Preferencias.Fuente).Width
            If m_RefNombre.ColumnaVisibles(0) Then
                Fw = Fw - Max(m_RefNombre.Width(0, 0), m_RefNombre.Width(1, 0))
            End If
            If m_RefNombre.FilaVisibles(0) Then m_RefNombre.Width(0, 1) = Max(Fw, m_RefNombre.Width(0, 1))
            If m_RefNombre.FilaVisibles(1) Then m_RefNombre.Width(1, 1) = Max(Fw, m_RefNombre.Width(1, 1))
        End If
        ' Selector table rows: band RMS, lower edge and upper edge, with the RMS recomputed from
        ' the current band on each call.
        If m_SelectorVisible Then
            m_RefSelector.Visible = True
            m_RefSelector(0, 0) = TxtRMS
            m_RefSelector(1, 0) = TxtFrecInf
            m_RefSelector(2, 0) = TxtFrecSup
            m_RefSelector(0, 1) = ValorConUndEjeToString(GetRmsBanda(m_SelectorFinf, m_SelectorFsup), 4)
            m_RefSelector(1, 1) = FrecConUndToString(m_SelectorFinf, DeltaFrec, 4)
            m_RefSelector(2, 1) = FrecConUndToString(m_SelectorFsup, DeltaFrec, 4)
            m_RefSelector.Width(0, 0) = g.MeasureString(m_RefSelector(0, 0), Preferencias.Fuente).Width
            m_RefSelector.Width(1, 0) = g.MeasureString(m_RefSelector(1, 0), Preferencias.Fuente).Width
            m_RefSelector.Width(2, 0) = g.MeasureString(m_RefSelector(2, 0), Preferencias.Fuente).Width
            ' The RMS width uses its actual text, unlike the two frequency rows, which share the
            ' frequency template width.
            m_RefSelector.Width(0, 1) = g.MeasureString(m_RefSelector(0, 1) & " ", Preferencias.Fuente).Width
            m_RefSelector.Width(1, 1) = EspWidthFrec
            m_RefSelector.Width(2, 1) = EspWidthFrec
        Else
            m_RefSelector.Visible = False
        End If
        If m_CursorVisible Then
            m_RefCursor.Visible = True
            m_RefCursor(0, 0) = TxtAmp
            m_RefCursor.Width(0, 0) = g.MeasureString(m_RefCursor(0, 0), Preferencias.Fuente).Width
            m_RefCursor(1, 0) = TxtRef
            m_RefCursor.Width(1, 0) = g.MeasureString(m_RefCursor(1, 0), Preferencias.Fuente).Width
            m_RefCursor(2, 0) = TxtFrec
            m_RefCursor.Width(2, 0) = g.MeasureString(m_RefCursor(2, 0), Preferencias.Fuente).Width
            m_RefCursor(3, 0) = TxtOrden
            m_RefCursor.Width(3, 0) = g.MeasureString(m_RefCursor(3, 0), Preferencias.Fuente).Width
            m_RefCursor(0, 1) = ValorConUnidadToString(m_CursorValor, 4)
            m_RefCursor.Width(0, 1) = EspWidthAmp
            ' The reference amplitude row appears only when the reference is visible and its lines
            ' exist.
            If m_RefVisible And m_RefLineas IsNot Nothing Then
                m_RefCursor.FilaVisibles(1) = True
                m_RefCursor(1, 1) = ValorConUnidadToString(m_CursorRefValor, 4)
                m_RefCursor.Width(1, 1) = EspWidthAmp
            Else
                m_RefCursor.FilaVisibles(1) = False
            End If
            m_RefCursor(2, 1) = FrecConUndToString(m_CursorFrec, DeltaFrec, 4)
            m_RefCursor.Width(2, 1) = EspWidthFrec
            ' The order row needs both the order display and a valid RPM; the same pair of
            ' conditions gates the order column of the later tables.
            If m_OrdenVisible AndAlso RpmValida Then
                m_RefCursor.FilaVisibles(3) = True
                m_RefCursor(3, 1) = OrdenToString(m_CursorFrec, DeltaFrec, 4)
                m_RefCursor.Width(3, 1) = EspWidthOrden
            Else
                m_RefCursor.FilaVisibles(3) = False
            End If
        Else
            m_RefCursor.Visible = False
        End If
        ' Harmonic table: row 0 is the header (frequency, order, amplitude), row 1 the fundamental
        ' and rows 2 onward the harmonics. Column 2 (order) shows only with order display and a
        ' valid RPM.
        If m_CursorArmVisible Then
            m_RefCursorArm.Visible = True
            m_RefCursorArm(0, 0) = ""
            m_RefCursorArm.Width(0, 0) = 0
            m_RefCursorArm(0, 1) = TxtFrec & " " & UnidadFrecToString()
            m_RefCursorArm.Width(0, 1) = g.MeasureString(m_RefCursorArm(0, 1), Preferencias.Fuente).Width
            m_RefCursorArm.ColumnaVisibles(2) = m_OrdenVisible And RpmValida
            m_RefCursorArm(0, 2) = TxtOrden
            m_RefCursorArm.Width(0, 2) = g.MeasureString(m_RefCursorArm(0, 2), Preferencias.Fuente).Width
            m_RefCursorArm(0, 3) = TxtAmp & " " & UnidadToString()
            m_RefCursorArm.Width(0, 3) = g.MeasureString(m_RefCursorArm(0, 3), Preferencias.Fuente).Width
            m_RefCursorArm(1, 0) = TxtFund
            m_RefCursorArm.Width(1, 0) = g.MeasureString(TxtFund & " ", Preferencias.Fuente).Width
            m_RefCursorArm(1, 1) = FrecSinUndToString(m_CursorArmFrec, DeltaFrec, 4)
            m_RefCursorArm.Width(1, 1) = EspWidthFrecSinUnd
            m_RefCursorArm(1, 2) = OrdenToString(m_CursorArmFrec, DeltaFrec, 4)
            m_RefCursorArm.Width(1, 2) = EspWidthOrden
            m_RefCursorArm(1, 3) = ValorSinUnidadToString(m_CursorArmValor(0), 4)
            m_RefCursorArm.Width(1, 3) = EspWidthAmpSinUnd
            Dim row As Integer = 2
            ' Row r holds harmonic r, at fundamental × r. Example: fundamental 50 and i = 2 gives
            ' row 3, labelled "3", at 150. A negative stored value marks a missing harmonic; its
            ' row gets dashes and is hidden.
            For i As Integer = 1 To CURSOR_MAX_ARM - 1
                m_RefCursorArm.FilaVisibles(row) = True
                m_RefCursorArm(row, 0) = (i + 1).ToString
                If m_CursorArmValor(i) >= 0 Then
                    Dim frec As Decimal = m_CursorArmFrec * (i + 1)
                    m_RefCursorArm(row, 1) = FrecSinUndToString(frec, DeltaFrec, 4)
                    m_RefCursorArm(row, 2) = OrdenToString(frec, DeltaFrec, 4)
                    m_RefCursorArm(row, 3) = ValorSinUnidadToString(m_CursorArmValor(i), 4)
                    m_RefCursorArm.FilaVisibles(row) = True
                Else
                    m_RefCursorArm(row, 1) = "-"
                    m_RefCursorArm(row, 2) = "-"
                    m_RefCursorArm(row, 3) = "-"
                    m_RefCursorArm.FilaVisibles(row) = False
                End If
                row = row + 1
            Next
        Else
            m_RefCursorArm.Visible = False
        End If
        ' Band cursor table: row 1 is the central frequency and its amplitude, row 2 the band
        ' spacing, which has no amplitude and so shows "-".
        If m_CursorBandasVisible Then
            m_RefCursorBnd.Visible = True
            m_RefCursorBnd(0, 0) = ""
            m_RefCursorBnd.Width(0, 0) = 0
            m_RefCursorBnd(0, 1) = TxtFrec & " " & UnidadFrecToString()
            m_RefCursorBnd.Width(0, 1) = g.MeasureString(m_RefCursorBnd(0, 1), Preferencias.Fuente).Width
            m_RefCursorBnd.ColumnaVisibles(2) = m_OrdenVisible And RpmValida
            m_RefCursorBnd(0, 2) = TxtOrden
            m_RefCursorBnd.Width(0, 2) = g.MeasureString(m_RefCursorBnd(0, 2), Preferencias.Fuente).Width
            m_RefCursorBnd(0, 3) = TxtAmp & " " & UnidadToString()
            m_RefCursorBnd.Width(0, 3) = g.MeasureString(m_RefCursorBnd(0, 3), Preferencias.Fuente).Width
            m_RefCursorBnd(1, 0) = TxtCentral
            m_RefCursorBnd.Width(1, 0) = g.MeasureString(m_RefCursorBnd(1, 0), Preferencias.Fuente).Width
            m_RefCursorBnd(1, 1) = FrecSinUndToString(m_CursorBandasFrec, DeltaFrec, 4)
            m_RefCursorBnd(1, 2) = OrdenToString(m_CursorBandasFrec, DeltaFrec, 4)
            m_RefCursorBnd(1, 3) = ValorSinUnidadToString(m_CursorBandasValor, 4)
            m_RefCursorBnd.Width(1, 1) = EspWidthFrecSinUnd
            m_RefCursorBnd.Width(1, 2) = EspWidthOrden
            m_RefCursorBnd.Width(1, 3) = EspWidthAmpSinUnd
            m_RefCursorBnd(2, 0) = TxtDelta
            m_RefCursorBnd.Width(2, 0) = g.MeasureString(m_RefCursorBnd(2, 0), Preferencias.Fuente).Width
            m_RefCursorBnd(2, 1) = FrecSinUndToString(m_CursorBandasDelta, DeltaFrec, 4)
            m_RefCursorBnd(2, 2) = OrdenToString(m_CursorBandasDelta, DeltaFrec, 4)
            m_RefCursorBnd(2, 3) = "-"
        Else
            m_RefCursorBnd.Visible = False
        End If
        ' Peak table: the header cell 0,0 shows the peak level. Rows 1..CURSOR_MAX_PICOS list the
        ' found peaks in m_CursorPicosIndices order.
        If m_CursorPicosVisible Then
            m_RefCursorPic.Visible = True
            m_RefCursorPic(0, 0) = ValorConUnidadToString(m_CursorPicosNivel, 4)
            m_RefCursorPic.Width(0, 0) = EspWidthAmp
            m_RefCursorPic(0, 1) = TxtFrec & " " & UnidadFrecToString()
            m_RefCursorPic.Width(0, 1) = g.MeasureString(m_RefCursorPic(0, 1), Preferencias.Fuente).Width
            m_RefCursorPic.ColumnaVisibles(2) = m_OrdenVisible And RpmValida
            m_RefCursorPic(0, 2) = TxtOrden
            m_RefCursorPic.Width(0, 2) = g.MeasureString(m_RefCursorPic(0, 2), Preferencias.Fuente).Width
            m_RefCursorPic(0, 3) = TxtAmp & " " & UnidadToString()
            m_RefCursorPic.Width(0, 3) = g.MeasureString(m_RefCursorPic(0, 3), Preferencias.Fuente).Width
            For i As Integer = 1 To CURSOR_MAX_PICOS
                Dim j As Integer = i - 1
                m_RefCursorPic(i, 0) = (j + 1).ToString
                m_RefCursorPic.Width(i, 0) = g.MeasureString(m_RefCursorPic(i, 0), Preferencias.Fuente).Width
                ' A line index maps to frequency as index × Fmax / (lines − 1). Example: 401
                ' lines, Fmax 1000 and index 40 give 100. The Length > 1 test prevents a division
                ' by zero.
                If m_Lineas IsNot Nothing AndAlso m_Lineas.Length > 1 AndAlso j < m_CursorPicosCount Then
                    Dim frec As Decimal = m_CursorPicosIndices(j) * Fmax / (m_Lineas.Length - 1)
                    m_RefCursorPic(i, 1) = FrecSinUndToString(frec, DeltaFrec, 4)
                    m_RefCursorPic(i, 2) = OrdenToString(frec, DeltaFrec, 4)
                    m_RefCursorPic(i, 3) = ValorSinUnidadToString(m_Lineas(m_CursorPicosIndices(j)), 4)
                    m_RefCursorPic.FilaVisibles(i) = True
                Else
                    ' Row 1 never gets hidden, so with no peaks found the table still shows one
                    ' row of dashes.
                    If i > 1 Then m_RefCursorPic.FilaVisibles(i) = False
                    m_RefCursorPic(i, 1) = "-"
                    m_RefCursorPic(i, 2) = "-"
                    m_RefCursorPic(i, 3) = "-"
                End If
            Next
            ' The value-column template widths go on the first data row only; the other rows keep
            ' whatever width they hold.
            m_RefCursorPic.Width(1, 1) = EspWidthFrecSinUnd
            m_RefCursorPic.Width(1, 2) = EspWidthOrden
            m_RefCursorPic.Width(1, 3) = EspWidthAmpSinUnd
        Else
            m_RefCursorPic.Visible = False
        End If
        ' Label table: only the first 100 labels are listed, and rows beyond the label count are
        ' hidden.
        If m_EtiquetasVisibles And M_Etiquetas.Count > 0 Then
            m_RefEtiquetas.Visible = True
            m_RefEtiquetas(0, 0) = TxtNombre
            m_RefEtiquetas.Width(0, 0) = g.MeasureString(m_RefEtiquetas(0, 0), Preferencias.Fuente).Width
            m_RefEtiquetas(0, 1) = TxtFrec & " " & UnidadFrecToString()
            m_RefEtiquetas.Width(0, 1) = g.MeasureString(m_RefEtiquetas(0, 1), Preferencias.Fuente).Width
            m_RefEtiquetas.ColumnaVisibles(2) = m_OrdenVisible And RpmValida
            m_RefEtiquetas(0, 2) = TxtOrden
            m_RefEtiquetas.Width(0, 2) = g.MeasureString(m_RefEtiquetas(0, 2), Preferencias.Fuente).Width
            m_RefEtiquetas(0, 3) = TxtAmp & " " & UnidadToString()
            m_RefEtiquetas.Width(0, 3) = g.MeasureString(m_RefEtiquetas(0, 3), Preferencias.Fuente).Width
            For i As Integer = 1 To 100
                Dim j As Integer = i - 1
                If j < M_Etiquetas.Count Then
                    Dim v As IEtiqueta = M_Etiquetas(j)
                    m_RefEtiquetas(i, 0) = v.Nombre
                    m_RefEtiquetas.Width(i, 0) = g.MeasureString(m_RefEtiquetas(i, 0), Preferencias.Fuente).Width
                    ' The label's frequency may depend on RPM; a negative result means none is
                    ' available, and the row shows dashes but stays visible.
                    Dim frec As Decimal = v.GetFrecuencia(RpmValida, Rpm)
                    If frec >= 0 Then
                        m_RefEtiquetas(i, 1) = FrecSinUndToString(frec, DeltaFrec, 4)
                        m_RefEtiquetas(i, 2) = OrdenToString(frec, DeltaFrec, 4)
                        m_RefEtiquetas(i, 3) = ValorSinUnidadToString(v.Valor, 4)
                    Else
                        m_RefEtiquetas(i, 1) = "-"
                        m_RefEtiquetas(i, 2) = "-"
                        m_RefEtiquetas(i, 3) = "-"
                    End If
                    m_RefEtiquetas.FilaVisibles(i) = True
                Else
                    m_RefEtiquetas.FilaVisibles(i) = False
                End If
            Next
            m_RefEtiquetas.Width(1, 1) = EspWidthFrecSinUnd
            m_RefEtiquetas.Width(1, 2) = EspWidthOrden
            m_RefEtiquetas.Width(1, 3) = EspWidthAmpSinUnd
        Else
            m_RefEtiquetas.Visible = False
        End If
    End Sub

    Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
        MyBase.OnDoubleClick(e)
    End Sub

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        MyBase.OnClick(e)
    End Sub

    ''' <summary>
    ''' Focus is taken only on a press in the plot area. Selector, then cursor, then pan handlers
    ''' are tried; one returning True ends the handling before the base call. Otherwise the pointer
    ''' shape resets to default.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckMousePosition(e)
        If m_MousePosicion = EMousePlace.Grafico Then
            Me.Focus()
            If SelectorMouseDown(e) Then Exit Sub
            If CursorMouseDown(e) Then Exit Sub
            If DesplazarMouseDown(e) Then Exit Sub
        End If
        If Me.Cursor IsNot Cursors.Default Then Me.Cursor = Cursors.Default
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckMousePosition(e)
        ' Drag steps run before any position check, so a drag already in progress keeps following
        ' the pointer.
        If SelectorMouse(e) Then Exit Sub
        If CursorMove(e) Then Exit Sub
        If DesplazarMove(e) Then Exit Sub
        If m_MousePosicion = EMousePlace.Grafico Then
            ' Hover checks run only over the plot area and can claim the move before the pointer
            ' shape is reset.
            If SelectorMouseMove(e) Then Exit Sub
            If CursorMouseMove(e) Then Exit Sub
        End If
        If Me.Cursor IsNot Cursors.Default Then Me.Cursor = Cursors.Default
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        CheckMousePosition(e)
        ' All three release handlers run unconditionally, so whichever drag is active gets ended.
        SelectorMouseUp(e)
        CursorMouseUp(e)
        DesplazarMouseUp(e)
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseWheel(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Positive wheel delta zooms in, negative zooms out, zero does nothing; the base handler
        ' always runs afterwards.
        If WheelZoomEnabled Then
            If e.Delta > 0 Then
                ZoomMas()
            ElseIf e.Delta < 0 Then
                ZoomMenos()
            End If
        End If
        MyBase.OnMouseWheel(e)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' The cursor gets the key first; True consumes it so the base class does not process it.
        If CursorKey(keyData) Then Return True
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    ''' <summary>
    ''' Sets m_MousePosicion from the pointer location. Branch order matters: any active drag forces
    ''' Grafico so the drag continues past the plot edges. Axis strips are tested before the tables,
    ''' and tables before the plot, so a table lying over the plot counts as Referencia.
    ''' </summary>
    Private Sub CheckMousePosition(ByVal e As MouseEventArgs)
        If m_SelectorStatus <> ESelectorEstados.Nada Or m_CursorMoviendo Or m_CursorBandasFrecMoviendo _
            Or m_CursorBandasDeltaMoviendo Or m_CursorArmMoviendo Then
            m_MousePosicion = EMousePlace.Grafico
        ElseIf e.X < m_Xmin AndAlso e.X >= 0 And e.Y >= m_Margen And e.Y <= Me.Height - m_Margen Then
            m_MousePosicion = EMousePlace.EjeY
        ElseIf e.X >= m_Xmin AndAlso e.X <= m_Xmax And e.Y > m_Ymax And e.Y <= Me.Height - m_Margen Then
            m_MousePosicion = EMousePlace.EjeFrec
        ElseIf e.X >= m_Xmin AndAlso e.X <= m_Xmax And e.Y >= m_Margen And e.Y < m_Ymin Then
            m_MousePosicion = EMousePlace.EjeOrden
        ElseIf m_RefNombre.RecInside(e.X, e.Y) OrElse _
               m_RefSelector.RecInside(e.X, e.Y) OrElse _
               m_RefCursor.RecInside(e.X, e.Y) OrElse _
               m_RefCursorArm.RecInside(e.X, e.Y) OrElse _
               m_RefCursorBnd.RecInside(e.X, e.Y) OrElse _
               m_RefCursorPic.RecInside(e.X, e.Y) OrElse _
               m_RefEtiquetas.RecInside(e.X, e.Y) Then
            m_MousePosicion = EMousePlace.Referencia
        ElseIf e.X >= m_Xmin AndAlso e.X <= m_Xmax And e.Y >= m_Ymin And e.Y <= m_Ymax Then
            m_MousePosicion = EMousePlace.Grafico
        Else
            m_MousePosicion = EMousePlace.None
        End If
    End Sub

#Region "Selector de frecuencias"


    Public Event OnSelectorVisibleChanged As OnSelectorVisibleChangedEventHandler
    Public Event OnSelectorMoved As OnSelectorMovedEventHandler

    ''' <summary>
    ''' Turning the selector on resets it to the first X division. Example: 0–1000 shown with 10
    ''' divisions gives 0–100. Both events fire on every real change, including turning it off.
    ''' </summary>
    Public Property SelectorVisible() As Boolean
        Get
            Return m_SelectorVisible
        End Get
        Set(ByVal value As Boolean)
            If value <> m_SelectorVisible Then
                m_SelectorVisible = value
                If m_SelectorVisible Then
                    m_SelectorFinf = m_Finf
                    m_SelectorFsup = m_Finf + (m_Fsup - m_Finf) / Preferencias.EspDivisionesX
                End If
                ActualizarSelector(GetXFromFrec(m_SelectorFinf), GetXFromFrec(m_SelectorFsup))
                RaiseEvent OnSelectorVisibleChanged()
                RaiseEvent OnSelectorMoved(m_SelectorFinf, m_SelectorFsup)
            End If
        End Set
    End Property

    Public ReadOnly Property SelectorFinf() As Single
        Get
            Return m_SelectorFinf
        End Get
    End Property

    Public ReadOnly Property SelectorFsup() As Single
        Get
            Return m_SelectorFsup
        End Get
    End Property

    ''' <summary>
    ''' Rejects an empty or inverted band. A band past either display limit is shifted back inside
    ''' while keeping its width, and clipped if it is wider than the display. Example: display
    ''' 0–1000 and request 950–1100 give 850–1000.
    ''' </summary>
    Public Sub SetSelector(ByVal Finf As Single, ByVal Fsup As Single)
        If Finf >= Fsup Then Exit Sub
        If Finf < m_Finf Then
            Fsup = m_Finf + (Fsup - Finf)
            Finf = m_Finf
            If Fsup > m_Fsup Then Fsup = m_Fsup
        End If
        If Fsup > m_Fsup Then
            Finf = m_Fsup - (Fsup - Finf)
            Fsup = m_Fsup
            If Finf < m_Finf Then Finf = m_Finf
        End If
        If m_SelectorFinf = Finf And m_SelectorFsup = Fsup Then Exit Sub
        ' While hidden the new band is stored without a redraw or event, and SelectorVisible later
        ' overwrites it when shown.
        If Not m_SelectorVisible Then
            m_SelectorFinf = Finf
            m_SelectorFsup = Fsup
            Exit Sub
        End If
        ' The old pixel positions are taken before the fields change so ActualizarSelector can
        ' redraw both the old and the new edge positions.
        Dim Xanterior1 As Integer = GetXFromFrec(m_SelectorFinf)
        Dim Xanterior2 As Integer = GetXFromFrec(m_SelectorFsup)
        m_SelectorFinf = Finf
        m_SelectorFsup = Fsup
        Dim Xnueva1 As Integer = GetXFromFrec(m_SelectorFinf)
        Dim Xnueva2 As Integer = GetXFromFrec(m_SelectorFsup)
        ActualizarSelector(Xanterior1, Xnueva1, Xanterior2, Xnueva2)
        RaiseEvent OnSelectorMoved(m_SelectorFinf, m_SelectorFsup)
    End Sub

    ''' <summary>
    ''' Moves only the lower edge, keeping it at least 5 px left of the upper edge and not below
    ''' m_Finf. An unchanged value exits without redraw or event.
    ''' </summary>
    Private Sub SetSelectorFinf(ByVal Value As Single)
        Dim Xn1 As Integer = GetXFromFrec(Value)
        Dim Xn2 As Integer = GetXFromFrec(m_SelectorFsup)
        If Xn2 - Xn1 < 5 Then Value = GetFrecFromX(Xn2 - 5)
        If Value < m_Finf Then Value = m_Finf
        If m_SelectorFinf = Value Then Exit Sub
        Dim Xanterior As Integer = GetXFromFrec(m_SelectorFinf)
        m_SelectorFinf = Value
        Dim Xnueva As Integer = GetXFromFrec(m_SelectorFinf)
        ActualizarSelector(Xanterior, Xnueva)
        RaiseEvent OnSelectorMoved(m_SelectorFinf, m_SelectorFsup)
    End Sub

    ''' <summary>
    ''' Mirror of SetSelectorFinf for the upper edge: at least 5 px right of the lower edge and not
    ''' above m_Fsup.
    ''' </summary>
    Private Sub SetSelectorFsup(ByVal Value As Single)
        Dim Xn1 As Integer = GetXFromFrec(m_SelectorFinf)
        Dim Xn2 As Integer = GetXFromFrec(Value)
        If Xn2 - Xn1 < 5 Then Value = GetFrecFromX(Xn1 + 5)
        If Value > m_Fsup Then Value = m_Fsup
        If m_SelectorFsup = Value Then Exit Sub
        Dim Xanterior As Integer = GetXFromFrec(m_SelectorFsup)
        m_SelectorFsup = Value
        Dim Xnueva As Integer = GetXFromFrec(m_SelectorFsup)
        ActualizarSelector(Xanterior, Xnueva)
        RaiseEvent OnSelectorMoved(m_SelectorFinf, m_SelectorFsup)
    End Sub

    ''' <summary>
    ''' Starts a drag only when the selector is visible, idle and the press is inside the plot.
    ''' Within 3 px of an edge grabs that edge, with the lower edge tested first so it wins when
    ''' both are close. A press between the edges moves the whole band.
    ''' </summary>
    Private Function SelectorMouseDown(ByVal e As MouseEventArgs) As Boolean
        If Not m_SelectorVisible Then Return False
        If m_SelectorStatus <> ESelectorEstados.Nada Then Return False
        If e.X < m_Xmin Or e.X > m_Xmax Or e.Y < m_Ymin Or e.Y > m_Ymax Then Return False

        Dim Xqr1 As Integer = GetXFromFrec(m_SelectorFinf)
        Dim Xqr2 As Integer = GetXFromFrec(m_SelectorFsup)
        If Abs(e.X - Xqr1) < 3 Then
            m_SelectorStatus = ESelectorEstados.ModificandoFrec1
            Return True
        End If
        If Abs(e.X - Xqr2) < 3 Then
            m_SelectorStatus = ESelectorEstados.ModificandoFrec2
            Return True
        End If
        If e.X > Xqr1 And e.X < Xqr2 Then
            Dim frec As Single = GetFrecFromX(e.X)
            ' The stored offsets keep the grip point fixed. Example: band 100–200 and click at 130
            ' give MD1 = 30 and MD2 = −70; the pointer at 180 then requests 150–250.
            m_SelectorMD1 = frec - m_SelectorFinf
            m_SelectorMD2 = frec - m_SelectorFsup
            m_SelectorStatus = ESelectorEstados.Moviendo
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Applies one drag step for the active selector state and returns True whenever a state is
    ''' active, so OnMouseMove skips the other handlers during a selector drag.
    ''' </summary>
    Private Function SelectorMouse(ByVal e As MouseEventArgs) As Boolean
        If Not m_SelectorVisible Then Return False
        If m_SelectorStatus = ESelectorEstados.Nada Then Return False
        If m_SelectorStatus = ESelectorEstados.ModificandoFrec1 Then
            SetSelectorFinf(GetFrecFromX(e.X))
        ElseIf m_SelectorStatus = ESelectorEstados.ModificandoFrec2 Then
            SetSelectorFsup(GetFrecFromX(e.X))
        ElseIf m_SelectorStatus = ESelectorEstados.Moviendo Then
            Dim frec As Single = GetFrecFromX(e.X)
            SetSelector(frec - m_SelectorMD1, frec - m_SelectorMD2)
        End If
        Return True
    End Function

#End Region

End Class
