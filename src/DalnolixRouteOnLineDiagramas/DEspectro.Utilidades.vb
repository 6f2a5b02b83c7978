' Supports the DEspectro control, which draws an array of amplitudes (m_Lineas) spaced evenly from
' zero to m_Fmax. Screen points are converted to amplitudes and back, and the line nearest the
' mouse can be found. Readouts are formatted in Hz, cpm, orders or dB. The chart can be copied to
' the clipboard as an enhanced metafile, and the visible Tabla objects can be copied as RTF. The
' active cursor can be moved to a peak found with a least-squares parabola, and band or total RMS
' can be computed. Line i sits at i*m_Fmax/(N-1), and every method here relies on that spacing.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

Partial Public Class DEspectro

    ''' <summary>
    ''' Looks only at indices inside the visible range m_Finf..m_Fsup and measures the pixel
    ''' distance from p to each line's plotted point. It returns the frequency of the closest line,
    ''' or -1 when there is no data. Example: m_Fmax=1000 with 401 lines gives DF=2.5, and
    ''' m_Finf=101 starts the scan at index Floor(40.4)=40.
    ''' </summary>
    Private Function BuscarFrecuenciaDeLaLineaMasCercana(ByVal p As Point) As Single

        If m_Lineas Is Nothing Then
            Return -1.0F
        End If

        ' With a single line, DF would divide by zero, so at least two lines are required.
        If m_Lineas.Length <= 1 Then
            Return -1.0F
        End If

        Dim DF As Single = m_Fmax / (m_Lineas.Length - 1)

        ' Floor here and Ceiling below widen the range outward, so lines only partly inside the
        ' visible band are still candidates. The clamps keep both indices inside the array.
        Dim IndexInicio As Integer = CInt(Math.Floor(m_Finf / DF))
        If IndexInicio < 0 Then
            IndexInicio = 0
        End If
        If IndexInicio >= m_Lineas.Length Then
            IndexInicio = m_Lineas.Length - 1
        End If
        Dim IndexFin As Integer = CInt(Math.Ceiling(m_Fsup / DF))
        If IndexFin < 0 Then
            IndexFin = 0
        End If
        If IndexFin >= m_Lineas.Length Then
            IndexFin = m_Lineas.Length - 1
        End If

        ' Stays -1 only if the loop never runs, for example when the clamped start index ends up
        ' past the end index.
        Dim FrecuenciaMinimo As Single = -1.0F
        Dim LargoMinimo As Single = Single.MaxValue
        Dim LargoAct As Single = Single.MaxValue

        For I As Integer = IndexInicio To IndexFin
            LargoAct = CSng(Math.Sqrt((p.X - GetXFromFrec(DF * I)) ^ 2 + (p.Y - GetYFromAmp(m_Lineas(I))) ^ 2))
            ' The comparison is strict, so on a tie the lower-frequency line wins.
            If LargoAct < LargoMinimo Then
                LargoMinimo = LargoAct
                FrecuenciaMinimo = DF * I
            End If
        Next

        Return FrecuenciaMinimo

    End Function


    'Transorma el valor dado como parametro en un valor de Y
    Private Function GetYFromAmp(ByVal Value As Single) As Integer
        ' Linear scale maps 0..m_EjeYMax onto m_Ymax..m_Ymin (pixel Y grows downward), clamping
        ' values outside that range. Example: m_Ymax=300, m_Ymin=20, m_EjeYMax=10, Value=2.5 gives
        ' 300-280*0.25=230. The log scale maps decade exponents m_EjeYLogMin..m_EjeYLogMax the
        ' same way. With -3..1, Value=0.1 lands halfway, at 160.
        If m_EscalaAmp = EscAmp.Lineal Then
            If Value < 0.0F Then
                GetYFromAmp = CInt(m_Ymax)
            ElseIf Value > m_EjeYMax Then
                GetYFromAmp = CInt(m_Ymin)
            Else
                GetYFromAmp = CInt(m_Ymax + (m_Ymin - m_Ymax) * Value / m_EjeYMax)
            End If
        Else
            ' Zero and negative values fall into this branch because 10^x is always positive, so
            ' Log10 below never receives a non-positive argument.
            If Value <= (10.0R ^ m_EjeYLogMin) Then
                GetYFromAmp = CInt(m_Ymax)
            ElseIf Value >= (10.0R ^ m_EjeYLogMax) Then
                GetYFromAmp = CInt(m_Ymin)
            Else
                GetYFromAmp = CInt(m_Ymax + (m_Ymin - m_Ymax) * (Math.Log10(Value) - m_EjeYLogMin) / (m_EjeYLogMax - m_EjeYLogMin))
            End If
        End If
    End Function

    ''' <summary>
    ''' Inverse of GetYFromAmp. Pixels below the plot (Y &gt; m_Ymax) clamp to the axis minimum, and
    ''' pixels above it clamp to the maximum. Example: with the numbers used there, Y=230 gives
    ''' 10*70/280=2.5, a round trip.
    ''' </summary>
    Private Function GetAmpFromY(ByVal Y As Integer) As Single
        If m_EscalaAmp = EscAmp.Lineal Then
            If Y > m_Ymax Then
                GetAmpFromY = 0.0F
            ElseIf Y < m_Ymin Then
                GetAmpFromY = m_EjeYMax
            Else
                GetAmpFromY = m_EjeYMax * (m_Ymax - Y) / (m_Ymax - m_Ymin)
            End If
        Else
            If Y > m_Ymax Then
                GetAmpFromY = CSng(10.0R ^ m_EjeYLogMin)
            ElseIf Y < m_Ymin Then
                GetAmpFromY = CSng(10.0R ^ m_EjeYLogMax)
            Else
                GetAmpFromY = CSng(10.0R ^ (((m_EjeYLogMax - m_EjeYLogMin) * (m_Ymax - Y)) / (m_Ymax - m_Ymin) + m_EjeYLogMin))
            End If
        End If
    End Function

    'Overloads para que al actualizar si esta disable act
    Public Overloads Sub Refresh()
        ' Drawing happens only while m_ActualizarEnable is zero. This lets bulk changes suppress
        ' repaints until the counter or flag returns to zero.
        If m_ActualizarEnable = 0 Then
            MyBase.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same gate as Refresh: Update is ignored while m_ActualizarEnable is non-zero.
    ''' </summary>
    Public Overloads Sub Update()
        If m_ActualizarEnable = 0 Then
            MyBase.Update()
        End If
    End Sub

    'Metodos utilizados para la impresion
    Public Sub Imprimir(ByVal g As Graphics, ByVal R As RectangleF)
        'IMPRESION
        DibujarGrafico(g, R, True, True)
        'Dibujo un rectangulo exterior negro
        g.DrawRectangle(Pens.Black, R.X, R.Y, R.Width - 1, R.Height - 1)
    End Sub

    'Metodos utilizados para el portapapeles
    Private Const MF_WIDTH As Single = 150.0F
    Private Const MF_HEIGHT As Single = 92.7F
    ''' <summary>
    ''' Records the chart at a fixed 150 x 92.7 mm into a metafile sized in pixels from the screen
    ''' DPI. It paints a white background and a black frame, then hands the metafile to
    ''' ClipboardMetafileHelper. At 96 DPI the frame is CInt(566.9)=567 by CInt(350.4)=350 pixels.
    ''' </summary>
    Public Sub CopiarMetafile()
        '92.7/150=0.618 = PHI
        Dim gMF As Graphics = Me.CreateGraphics
        Dim DPI_X As Single = gMF.DpiX
        Dim DPI_Y As Single = gMF.DpiY

        ' The device context serves only as the metafile's reference device. It stays locked until
        ' ReleaseHdc, which must come before gMF is disposed.
        Dim hDC As IntPtr = gMF.GetHdc

        'El rectangulo necesita para W y H el tamano en PIXELS, por lo tanto ML*DPIX/25.4
        Dim R As New RectangleF(0, 0, _
                               CInt(MF_WIDTH * DPI_X / 25.4), _
                               CInt(MF_HEIGHT * DPI_Y / 25.4))

        ' FrameUnit.Pixel makes the metafile read R in pixels, matching the DPI conversion above.
        Dim mf As New Imaging.Metafile(hDC, R, Drawing.Imaging.MetafileFrameUnit.Pixel)
        Dim gF As Graphics = Graphics.FromImage(mf)

        gF.Clear(Color.White)
        'Estamos haciendo esto para imprimo
        DibujarGrafico(gF, R, True, False)
        'Dibujo un rectangulo exterior negro
        gF.DrawRectangle(Pens.Black, R.X, R.Y, R.Width - 1, R.Height - 1)
        ' Disposing gF ends recording. This must happen before the helper calls GetHenhmetafile,
        ' or the metafile would be incomplete.
        gF.Dispose()

        gMF.ReleaseHdc(hDC)
        gMF.Dispose()

        ' mf must not be used after this call, because the helper takes its handle and the
        ' Metafile object is then invalid.
        ClipboardMetafileHelper.PutEnhMetafileOnClipboard(Me.Handle, mf)

    End Sub

    ''' <summary>
    ''' Joins the RTF tables of each visible Tabla in a fixed order and puts the result on the
    ''' clipboard as RTF. If no table is visible, the result is a header with an empty body.
    ''' </summary>
    Public Sub CopiarTablas()
        Dim RTFStr As String = ""
        If m_RefNombre.Visible Then
            ' An empty paragraph is added only between tables, never before the first one.
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefNombre.GetRTFString
        End If

        If m_RefCursor.Visible Then
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefCursor.GetRTFString
        End If


        If m_RefCursorArm.Visible Then
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefCursorArm.GetRTFString
        End If

        If m_RefCursorPic.Visible Then
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefCursorPic.GetRTFString
        End If

        If m_RefCursorBnd.Visible Then
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefCursorBnd.GetRTFString
        End If

        If m_RefEtiquetas.Visible Then
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefEtiquetas.GetRTFString
        End If

        If m_RefSelector.Visible Then
            If RTFStr.Length > 0 Then
                RTFStr = RTFStr & " \pard   \par"
            End If
            RTFStr = RTFStr & m_RefSelector.GetRTFString
        End If

        'Final: the document's header, with the title cells' colour (\cbpat1), and its two groups
        ' closed.
        RTFStr = "{\rtf1\ansi\deff0{\fonttbl{\f0 " & Preferencias.Fuente.Name & ";}}{\colortbl ;\red211\green211\blue211;}{\f0" & RTFStr
        ' The colour table's entry 1 (light grey) is what \cbpat1 in Tabla.GetRTFString refers to,
        ' so the two must stay in step.
        RTFStr = RTFStr & "}"
        RTFStr = RTFStr & "}"

        Dim objDataObject As New DataObject()
        objDataObject.SetData(DataFormats.Rtf, RTFStr)
        ' Passing True asks the clipboard to keep the data after the application exits.
        Clipboard.SetDataObject(objDataObject, True)

    End Sub

    Public Function GetUnidadFrec() As String
        ' Any unit other than Cpm is reported as Hz.
        If m_UnidadF = UndFrec.Cpm Then
            Return "Cpm"
        Else
            Return "Hz"
        End If
    End Function

    Public Function GetUnidadAmp() As String
        ' On a non-linear scale the label is "dB" whatever m_UnidadY holds.
        If m_EscalaAmp = EscAmp.Lineal Then
            Return m_UnidadY
        Else
            Return "dB"
        End If
    End Function

    Private Function UnidadFrecToString() As String
        If m_UnidadF = UndFrec.Cpm Then
            Return "[Cpm]"
        Else
            Return "[Hz]"
        End If
    End Function

    ''' <summary>
    ''' Valor is in Hz. For cpm both the value and the rounding scale are multiplied by 60, so the
    ''' rounding step scales with them. Example: 12.5 Hz becomes 750 cpm.
    ''' </summary>
    Private Function FrecConUndToString(ByVal Valor As Decimal, ByVal Escala As Decimal, ByVal DigSig As Integer) As String
        If m_UnidadF = UndFrec.Cpm Then
            Return ValorToString(Valor * 60, Escala * 60, DigSig) & " cpm"
        Else
            Return ValorToString(Valor, Escala, DigSig) & " Hz"
        End If
    End Function

    Private Function FrecSinUndToString(ByVal Valor As Decimal, ByVal Escala As Decimal, ByVal DigSig As Integer) As String
        If m_UnidadF = UndFrec.Cpm Then
            Return ValorToString(Valor * 60, Escala * 60, DigSig)
        Else
            Return ValorToString(Valor, Escala, DigSig)
        End If
    End Function

    ''' <summary>
    ''' Order is Hz*60/rpm, so 25 Hz at 1500 rpm reads "1X". The intermediate values pass through
    ''' Single, so precision is limited to about seven digits. Without a valid rpm a placeholder is
    ''' returned.
    ''' </summary>
    Private Function OrdenToString(ByVal Valor As Decimal, ByVal Escala As Decimal, ByVal DigSig As Integer) As String
        If Not RpmValida Then
            Return "---X"
        Else
            Return ValorToString(CDec(CSng(Valor * 60) / m_Rpm), CDec(CSng(Escala * 60) / m_Rpm), DigSig) & "X"
        End If
    End Function

    ''' <summary>
    ''' Returns Nothing when there is no unit, so callers can drop the bracket entirely. Scale
    ''' values other than Lineal and Logaritmica give an empty string.
    ''' </summary>
    Private Function UnidadToString() As String
        If m_EscalaAmp = EscAmp.Lineal Then
            If m_UnidadY Is Nothing Then
                Return Nothing
            ElseIf m_UnidadY.Length = 0 Then
                Return Nothing
            Else
                Return "[" & m_UnidadY & "]"
            End If
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            Return "[dB]"
        Else
            Return ""
        End If
    End Function

    Private Function LeyendaYToString() As String
        If m_UnidadY Is Nothing Then
            Return m_LeyendaY
        ElseIf m_UnidadY.Length = 0 Then
            Return m_LeyendaY
        Else
            Return m_LeyendaY & " [" & m_UnidadY & "]"
        End If
    End Function

    ''' <summary>
    ''' The value serves as its own rounding scale, so DigSig counts digits relative to the value
    ''' itself rather than to the axis. Both scales show m_UnidadY, and the log branch also rejects
    ''' zero.
    ''' </summary>
    Private Function ValorConUndEjeToString(ByVal Valor As Decimal, ByVal DigSig As Integer) As String
        If m_EscalaAmp = EscAmp.Lineal Then
            If Valor < 0D Then
                Return "--- " & m_UnidadY
            Else
                Return ValorToString(Valor, Valor, DigSig) & " " & m_UnidadY
            End If
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            If Valor <= 0D Then
                Return "--- " & m_UnidadY
            Else
                Return ValorToString(Valor, Valor, DigSig) & " " & m_UnidadY
            End If
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' On the linear scale the rounding uses the axis maximum, so every value gets the same
    ''' resolution. On the log scale each value is rounded relative to itself.
    ''' </summary>
    Private Function ValorSinUndEjeToString(ByVal Valor As Decimal, ByVal DigSig As Integer) As String
        If m_EscalaAmp = EscAmp.Lineal Then
            If Valor < 0D Then
                Return "---"
            Else
                Return ValorToString(Valor, CDec(m_EjeYMax), DigSig)
            End If
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            If Valor <= 0D Then
                Return "---"
            Else
                Return ValorToString(Valor, Valor, DigSig)
            End If
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' On the log scale the value is shown in dB relative to m_LineaMax, 20*log10(v/max), rounded
    ''' to two decimals. A value one tenth of m_LineaMax reads "-20 dB".
    ''' </summary>
    Private Function ValorConUnidadToString(ByVal Valor As Decimal, ByVal DigSig As Integer) As String
        If m_EscalaAmp = EscAmp.Lineal Then
            If Valor < 0D Then
                Return "--- " & m_UnidadY
            Else
                Return ValorToString(Valor, CDec(m_EjeYMax), DigSig) & " " & m_UnidadY
            End If
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            If Valor <= 0D Then
                Return "--- dB"
            Else
                Return CStr(Math.Round(CSng(20 * Math.Log10(CSng(Valor) / m_LineaMax)), 2)) & " dB"
            End If
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' Same as ValorConUnidadToString without the unit suffix.
    ''' </summary>
    Private Function ValorSinUnidadToString(ByVal Valor As Decimal, ByVal DigSig As Integer) As String
        If m_EscalaAmp = EscAmp.Lineal Then
            If Valor < 0D Then
                Return "---"
            Else
                Return ValorToString(Valor, CDec(m_EjeYMax), DigSig)
            End If
        ElseIf m_EscalaAmp = EscAmp.Logaritmica Then
            If Valor <= 0D Then
                Return "---"
            Else
                Return CStr(Math.Round(CSng(20 * Math.Log10(CSng(Valor) / m_LineaMax)), 2))
            End If
        Else
            Return "-"
        End If
    End Function

    ''' <summary>
    ''' Rounds Valor to a multiple of the smallest power of ten greater than |Escala|/10^DigSig.
    ''' Example: Escala=10 and DigSig=3 give 0.01. GetCota needs strictly greater, so the step is
    ''' 0.1, and 3.14159 becomes 3.1. Math.Round on Decimal rounds midpoints to even.
    ''' </summary>
    Private Function ValorToString(ByVal Valor As Decimal, ByVal Escala As Decimal, ByVal DigSig As Integer) As String
        Dim Cota As Decimal = GetCota(CDec(CDbl(Math.Abs(Escala)) / 10 ^ DigSig))
        Valor = Valor / Cota
        Valor = Math.Round(Valor, 0)
        Valor = Valor * Cota
        Return Valor.ToString
    End Function

    ''' <summary>
    ''' Scans the powers 10^-8..10^8 and returns the first one strictly greater than Escala. A zero
    ''' Escala yields 10^-8. An Escala of 10^8 or more gets the 0.01 fallback.
    ''' </summary>
    Private Function GetCota(ByVal Escala As Decimal) As Decimal
        Dim Cota As Decimal
        For I As Integer = -8 To 8
            Cota = CDec(10 ^ I)
            If Cota > Escala Then
                Return Cota
            End If
        Next
        Return 0.01D
    End Function

    ''' <summary>
    ''' Win32 clipboard and GDI enhanced-metafile calls that the managed Clipboard class does not
    ''' offer for this format.
    ''' </summary>
    Private Class ClipboardMetafileHelper
        <DllImport("user32.dll", EntryPoint:="OpenClipboard", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function OpenClipboard(ByVal hWnd As IntPtr) As Boolean
        End Function
        <DllImport("user32.dll", EntryPoint:="EmptyClipboard", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function EmptyClipboard() As Boolean
        End Function
        <DllImport("user32.dll", EntryPoint:="SetClipboardData", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function SetClipboardData(ByVal uFormat As Integer, ByVal hWnd As IntPtr) As IntPtr
        End Function
        <DllImport("user32.dll", EntryPoint:="CloseClipboard", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function CloseClipboard() As Boolean
        End Function
        <DllImport("gdi32.dll", EntryPoint:="CopyEnhMetaFileA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function CopyEnhMetaFile(ByVal hemfSrc As IntPtr, ByVal hNULL As IntPtr) As IntPtr
        End Function
        <DllImport("gdi32.dll", EntryPoint:="DeleteEnhMetaFile", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
        Public Shared Function DeleteEnhMetaFile(ByVal hemfSrc As IntPtr) As Boolean
        End Function

        ''' <summary>
        ''' Copies the metafile handle to a new in-memory enhanced metafile (null file name) and
        ''' places the copy on the clipboard. Format 14 is the standard enhanced-metafile clipboard
        ''' format. Returns True only when SetClipboardData returns the same handle.
        ''' </summary>
        Public Shared Function PutEnhMetafileOnClipboard(ByVal hWnd As IntPtr, ByVal mf As Imaging.Metafile) As Boolean
            Dim bResult As Boolean = False
            Dim hEMF, hEMF2 As IntPtr
            hEMF = mf.GetHenhmetafile() ' invalidates mf
            If Not hEMF.Equals(New IntPtr(0)) Then
                hEMF2 = CopyEnhMetaFile(hEMF, New IntPtr(0))
                If Not hEMF2.Equals(New IntPtr(0)) Then
                    If OpenClipboard(hWnd) Then
                        ' EmptyClipboard must succeed for this window to become the clipboard
                        ' owner before SetClipboardData is called.
                        If EmptyClipboard() Then
                            Dim hRes As IntPtr = SetClipboardData(14, hEMF2)
                            bResult = hRes.Equals(hEMF2)
                            CloseClipboard()
                        End If
                    End If
                End If
                ' GetHenhmetafile moved ownership of the original handle out of mf, so it is
                ' deleted here. The copy placed on the clipboard is left alone.
                DeleteEnhMetaFile(hEMF)
            End If
            Return bResult
        End Function
    End Class

