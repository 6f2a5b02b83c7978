Imports Xunit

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
        d.FrecSup = 300
        Assert.True(d.AjustarEjeYEnable())
        Assert.True(d.AjustarEjeFEnable())
        d.AjustarEjeY()
        d.AjustarEjeF()
        ' 1.1 times the peak of 3 rounds up to the next 1-2-5 scale.
        Assert.Equal(5.0F, d.EjeYMax)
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
        d.ZoomMas()
        Assert.Equal(2.0F, d.EjeYMax)
        d.ZoomMenos()
        d.ZoomMenos()
        Assert.Equal(10.0F, d.EjeYMax)

        d.EscalaAmp = DEspectro.EscAmp.Logaritmica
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
        d.CursorVisible = True
        Assert.InRange(d.CursorFrec, 249.0F, 252.0F)
        d.CursorFrec = 5000
        Assert.Equal(1000.0F, d.CursorFrec)

        d.CursorFrec = 250
        Draw(d)
        d.CopiarTablas()
        Dim rtf = CStr(Clipboard.GetData(DataFormats.Rtf))
        Assert.Contains("3.00 \cell", rtf)
        Assert.Contains("250 Hz\cell", rtf)
    End Sub

    <Fact>
    Public Sub ImprimirDrawsThePlot()
        Dim d = NewSpectrum()
        d.AjustarEjeY()
        d.AjustarEjeF()
        Dim bmp = Draw(d)
        Dim dark = 0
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
