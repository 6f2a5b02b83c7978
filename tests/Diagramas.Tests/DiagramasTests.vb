Imports Xunit

' The plots measure text through libgdiplus, which crashes when two threads do so at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class DEspectroTests

    ''' <summary>400 lines up to 1000 Hz, 0.1 everywhere and a peak of 3 at line 100 (250 Hz).</summary>
    Private Shared Function NewSpectrum() As DEspectro
        Dim d As New DEspectro With {.Size = New Size(640, 400)}
        Dim l(399) As Single
        For i = 0 To 399
            l(i) = 0.1F
        Next
        l(100) = 3.0F
        d.Fmax = 1000.0F
        d.Fw = 2.5F
        d.Lineas = l
        Return d
    End Function

    Private Shared Function Draw(ByVal d As DEspectro) As Bitmap
        ' The bitmap has the same size as the control's Size, so the plot is printed at its
        ' on-screen dimensions.
        Dim bmp As New Bitmap(640, 400)
        Using g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            d.Imprimir(g, New RectangleF(0, 0, 640, 400))
        End Using
        Return bmp
    End Function

    <Fact>
    Public Sub AxesFitTheData()
        Dim d = NewSpectrum()
        ' FrecSup is narrowed to 300 Hz so the frequency axis starts out not fitted. After
        ' fitting, the window is back to the full 0 to 1000 Hz, and both enable checks turn false.
        d.FrecSup = 300
        Assert.True(d.AjustarEjeYEnable())
        Assert.True(d.AjustarEjeFEnable())
        d.AjustarEjeY()
        d.AjustarEjeF()
        ' 1.1 times the peak of 3 rounds up to the next 1-2-5 scale.
        Assert.Equal(5.0F, d.EjeYMax)
        ' On the logarithmic scale the fitted range spans two decades, from the 0.1 floor of the
        ' data up past the peak of 3.
        Assert.Equal(10D, d.EjeYLogMax)
        Assert.Equal(0.1D, d.EjeYLogMin)
        Assert.Equal({0.0F, 1000.0F}, {d.FrecInf, d.FrecSup})
        Assert.False(d.AjustarEjeYEnable())
        Assert.False(d.AjustarEjeFEnable())
    End Sub

    <Fact>
    Public Sub ZoomStepsAlongTheScaleAndStopsAtOneDecade()
        Dim d = NewSpectrum()
        d.AjustarEjeY()
        ' From the fitted 5, one zoom in steps down the 1-2-5 scale to 2. Two zooms out then go 2
        ' → 5 → 10.
        d.ZoomMas()
        Assert.Equal(2.0F, d.EjeYMax)
        d.ZoomMenos()
        d.ZoomMenos()
        Assert.Equal(10.0F, d.EjeYMax)

        d.EscalaAmp = DEspectro.EscAmp.Logaritmica
        ' On the log scale a zoom in lowers the top from 10 to 1. With the bottom at 0.1 that
        ' leaves one decade, so the next zoom in leaves the top at 1.
        d.ZoomMas()
        Assert.Equal(1D, d.EjeYLogMax)
        d.ZoomMas()
        Assert.Equal(1D, d.EjeYLogMax)
        d.ZoomMenos()
        Assert.Equal(10D, d.EjeYLogMax)
    End Sub

    <Fact>
    Public Sub CursorFindsThePeakAndStaysInTheWindow()
        Dim d = NewSpectrum()
        d.AjustarEjeF()
        ' Showing the cursor puts it on the highest line, near 250 Hz. A frequency above Fmax is
        ' held at 1000.
        d.CursorVisible = True
        Assert.InRange(d.CursorFrec, 249.0F, 252.0F)
        d.CursorFrec = 5000
        Assert.Equal(1000.0F, d.CursorFrec)

        d.CursorFrec = 250
        ' The plot is drawn before the tables are copied. The RTF then holds the cursor's
        ' amplitude 3.00 and its frequency 250 Hz as table cells.
        Draw(d)
        d.CopiarTablas()
        Dim rtf = CStr(Clipboard.GetData(DataFormats.Rtf))
        Assert.Contains("3.00 \cell", rtf)
        Assert.Contains("250 Hz\cell", rtf)
        AssertWholeRtf(rtf)
    End Sub

    ''' <summary>An RTF document: its header first, as many groups closed as opened.</summary>
    Friend Shared Sub AssertWholeRtf(ByVal rtf As String)
        Assert.StartsWith("{\rtf1", rtf)
        ' Only the brace counts are compared, so this catches a group left unclosed but not braces
        ' out of order.
        Assert.Equal(rtf.Count(Function(c) c = "{"c), rtf.Count(Function(c) c = "}"c))
    End Sub

    Private Class Etiqueta
        Implements DEspectro.IEtiqueta
        Public ReadOnly Property Nombre As String = "1X" Implements DEspectro.IEtiqueta.Nombre
        Public Property Valor As Single = 0.5F Implements DEspectro.IEtiqueta.Valor
        ''' <summary>
        ''' The label ignores both speed arguments and always sits at 250 Hz, on the spectrum's
        ''' peak.
        ''' </summary>
        Public Function GetFrecuencia(ByVal RpmValida As Boolean, ByVal Rpm As Single) As Single Implements DEspectro.IEtiqueta.GetFrecuencia
            Return 250.0F
        End Function
    End Class

    <Fact>
    Public Sub LabelsTableIsSizedForItsValues()
        Dim d = NewSpectrum()
        d.AjustarEjeY()
        d.Etiquetas.Add(New Etiqueta)
        d.EtiquetasVisibles = True
        Draw(d)
        ' The label table is private, so it is read by reflection and then used late-bound through
        ' Object. Row 1, column 0 holds the label's name.
        Dim Tabla As Object = GetType(DEspectro).GetField("m_RefEtiquetas", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(d)
        Assert.Equal("1X", Tabla.Texto(1, 0))
        ' The value columns take the widths of their values, as the other tables' do.
        For Columna = 1 To 3
            Assert.True(Tabla.Width(1, Columna) > 0, "columna " & Columna)
        Next
    End Sub

    <Fact>
    Public Sub ImprimirDrawsThePlot()
        Dim d = NewSpectrum()
        d.AjustarEjeY()
        d.AjustarEjeF()
        Dim bmp = Draw(d)
        Dim dark = 0
        ' Every second pixel in each direction is sampled, 320 × 200 = 64,000 in all. Between 200
        ' and 40,000 dark ones means the plot is neither blank nor mostly filled.
        For x = 0 To bmp.Width - 1 Step 2
            For y = 0 To bmp.Height - 1 Step 2
                If bmp.GetPixel(x, y).GetBrightness() < 0.5 Then dark += 1
            Next
        Next
        Assert.InRange(dark, 200, 40000)
        ' The outer frame is black.
        Assert.Equal(Color.Black.ToArgb(), bmp.GetPixel(0, 200).ToArgb())
    End Sub

End Class

Public Class DFormaDeOndaTests

    <Fact>
    Public Sub PeriodicCursorKeysAndTablesOnTheClipboard()
        ' One thousand samples of sin(i/10) at 1000 Hz span 0 to 0.999 s, the time of the last
        ' sample, which Xmax and Intervalo match.
        Dim d As New DFormaDeOnda With {.Size = New Size(640, 400), .Fs = 1000.0F, .Xmax = 0.999F, .Intervalo = 0.999F, .Muestras = Enumerable.Range(0, 1000).Select(Function(i) CSng(Math.Sin(i / 10))).ToArray()}
        d.AjustarEjeX()
        d.AjustarEjeY()
        d.CursorPpalVisible = True
        d.CursorPerdVisible = True
        ' The host sets the spacing; an arrow then moves the first periodic line.
        d.CursorPerdDelta = 0.1F
        ' CursorKey is private, so the Right arrow is sent by reflection. It widens the periodic
        ' spacing by one fifth of a horizontal division, which is compared to four decimals.
        GetType(DFormaDeOnda).GetMethod("CursorKey", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(d, New Object() {Keys.Right})
        Assert.Equal(0.1F + (d.EjeXMax - d.EjeXMin) / 5 / Preferencias.FdoDivisionesX, d.CursorPerdDelta, 4)

        Using g = Graphics.FromImage(New Bitmap(640, 400))
            d.Imprimir(g, New RectangleF(0, 0, 640, 400))
        End Using
        ' The copy comes after a print, and its RTF must hold at least one table cell and be
        ' whole.
        d.CopiarTablas()
        Dim rtf = CStr(Clipboard.GetData(DataFormats.Rtf))
        Assert.Contains("\cell", rtf)
        DEspectroTests.AssertWholeRtf(rtf)
    End Sub

End Class