#Region "Ajuste de Cursor"

    Public Event AjustarCursorEnableChanged As AjustarCursorEnableChangedEventHandler
    Public ReadOnly Property AjustarCursorEnable() As Boolean
        Get
            Return m_AjustarCursorEnable
        End Get
    End Property

    ''' <summary>
    ''' Adjusting is allowed only when there is data and the active cursor is neither Picos nor
    ''' None. The event fires only when the value actually changes.
    ''' </summary>
    Private Sub SetAjustarCursorEnable()
        Dim B As Boolean = True
        If m_Lineas Is Nothing Then
            B = False
        ElseIf m_Lineas.Length = 0 Then
            B = False
        End If

        If CursorActivo = TipoDeCursor.Picos Then
            B = False
        ElseIf CursorActivo = TipoDeCursor.None Then
            B = False
        End If

        If m_AjustarCursorEnable <> B Then
            m_AjustarCursorEnable = B
            RaiseEvent AjustarCursorEnableChanged()
        End If
    End Sub

    ''' <summary>
    ''' Moves the active cursor's frequency to the peak fitted near its current position.
    ''' BuscarMaximo returns the input unchanged when no fit is found.
    ''' </summary>
    Public Sub AjustarCursor()
        If Not AjustarCursorEnable Then Return

        CursorActivoFrec = BuscarMaximo(CursorActivoFrec)

    End Sub

    ''' <summary>
    ''' Finds the tallest line within 15 lines of F, then fits a parabola through its neighbourhood.
    ''' Returns the vertex frequency, F itself when the peak is too near either end or the fit
    ''' fails, and -1 only when there is no data.
    ''' </summary>
    Private Function BuscarMaximo(ByVal F As Single, Optional ByVal PORCENTAJE As Single = 0.65F) As Single
        'Busca un maximo en base a cuadrados minimos
        If m_Lineas Is Nothing Then
            Return -1.0F
        ElseIf Lineas.Length = 0 Then
            Return -1.0F
        End If

        'Busco el pico mas cercano
        Dim i As Integer = CInt(F * (m_Lineas.Length - 1) / m_Fmax)

        Dim IV As Integer = 15
        ' The search starts no lower than index 2. The running maximum is compared against the
        ' current best, and a strict > keeps the earlier line on ties.
        Dim IndexInicio As Integer = Math.Max(i - IV, 2)
        For j As Integer = IndexInicio To Math.Min(i + IV, m_Lineas.Length - 1)
            If m_Lineas(j) > m_Lineas(IndexInicio) Then
                IndexInicio = j
            End If
        Next
        i = IndexInicio

        ' Keeps i-2 and i+2 inside the array for the widest fit window below.
        If (i < 3) Or (i > m_Lineas.Length - 3) Then
            Return F
        End If

        Dim A0 As Single = m_Lineas(i)
        Dim A1 As Single = m_Lineas(i - 1)
        Dim A2 As Single = m_Lineas(i + 1)

        Dim Fp As Single = -1.0F
        ' If exactly one neighbour is below 65% of the peak, the fit window drops one point on
        ' that side. Example: A0=10, A1=5, A2=8 gives 6.5>5 but not 6.5>8, so the window is
        ' i-1..i+2. Otherwise five points centred on i are used.
        If (A0 * PORCENTAJE > A1) Xor (A0 * PORCENTAJE > A2) Then
            If (A0 * PORCENTAJE > A1) Then
                'ESTOY A LA IZQUIERDA DEL PICO
                Fp = AproximarPorCuadradosMinimos(i - 1, i + 2)
            Else
                'ESTOY A LA DERECHA DEL PICO
                Fp = AproximarPorCuadradosMinimos(i - 2, i + 1)
            End If
        Else
            Fp = AproximarPorCuadradosMinimos(i - 2, i + 2)
        End If

        If Fp = -1.0F Then
            Return F
        End If

        Return Fp

    End Function

    ''' <summary>
    ''' Solves the normal equations as (XᵀX)⁻¹Xᵀy, where each row of X is [f², f, 1], to get A, B
    ''' and C. The vertex -B/(2A) is accepted only for a downward parabola (A&lt;0) lying within one
    ''' line of the window centre. Otherwise, or on any exception such as a singular matrix, it
    ''' returns -1.
    ''' </summary>
    Private Function AproximarPorCuadradosMinimos(ByVal IndexInicio As Integer, ByVal IndexFin As Integer) As Single
        '--DATOS:
        '   F=freq(i) para i=IndexInicio hasta IndexFin
        '   Queremos aproximar la funcion cuadrada:
        '   y(x)=ax^2+bx+C
        'Utilizando el criterio de cuadrados minimos encontramos como valores A, B y C que minimizan la expresion:
        '   Q(A,B,C)=Sumatoria[i=Inicio a Fin](y(freq(i))-lineas(i))^2
        'Reemplazando queda:
        '   Q(A,B,C)=Sumatoria[i=Inicio a Fin]((A*f(i)^2+B*f(i)+C-lineas(i))^2
        'Abrimos el cuadrado y agrupamos:
        '   Q(A,B,C)=
        'A^2*Sumatoria[i=Inicio a Fin](f(i)^4)+A*B*2*Sumatoria[i=Inicio a Fin](f(i)^3)+2*A*C*Sumatoria[i=Inicio a Fin](f(i)^2)
        '+B^2*Sumatoria[i=Inicio a Fin](f(i)^2)+2*B*C*Sumatoria[i=Inicio a Fin](f(i))+C^2*Sumatoria[i=Inicio a Fin](1)
        '-2*A*Sumatoria[i=Inicio a Fin](f(i)^2*lineas(i))-2*B*Sumatoria[i=Inicio a Fin](f(i)*lineas(i))-2*C*Sumatoria[i=Inicio a Fin](lineas(i))
        '+Sumatoria[i=Inicio a Fin)(lineas(i)^2)
        'Derivamos con respecto a cada variebles:
        '   D(Q)/D(A)=
        'A*Sumatoria[i=Inicio a Fin](f(i)^4)+B*Sumatoria[i=Inicio a Fin](f(i)^3)+C*Sumatoria[i=Inicio a Fin](f(i)^2)
        '-Sumatoria[i=Inicio a Fin](f(i)^2*lineas(i))
        '   D(Q)/D(B)=
        'A*Sumatoria[i=Inicio a Fin](f(i)^3)+B*Sumatoria[i=Inicio a Fin](f(i)^2)+C*Sumatoria[i=Inicio a Fin](f(i))
        '-Sumatoria[i=Inicio a Fin](f(i)*lineas(i))
        '   D(Q)/D(C)=
        'A*Sumatoria[i=Inicio a Fin](f(i)^2)+B*Sumatoria[i=Inicio a Fin](f(i))+(Fin-Inicio)*C-Sumatoria[i=Inicio a Fin](lineas(i))
        'Luego D(Q)/D(A)=0, d(Q)/D(B)=0, d(Q)/D(C)=0
        '   Dando forma de Matriz queda (llamando M al dato que divide A B C):
        '
        'A*M+B*S(3)+C*S(2)-D(2)=0
        'A*S(3)+B*S(2)+C*S(1)-D(1)=0
        'A*S(2)+B*S(1)+C*S(0)-D(0)=0
        'Donde:
        'M=Sumatoria[i=Inicio a Fin](f(i)^4)
        'S(3)=Sumatoria[i=Inicio a Fin](f(i)^3)
        'S(2)=Sumatoria[i=Inicio a Fin](f(i)^2)
        'S(1)=Sumatoria[i=Inicio a Fin](f(i))
        'D(2)=Sumatoria[i=Inicio a Fin](f(i)^2*lineas(i))
        'D(1)=Sumatoria[i=Inicio a Fin](f(i)*lineas(i))
        'D(0)=Sumatoria[i=Inicio a Fin](lineas(i))
        '
        'Busco los Maximos
        Try
            Dim IndexActInicio As Integer = IndexInicio
            Dim IndexActFin As Integer = IndexFin
            ' Frequencies are measured from the window's first line. This keeps f⁴ small and the
            ' matrix better conditioned, and the offset is added back to the vertex.
            Dim F0 As Single = IndexActInicio * m_Fmax / (m_Lineas.Length - 1)

            Dim Datos(IndexActFin - IndexActInicio, 2) As Double
            Dim Lineas(IndexActFin - IndexActInicio) As Double

            For I As Integer = 0 To IndexActFin - IndexActInicio
                Dim f As Single = (I + IndexActInicio) * m_Fmax / (m_Lineas.Length - 1) - F0
                Datos(I, 0) = f ^ 2
                Datos(I, 1) = f
                Datos(I, 2) = 1
                Lineas(I) = m_Lineas(I + IndexActInicio)
            Next


            Dim SE(,) As Double = New Double(2, 2) {} 'La matriz que se le va a aplicar la inversa
            Dim SI(,) As Double = New Double(2, 2) {} 'La matriz inversa
            Dim SS() As Double = New Double(2) {} 'Si SNormal=SInv * SS

            'BORRAR MATRICES
            For I As Integer = 0 To 2
                For J As Integer = 0 To 2
                    SE(I, J) = 0
                Next
                SS(I) = 0
            Next

            'COMPLETO MATRICES
            For I As Integer = 0 To 2
                For J As Integer = 0 To 2
                    For K As Integer = 0 To IndexActFin - IndexActInicio
                        ' SE becomes XᵀX, the symmetric 3x3 matrix of the summed powers of f.
                        SE(I, J) += Datos(K, I) * Datos(K, J)
                    Next
                Next
            Next

            'CALCULO SI
            SI = InvertirMatriz(SE)

            For I As Integer = 0 To 2
                For J As Integer = 0 To 2
                    For K As Integer = 0 To IndexActFin - IndexActInicio
                        ' Sums (XᵀX)⁻¹ times Xᵀy term by term, leaving SS as [A, B, C].
                        SS(I) += SI(I, J) * Datos(K, J) * Lineas(K)
                    Next
                Next
            Next

            'Vemos como queda la funcion
            Dim A As Single = CSng(SS(0))
            Dim B As Single = CSng(SS(1))

            'Offset + F0
            Dim Fp As Single = F0 - B / (2 * A)
            'Busco que Fp este dentro del rango
            Dim IndexCentro As Integer = CInt((IndexInicio + IndexFin) / 2)
            Dim F1 As Single = (IndexCentro - 1) * m_Fmax / (m_Lineas.Length - 1)
            Dim F2 As Single = (IndexCentro + 1) * m_Fmax / (m_Lineas.Length - 1)
            If (A < 0.0F) And (Fp < F2) And (Fp > F1) Then
                Return Fp
            Else
                Return -1.0F
            End If
        Catch ex As Exception
        End Try
        ' Reached only after an exception was swallowed.
        Return -1.0F
    End Function

    ''' <summary>
    ''' Builds the inverse as the adjugate over the determinant. Passing (J1, I1) to GetMatrizSinI_J
    ''' transposes the cofactors. Only an exactly zero determinant throws, so a nearly singular
    ''' matrix still returns very large entries.
    ''' </summary>
    Private Function InvertirMatriz(ByVal M As Double(,)) As Double(,)
        'Devuelve la inversa de una matriz (cuadrada)
        Dim Ancho As Integer = M.GetLength(0)
        Dim I As Double(,) = New Double(Ancho - 1, Ancho - 1) {}

        If Ancho = 1 Then
            'No se puede invertir la matriz
            If M(0, 0) = 0.0R Then
                Throw New Exception(TxtDeterminante)
            End If
            I(0, 0) = 1 / M(0, 0)
        Else
            Dim DM As Double = DetMatriz(M)

            If DM = 0.0R Then
                Throw New Exception(TxtDeterminante)
            End If

            For I1 As Integer = 0 To Ancho - 1
                For J1 As Integer = 0 To Ancho - 1
                    I(I1, J1) = ((-1.0R) ^ (I1 + J1)) * DetMatriz(GetMatrizSinI_J(M, J1, I1)) / DM
                Next
            Next

        End If

        InvertirMatriz = I
    End Function

    ''' <summary>
    ''' Laplace expansion along the first row, recursing on minors down to 1x1. This is fine for the
    ''' 3x3 systems used here, but its cost grows factorially with size.
    ''' </summary>
    Private Function DetMatriz(ByVal M As Double(,)) As Double
        'Devuelve el determinante de una matriz (cuadrada)
        Dim SumaParcial As Double = 0.0R
        Dim Ancho As Integer = M.GetLength(0)

        If Ancho = 1 Then
            'Devuelvo el unico numero del determinante
            DetMatriz = M(0, 0)
        Else
            For I As Integer = 0 To Ancho - 1
                SumaParcial += (-1.0R) ^ I * M(0, I) * DetMatriz(GetMatrizSinI_J(M, 0, I))
            Next
            DetMatriz = SumaParcial
        End If
    End Function

    ''' <summary>
    ''' Returns the minor of M without row i and column j. The Nothing for 1x1 input is never
    ''' reached here, because both callers handle 1x1 themselves.
    ''' </summary>
    Private Function GetMatrizSinI_J(ByVal M As Double(,), ByVal i As Integer, ByVal j As Integer) As Double(,)
        'Me da la matriz que obtengo quitando la fila i y la columna j de la matriz M.
        'Busco el ancho de la matriz
        Dim Ancho As Integer = M.GetLength(0)
        If Ancho = 1 Then
            Return Nothing
        End If
        Dim SM As Double(,) = New Double(Ancho - 2, Ancho - 2) {}

        Dim II As Integer = 0
        Dim JJ As Integer = 0

        For Fila As Integer = 0 To Ancho - 1
            If Fila <> i Then
                JJ = 0
                For Columna As Integer = 0 To Ancho - 1
                    If Columna <> j Then
                        SM(II, JJ) = M(Fila, Columna)
                        JJ += 1
                    End If
                Next
                II += 1
            End If
        Next

        GetMatrizSinI_J = SM

    End Function

