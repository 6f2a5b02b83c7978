' Computes averaged, windowed FFT amplitude spectra from a sampled signal, and packs scaled values
' into signed 24-bit words of two structure types. GetEspectro sizes the FFT from the requested
' line count and calls CalcularEspectro once per overlapping block. CalcularEspectro windows each
' block, zero-pads it, removes the mean, runs the in-place fft and scales the magnitudes.
' GetCantMuestras, GetMaxPromedios and GetEspFmax repeat the same sizing, so callers can learn
' sample needs or the top frequency before computing. Each array encoder returns its scale through
' Kc, and the matching decoder needs that Kc back.
Imports Dalnolix.VCR.ClsWord24
Imports Dalnolix.Melrerix.Entities

Public Class AppService
    Private Const AppName As String = "Route OnLine 1.0"

#Region " Propiedades "

    Public Shared ReadOnly Property Name() As String
        Get
            Return AppName
        End Get
    End Property

#End Region

End Class

Public Class Dsp

#Region " Structures "

    Private Structure Complex
        Dim re As Double
        Dim im As Double
    End Structure

    Public Enum EVentana
        Rectangular
        Hanning
        FlatTop
    End Enum

#End Region

#Region " Espectrometría "

    ''' <summary>
    ''' Lineas is the number of lines returned and Fs the sample rate; FMax and Fw are outputs.
    ''' Returns Nothing when X is Nothing or too short for every block, so size X with
    ''' GetCantMuestras.
    ''' </summary>
    Public Shared Function GetEspectro(ByVal X() As Double, ByVal Lineas As Integer, ByVal Fs As Single, ByRef FMax As Single, ByRef Fw As Single, _
                                       Optional ByVal V As EVentana = EVentana.Hanning, Optional ByVal Promedios As Integer = 1, _
                                       Optional ByVal OverLap As Single = 0.75, Optional ByVal ZeroPadding As Single = 0.21875) As Double()
        Dim M, N As Integer ' muestras, longitud FFT
        Dim P As Integer  ' avance entre muestras

        If X Is Nothing Then Return Nothing
        If Promedios < 1 Then Promedios = 1

        ' N is the smallest power of two of at least 2·Lineas, and never below 2. Example: Lineas
        ' = 400 gives M = 800 and N = 1024.
        M = Lineas * 2
        N = 1
        Do
            N = N << 1
        Loop Until N >= M

        ' Only the first M points of each N-point frame hold samples and the rest are zeros. With
        ' the default 0.21875: ceil(1024·0.78125) = 800.
        M = Math.Ceiling(N * (1 - ZeroPadding))

        Dim W() As Double = CalcularEspectro(X, 0, V, M, Lineas, N, Fw)
        If W Is Nothing Then Return Nothing

        If Promedios > 1 Then ' promedia espectros
            ' Blocks advance by P samples, so neighbours share the OverLap fraction. Example: M =
            ' 800 and 0.75 give P = 200, with blocks starting at 0, 200, 400 and so on.
            P = Math.Ceiling(M * (1 - OverLap))
            Dim K As Integer = P
            For Bloque As Integer = 1 To Promedios - 1
                Dim S() As Double = CalcularEspectro(X, K, V, M, Lineas, N, Fw)
                If S Is Nothing Then Return Nothing
                For i = 0 To W.Length - 1
                    W(i) += S(i)
                Next
                K += P
            Next

            For j = 0 To W.Length - 1
                W(j) /= Promedios
            Next
        End If

        ' W has Lineas entries, so FMax is the frequency of the last line. Example: Fs 2560,
        ' Lineas 400 and N 1024 give 2560·399/1024 = 997.5.
        FMax = Fs * (W.Length - 1) / N

        Return W
    End Function
    ''' <summary>
    ''' Gives the sample count GetEspectro needs: M for the first block plus P for each extra one.
    ''' Example: Lineas 400, Promedios 4 and the defaults give 800 + 200·3 = 1400.
    ''' </summary>
    Public Shared Function GetCantMuestras(ByVal Lineas As Integer, Optional ByVal Promedios As Integer = 1, _
                                       Optional ByVal OverLap As Single = 0.75, Optional ByVal ZeroPadding As Single = 0.21875) As Integer
        Dim M, N As Integer ' muestras, longitud FFT

        M = Lineas * 2
        N = 1
        Do
            N = N << 1
        Loop Until N >= M

        M = Math.Ceiling(N * (1 - ZeroPadding))

        If Promedios <= 1 Then Return M

        'si se promedia...
        Dim P As Integer = Math.Ceiling(M * (1 - OverLap))
        Return M + P * (Promedios - 1)
    End Function
    ''' <summary>
    ''' Inverts GetCantMuestras, returning 0 when not even one block fits. Example: 2000 samples,
    ''' Lineas 400 and the defaults give 1 + (2000 − 800) \ 200 = 7.
    ''' </summary>
    Public Shared Function GetMaxPromedios(ByVal MaxCantMuestras As Integer, ByVal Lineas As Integer, _
                                       Optional ByVal OverLap As Single = 0.75, Optional ByVal ZeroPadding As Single = 0.21875) As Integer
        Dim M, N As Integer ' muestras, longitud FFT

        M = Lineas * 2
        N = 1
        Do
            N = N << 1
        Loop Until N >= M

        M = Math.Ceiling(N * (1 - ZeroPadding))
        If M > MaxCantMuestras Then Return 0

        Return 1 + (MaxCantMuestras - M) \ Math.Ceiling(M * (1 - OverLap))
    End Function
    Public Shared Function GetEspFmax(ByVal Lineas As Integer, ByVal Fs As Single) As Single
        Dim M, N As Integer
        M = Lineas * 2
        N = 1
        Do
            N = N << 1
        Loop Until N >= M
        Return Fs * (Lineas - 1) / N
    End Function

    ''' <summary>
    ''' Takes M samples from Inicio, zero-pads them to N points and returns the first L line
    ''' amplitudes. Returns Nothing when M exceeds N or the block runs past the end of X.
    ''' </summary>
    Private Shared Function CalcularEspectro(ByVal X() As Double, ByVal Inicio As Integer, ByVal V As EVentana, _
                                             ByVal M As Integer, ByVal L As Integer, ByVal N As Integer, _
                                             ByRef Fw As Single) As Double()
        Dim T() As Complex
        Dim Aw, T1 As Double
        Dim Wsq As Double  ' tamaño ponderado de la ventana
        Dim DC As Double   ' nivel de continua en la señal

        If M > N Then Return Nothing
        If Inicio + M > X.Length Then Return Nothing

        ReDim T(N - 1)
        Wsq = 0
        DC = 0
        If V = EVentana.Hanning Then
            For i As Integer = 0 To M - 1
                ' This Hanning form peaks at 2, so its mean over the block is 1 and a sine reads
                ' the same height as with the rectangular window.
                Aw = 1.0 - Math.Cos(6.283185307179586 * i / M)
                T1 = X(i + Inicio) * Aw
                T(i).re = T1
                T(i).im = 0.0

                Wsq += Aw * Aw
                DC += T1
            Next
        ElseIf V = EVentana.FlatTop Then
            Dim T3 As Single
            For i As Integer = 0 To M - 1
                T3 = 6.283185307179586 * i / M
                Aw = 1.0 - 1.93 * Math.Cos(T3) + 1.29 * Math.Cos(2.0F * T3) - 0.388 * Math.Cos(3.0F * T3) + 0.0322 * Math.Cos(4.0F * T3)
                T1 = X(i + Inicio) * Aw
                T(i).re = T1
                T(i).im = 0.0

                Wsq += Aw * Aw
                DC += T1
            Next

        Else ' rectangle... by default
            For i As Integer = 0 To M - 1
                T1 = X(i + Inicio)
                T(i).re = T1
                T(i).im = 0.0

                DC += T1
            Next
            Wsq = M
        End If
        For i As Integer = M To N - 1
            T(i).re = 0.0
            T(i).im = 0.0
        Next

        DC /= N
        For i As Integer = 0 To N - 1
            T(i).re -= DC
        Next

        ' calcular FFT
        fft(T)

        ' √2/M turns magnitudes into RMS amplitudes. A sine of amplitude A on a line gives |X| =
        ' A·M/2 with the rectangular window, which reads A/√2.
        Dim C As Double = Math.Sqrt(2.0#) / M
        ' With the rectangular window Wsq = M, so for N = 1024 and M = 800, Fw = √(1024/800) ≈
        ' 1.131.
        Fw = Math.Sqrt(Wsq * N) / M

        Dim W(L - 1) As Double
        For i As Integer = 0 To W.Length - 1
            W(i) = C * Math.Sqrt(T(i).re * T(i).re + T(i).im * T(i).im)
        Next
        Return W

    End Function

#Region " Wrapped functions "
    ''' <summary>
    ''' In-place radix-2 decimation-in-frequency FFT; the length must be a power of two. The
    ''' butterflies come first, then a bit-reversal pass restores natural order.
    ''' </summary>
    Private Shared Sub fft(ByRef cx() As Dsp.Complex)
        Dim theta As Double, nseg, i, k, j, n, h, size, cexp, cbase As Integer
        Dim w, u, t As Dsp.Complex

        ' calculate number of segments
        k = 0
        ' k ends one past log2 of the length: for 1024 points it is 11, and the eleventh stage has
        ' nseg = 0, so that stage does no work.
        While 1 << k <= cx.Length
            k += 1
        End While
        ' calculate base angle for Fourier cosine
        size = cx.Length >> 1
        theta = Math.PI / size

        ' calculate fft
        nseg = cx.Length
        cexp = 1
        For i = 0 To k - 1 'do the kth fft
            nseg = nseg >> 1
            n = 0
            For j = 0 To nseg - 1
                ' calculate cosine for current fft
                w.re = Math.Cos(theta * n)
                w.im = Math.Sin(theta * n)
                ' compute fft
                For h = j To cx.Length - 1 Step 2 * nseg
                    u.re = cx(h).re + cx(h + nseg).re
                    u.im = cx(h).im + cx(h + nseg).im
                    t.re = cx(h).re - cx(h + nseg).re
                    t.im = cx(h).im - cx(h + nseg).im
                    cx(h + nseg).re = t.re * w.re - t.im * w.im
                    cx(h + nseg).im = t.re * w.im + t.im * w.re
                    cx(h) = u
                Next
                n += cexp
            Next
            cexp = cexp << 1
        Next

        ' reorder frequencies (bit-reversal part of FFT)
        j = 0
        ' j counts in bit-reversed order, adding at the top bit and carrying downward. Swapping
        ' only when i < j exchanges each pair once.
        For i = 1 To cx.Length - 2
            cbase = cx.Length / 2
            Do Until cbase > j
                j = j - cbase
                cbase = cbase >> 1
            Loop
            j = j + cbase
            If i < j Then
                t = cx(j)
                cx(j) = cx(i)
                cx(i) = t
            End If
        Next
    End Sub
#End Region

#End Region

#Region " Camalaut "

    ''' <summary>
    ''' Joins bytes h, m and l into a 24-bit integer and scales it by kc. Bit 7 of h is the sign,
    ''' and filling the top byte sign-extends: FF FF FF gives −1 and 80 00 00 gives −8388608.
    ''' </summary>
    Public Shared Function VcrWord24ToDouble(ByVal W24 As Word24, ByVal kc As Double) As Double
        Dim v As Integer = 0

        v = CInt(W24.h) << 16 Or CInt(W24.m) << 8 Or CInt(W24.l)
        If W24.h And &H80 Then v = v Or &HFF000000
        Return kc * v
    End Function
    Public Shared Function VcrDoubleToWord24(ByVal Value As Double, ByVal kc As Double) As Word24
        ' Math.Round sends halves to even, so 2.5 steps become 2. Only the low 24 bits are stored,
        ' so Value/kc must stay within −8388608..8388607 to decode back.
        Dim v As Integer = Math.Round(Value / kc)

        VcrDoubleToWord24.l = v And &HFF
        VcrDoubleToWord24.m = (v >> 8) And &HFF
        VcrDoubleToWord24.h = (v >> 16) And &HFF
    End Function

    Public Shared Function VcrDoubleToWord24(ByVal Values() As Double, ByRef Kc As Single) As Word24()
        If Values Is Nothing Then Return Nothing

        Dim kdd As Single
        ' The scale maps the largest magnitude to 8388607, the top of the signed 24-bit range.
        ' Example: values peaking at 2.5 give Kc = 2.5 / 8388607, and 2.5 encodes as &H7FFFFF. Max
        ' and Min throw on an empty array.
        ' An all-zero signal keeps a scale of 1, so every word is 0.
        kdd = Math.Max(Math.Abs(Values.Max), Math.Abs(Values.Min)) / 8388607.0#
        If kdd = 0 Then kdd = 1
        Dim values24(Values.Length - 1) As Word24
        For i As Integer = 0 To Values.Length - 1
            values24(i) = VcrDoubleToWord24(Values(i), kdd)
        Next
        ' Kc is the exact Single scale applied to every word, and the decoding overload needs it.
        Kc = kdd
        Return values24
    End Function
    Public Shared Function VcrWord24ToDouble(ByVal Kc As Single, ByVal Values() As Word24) As Double()
        If Values Is Nothing Then Return Nothing

        Dim Vect(Values.Length - 1) As Double
        For i As Integer = 0 To Values.Length - 1
            Vect(i) = VcrWord24ToDouble(Values(i), Kc)
        Next
        Return Vect
    End Function

    Public Shared Function VcrWord24ToSingle(ByVal W24 As Word24, ByVal kc As Single) As Single
        Dim v As Integer = 0

        ' Every 24-bit integer is exact in Single, so precision is lost only in the multiply by
        ' kc.
        v = CInt(W24.h) << 16 Or CInt(W24.m) << 8 Or CInt(W24.l)
        If W24.h And &H80 Then v = v Or &HFF000000
        Return kc * v
    End Function
    Public Shared Function VcrSingleToWord24(ByVal Value As Single, ByVal kc As Single) As Word24
        Dim v As Integer = Math.Round(Value / kc)

        VcrSingleToWord24.l = v And &HFF
        VcrSingleToWord24.m = (v >> 8) And &HFF
        VcrSingleToWord24.h = (v >> 16) And &HFF
    End Function
    Public Shared Function VcrSingleToWord24(ByVal Values() As Single, ByRef Kc As Single) As Word24()
        If Values Is Nothing Then Return Nothing

        Dim kdd As Single
        kdd = Math.Max(Math.Abs(Values.Max), Math.Abs(Values.Min)) / 8388607.0F
        If kdd = 0 Then kdd = 1
        Dim values24(Values.Length - 1) As Word24
        For i As Integer = 0 To Values.Length - 1
            values24(i) = VcrSingleToWord24(Values(i), kdd)
        Next
        Kc = kdd
        Return values24
    End Function
    Public Shared Function VcrWord24ToSingle(ByVal Kc As Single, ByVal Values() As Word24) As Single()
        If Values Is Nothing Then Return Nothing

        Dim Vect(Values.Length - 1) As Single
        For i As Integer = 0 To Values.Length - 1
            Vect(i) = VcrWord24ToSingle(Values(i), Kc)
        Next
        Return Vect
    End Function

#End Region

#Region " Melrerix "

    Public Shared Function VspWord24ToDouble(ByVal W24 As FdoConfig.Word24, ByVal kc As Double) As Double
        Dim v As Integer = 0

        v = CInt(W24.h) << 16 Or CInt(W24.m) << 8 Or CInt(W24.l)
        If W24.h And &H80 Then v = v Or &HFF000000
        Return kc * v
    End Function
    Public Shared Function VspDoubleToWord24(ByVal Value As Double, ByVal kc As Double) As FdoConfig.Word24
        Dim v As Integer = Math.Round(Value / kc)

        VspDoubleToWord24.l = v And &HFF
        VspDoubleToWord24.m = (v >> 8) And &HFF
        VspDoubleToWord24.h = (v >> 16) And &HFF
    End Function
    ''' <summary>
    ''' Scales like the Camalaut encoders, but for FdoConfig.Word24: the peak maps to 8388607 and an
    ''' all-zero array uses a scale of 1.
    ''' </summary>
    Public Shared Function VspDoubleToWord24(ByVal Values() As Double, ByRef Kc As Single) As FdoConfig.Word24()
        If Values Is Nothing Then Return Nothing

        Dim kdd As Single
        kdd = Math.Max(Math.Abs(Values.Max), Math.Abs(Values.Min)) / 8388607.0#
        If kdd = 0 Then kdd = 1
        Dim values24(Values.Length - 1) As FdoConfig.Word24
        For i As Integer = 0 To Values.Length - 1
            values24(i) = VspDoubleToWord24(Values(i), kdd)
        Next
        Kc = kdd
        Return values24
    End Function
    Public Shared Function VspWord24ToDouble(ByVal Kc As Single, ByVal Values() As FdoConfig.Word24) As Double()
        If Values Is Nothing Then Return Nothing

        Dim Vect(Values.Length - 1) As Double
        For i As Integer = 0 To Values.Length - 1
            Vect(i) = VspWord24ToDouble(Values(i), Kc)
        Next
        Return Vect
    End Function

    Public Shared Function VspWord24ToSingle(ByVal W24 As FdoConfig.Word24, ByVal kc As Single) As Single
        Dim v As Integer = 0

        v = CInt(W24.h) << 16 Or CInt(W24.m) << 8 Or CInt(W24.l)
        If W24.h And &H80 Then v = v Or &HFF000000
        Return kc * v
    End Function
    Public Shared Function VspSingleToWord24(ByVal Value As Single, ByVal kc As Single) As FdoConfig.Word24
        Dim v As Integer = Math.Round(Value / kc)

        VspSingleToWord24.l = v And &HFF
        VspSingleToWord24.m = (v >> 8) And &HFF
        VspSingleToWord24.h = (v >> 16) And &HFF
    End Function
    Public Shared Function VspSingleToWord24(ByVal Values() As Single, ByRef Kc As Single) As FdoConfig.Word24()
        If Values Is Nothing Then Return Nothing

        Dim kdd As Single
        kdd = Math.Max(Math.Abs(Values.Max), Math.Abs(Values.Min)) / 8388607.0F
        If kdd = 0 Then kdd = 1
        Dim values24(Values.Length - 1) As FdoConfig.Word24
        For i As Integer = 0 To Values.Length - 1
            values24(i) = VspSingleToWord24(Values(i), kdd)
        Next
        Kc = kdd
        Return values24
    End Function
    Public Shared Function VspWord24ToSingle(ByVal Kc As Single, ByVal Values() As FdoConfig.Word24) As Single()
        If Values Is Nothing Then Return Nothing

        Dim Vect(Values.Length - 1) As Single
        For i As Integer = 0 To Values.Length - 1
            Vect(i) = VspWord24ToSingle(Values(i), Kc)
        Next
        Return Vect
    End Function

#End Region

End Class