#End Region

#Region "Eventos Desconocidos"

    ''' <summary>
    ''' Root-sum-square of the lines whose frequency lies inside [X1, X2], divided by m_Fw. Ceiling
    ''' and Floor shrink the range inward. Example: DF=2.5, X1=10 and X2=20 give indices 4..8. The
    ''' result is -1 when fewer than two lines fall inside.
    ''' </summary>
    Private Function GetRmsBanda(ByVal X1 As Single, ByVal X2 As Single) As Single
        If m_Lineas Is Nothing Then
            Return -1
        ElseIf m_Lineas.Length < 2 Then
            Return -1
        End If
        Dim Suma As Double = 0.0R
        Dim DF As Single = m_Fmax / (m_Lineas.Length - 1)
        Dim IndexInicio As Integer = CInt(Math.Ceiling(X1 / DF))
        If IndexInicio < 0 Then
            IndexInicio = 0
        End If
        If IndexInicio >= m_Lineas.Length Then
            IndexInicio = m_Lineas.Length - 1
        End If

        Dim IndexFin As Integer = CInt(Math.Floor(X2 / DF))
        If IndexFin < 0 Then
            IndexFin = 0
        End If
        If IndexFin >= m_Lineas.Length Then
            IndexFin = m_Lineas.Length - 1
        End If

        If IndexFin <= IndexInicio Then
            Return -1
        End If

        For I As Integer = IndexInicio To IndexFin
            Suma += m_Lineas(I) ^ 2
        Next

        Return CSng(Math.Sqrt(Suma) / m_Fw)
    End Function

    ''' <summary>
    ''' Same root-sum-square over every line, divided by m_Fw, or -1 with no data.
    ''' </summary>
    Private Function GetRmsTotal() As Single
        If m_Lineas Is Nothing Then
            Return -1
        ElseIf m_Lineas.Length = 0 Then
            Return -1
        End If
        Dim Suma As Double = 0.0R
        For I As Integer = 0 To m_Lineas.Length - 1
            Suma += m_Lineas(I) ^ 2
        Next
        Return CSng(Math.Sqrt(Suma) / m_Fw)
    End Function

#End Region

    ''' <summary>
    ''' A grid of cell texts with a measured width per cell, row and column visibility flags, a
    ''' title and a hit rectangle. It is laid out on screen through Rec and exported through
    ''' GetRTFString.
    ''' </summary>
    Private Class Tabla
        Private m_Fil As Integer
        Private m_Col As Integer
        Private m_Visible As Boolean = False
        Private m_Textos As String(,)
        Private m_FilasVisibles() As Boolean
        Private m_ColumnasVisibles() As Boolean
        Private m_Width As Integer(,)
        ''' <summary>
        ''' Rectangle is a structure, so Rec hands out copies and only SetRec changes this field.
        ''' </summary>
        Private m_Rec As New Rectangle
        Private m_Titulo As String
        ''' <summary>
        ''' Every row and column starts visible, while the table itself starts hidden.
        ''' </summary>
        Public Sub New(ByVal Fil As Integer, ByVal Col As Integer)

            m_Fil = Fil
            m_Col = Col

            ReDim m_Textos(m_Fil - 1, m_Col - 1)
            ReDim m_Width(m_Fil - 1, m_Col - 1)
            ReDim m_FilasVisibles(m_Fil - 1)
            ReDim m_ColumnasVisibles(m_Col - 1)

            For I As Integer = 0 To m_FilasVisibles.Length - 1
                m_FilasVisibles(I) = True
            Next

            For I As Integer = 0 To m_ColumnasVisibles.Length - 1
                m_ColumnasVisibles(I) = True
            Next

        End Sub

        Public Property Visible() As Boolean
            Get
                Return m_Visible
            End Get
            Set(ByVal value As Boolean)
                m_Visible = value
            End Set
        End Property

        Public Property Titulo() As String
            Get
                Return m_Titulo
            End Get
            Set(ByVal value As String)
                m_Titulo = value
            End Set
        End Property

        Default Public Property Texto(ByVal Fila As Integer, ByVal Columna As Integer) As String
            Get
                Return m_Textos(Fila, Columna)
            End Get
            Set(ByVal v As String)
                m_Textos(Fila, Columna) = v
            End Set
        End Property

        Public Property FilaVisibles(ByVal Fila As Integer) As Boolean
            Get
                Return m_FilasVisibles(Fila)
            End Get
            Set(ByVal v As Boolean)
                m_FilasVisibles(Fila) = v
            End Set
        End Property

        Public Property ColumnaVisibles(ByVal Columna As Integer) As Boolean
            Get
                Return m_ColumnasVisibles(Columna)
            End Get
            Set(ByVal v As Boolean)
                m_ColumnasVisibles(Columna) = v
            End Set
        End Property

        Public Property Width(ByVal Fila As Integer, ByVal Columna As Integer) As Integer
            Get
                Return m_Width(Fila, Columna)
            End Get
            Set(ByVal v As Integer)
                m_Width(Fila, Columna) = v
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
            Dim A As Integer = 0

            For Each b As Boolean In m_FilasVisibles
                If b Then A += 1
            Next
            Return A
        End Function

        ''' <summary>
        ''' Width of the widest visible cell in the column plus 5 of padding, or 0 for a hidden
        ''' column.
        ''' </summary>
        Public Function GetColWidth(ByVal Columna As Integer) As Integer
            If Not m_ColumnasVisibles(Columna) Then
                Return 0
            End If

            Dim MAXInColum As Integer = 0

            For I As Integer = 0 To m_Fil - 1
                If m_FilasVisibles(I) Then
                    MAXInColum = Math.Max(MAXInColum, m_Width(I, Columna))
                End If
            Next

            Return MAXInColum + 5

        End Function

        Public Function GetTotalWidth() As Integer
            Dim A As Integer = 0

            For I As Integer = 0 To m_Col - 1
                A += GetColWidth(I)
            Next

            Return A
        End Function

        Public Sub SetRec(ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer)
            m_Rec.X = X
            m_Rec.Y = Y
            m_Rec.Width = W
            m_Rec.Height = H
        End Sub

        ''' <summary>
        ''' Rectangle.Right and Bottom lie one past the last pixel, so these comparisons also accept
        ''' that edge. A hidden table never reports a hit.
        ''' </summary>
        Public Function RecInside(ByVal X As Integer, ByVal Y As Integer) As Boolean
            If Not m_Visible Then
                Return False
            ElseIf X < Rec.Left Then
                Return False
            ElseIf X > Rec.Right Then
                Return False
            ElseIf Y < Rec.Top Then
                Return False
            ElseIf Y > Rec.Bottom Then
                Return False
            Else
                Return True
            End If
        End Function


        ''' <summary>
        ''' Emits one full-width title row using colour 1 from CopiarTablas' colour table, then one
        ''' row per visible row. \fs16 sets an 8 pt font. Cell edges accumulate 10*width+200 twips
        ''' per visible column. Example: two visible columns of width 40 and 60 put \cellx at 600
        ''' and 1400.
        ''' </summary>
        Public Function GetRTFString() As String
            Dim A As String = "\fs16\trowd\trgaph0\trleft0\trrh0"
            Dim Max As Integer
            Max = 10 * GetTotalWidth() + 200 * m_Col
            A = A & "\clbrdrt\brdrs \clbrdrl\brdrs \clbrdrb\brdrs \clbrdrr\brdrs \cellx" & Max.ToString
            A = A & "\pard\intbl\qc\b\cbpat1 " & m_Titulo & "  \b0\cell"


            A = A & "\pard\intbl\row"

            For I As Integer = 0 To m_Fil - 1
                If m_FilasVisibles(I) Then
                    A = A & "\trowd\trgaph0\trleft0\trrh0"

                    Dim E As Integer = 0

                    For J As Integer = 0 To m_Col - 1
                        If m_ColumnasVisibles(J) Then
                            E = E + 10 * GetColWidth(J) + 200
                            A = A & "\clbrdrt\brdrs \clbrdrl\brdrs \clbrdrb\brdrs \clbrdrr\brdrs \cellx" & E.ToString

                        End If
                    Next

                    'Genero el texto
                    For J As Integer = 0 To m_Col - 1
                        If m_ColumnasVisibles(J) Then
                            A = A & "\pard\intbl\qc " & m_Textos(I, J) & "\cell"
                        End If
                    Next

                    A = A & "\pard\intbl\row"

                End If
            Next

            Return A

        End Function

    End Class


End Class
