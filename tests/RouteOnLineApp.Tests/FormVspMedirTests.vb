Imports System.Net
Imports System.Drawing.Printing
Imports Dalnolix.VCR
Imports Dalnolix.VCR.Entities
Imports Xunit

''' <summary>Measuring a route with FormVspMedir against the analyser stand-in on loopback.</summary>
Public Class FormVspMedirTests

    ''' <summary>
    ''' Five accelerometer points on one Melrerix configured as VSP800: point 1 has a spectrum
    ''' (400 lines to 1200 Hz) and a waveform (WaveformSamples at WaveformFrequency), point 2 a
    ''' spectrum on a channel the stand-in has disabled, point 3 a spectrum to 10000 Hz asking 300
    ''' averages, more than one capture holds (1 g at 100 Hz), point 4 a spectrum of a silent
    ''' channel, point 5 a spectrum on a channel the four-channel stand-in lacks.
    ''' </summary>
    Private Shared Function MakeRoute(ByVal WaveformFrequency As Integer, ByVal WaveformSamples As Integer) As VcrFile
        ' Builds six analysis records for five points. Point 1 gets the waveform at index 0 and
        ' its spectrum at index 1, and point n from 2 on gets its spectrum at index n; the
        ' assertions below read these indices.
        Dim f As New VcrFile
        ' Records refer to one another by position in the file's lists, and everything here hangs
        ' off route 0 and machine 0.
        f.Rutas.Add(New Ruta With {.Nombre = "Ruta", .Maquinas = 0})
        f.Maquinas.Add(New Maquina With {.Nombre = "Bomba", .Ruta = 0, .Punto = 0})
        For i = 0 To 4
            ' Analisis is taken as the count before this point's analyses are added, so it holds
            ' the index of the point's first analysis: 0 for P1, then 2, 3, 4 and 5.
            f.Puntos.Add(New Punto With {.Nombre = "P" & (i + 1), .Numero = i + 1, .Maquina = 0, .Analisis = f.Analisis.Count})
            If i = 0 Then f.Analisis.Add(New AnalisisData(New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda, .Punto = 0, .Frecuencia = WaveformFrequency, .Cantidad = WaveformSamples}))
            ' Only i = 2 (point 3) asks for 10000 Hz and 300 averages; every other spectrum is
            ' 1200 Hz with one average.
            f.Analisis.Add(New AnalisisData(New Analisis With {.Tipo = Analisis.ETipoDeAnalisis.Espectro, .Punto = i, .Frecuencia = If(i = 2, 10000, 1200), .Cantidad = 400, .Promedios = If(i = 2, 300, 1)}))
        Next
        Return f
    End Function

    ''' <summary>
    ''' Writes to the shared default settings instance, so what it leaves stays visible to later
    ''' tests in the same run.
    ''' </summary>
    Private Shared Sub Configure(ByVal Ip As String)
        ' As FormMain does on load.
        Assert.True(Dalnolix.Melrerix.Service.VspService.Init())
        Dim Settings = Global.Dalnolix.Route.OnLine.App.My.MySettings.Default
        Settings.Vsp1Enable = True
        Settings.Vsp1Equipo = "VSP800"
        Settings.Vsp1Nombre = "Stand-in"
        Settings.Vsp1Ip = Ip
        Settings.Vsp2Enable = False
    End Sub

    ''' <summary>
    ''' Polls Condition every 20 ms and pumps the message queue with DoEvents, so forms on this
    ''' thread keep updating. After 20 seconds it throws a TimeoutException whose message is What.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal Condition As Func(Of Boolean), ByVal What As String)
        Dim Limit = Date.Now.AddSeconds(20)
        While Not Condition()
            If Date.Now > Limit Then Throw New TimeoutException(What)
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Returns the text of one column for every row, in row order.
    ''' </summary>
    Private Shared Function Cells(ByVal Lv As ListView, ByVal Column As Integer) As String()
        Return Lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(Column).Text).ToArray()
    End Function

    ''' <summary>Opens FormVspMedir once the stand-in is connected and the first sensor ready, and hands it to Act.</summary>
    Private Shared Function Measure(ByVal Ip As String, ByVal f As VcrFile, ByVal Act As Func(Of FormVspMedir, VspDevice, DialogResult)) As List(Of String)
        Configure(Ip)
        Dim Device As New VspDevice(IPAddress.Parse(Ip), 4, "2:100", "off", "1:100", "0:100")
        Device.Start()
        Try
            Using Frm As New FormVspMedir(f, 0, "ruta.vcd")
                ' ShowDialog blocks until the measuring form closes. The answer runs on that
                ' form's own message loop, and Measure returns the texts of every modal window
                ' seen.
                Return Answering(Sub() Frm.ShowDialog(),
                                 Function(w)
                                     ' Other modal windows get None, which leaves them open for
                                     ' the inner Answering calls in Act to close.
                                     If w IsNot Frm Then Return DialogResult.None
                                     Dim Lv = Find(Of ListView)(Frm, "LV_Rutas")
                                     ' Act starts only once the status reads CONECTADO and the
                                     ' first row's sensor is ready.
                                     WaitFor(Function() CType(Member(Frm, "L_Vsp1Status"), ToolStripItem).Text = "CONECTADO" AndAlso
                                                        Member(Lv.Items(0), "SensorReady"), "conexión")
                                     ' Act's result becomes the form's DialogResult, which closes
                                     ' it.
                                     Return Act(Frm, Device)
                                 End Function)
            End Using
        Finally
            Device.Stop()
        End Try
    End Function

    <Fact>
    Public Sub MeasuringStoresReadingsSpectraAndWaveforms()
        Dim f = MakeRoute(3000, 1024)
        Dim Tips As String() = Nothing, Progress As String() = Nothing, Live As String() = Nothing
        Dim Texts = Measure("127.0.0.21", f,
            Function(Frm, Dev)
                Dim Lv = Find(Of ListView)(Frm, "LV_Rutas")
                ' Drops the first two subitems of row 0 and keeps the remaining seven, the live
                ' readings asserted below.
                Live = Lv.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(2).Select(Function(s) s.Text).ToArray()
                Tips = Lv.Items.Cast(Of ListViewItem).Select(Function(i) CStr(Member(i, "SensorToolTipText"))).ToArray()
                ' The button opens the progress window. Its answer waits until B_Aceptar is
                ' enabled, which marks the end of measuring, then reads column 8 of every analysis
                ' row and accepts.
                Answering(Sub() Find(Of Button)(Frm, "B_Medir").PerformClick(),
                          Function(p)
                              Dim Aceptar = Find(Of Button)(p, "B_Aceptar")
                              WaitFor(Function() Aceptar.Enabled, "fin de la medición")
                              Progress = Cells(CType(Member(p, "ListaDeAnalisis"), ListView), 8)
                              Return DialogResult.OK
                          End Function)
                Return Frm.DialogResult
            End Function)
        ' 1.41 is the RMS of a sine peaking at 2 g (2/√2), the same value the stored waveform and
        ' the spectrum peak give below.
        Assert.Equal({"1", "CH1", "Bomba", "P1", "1.41", "22.1", "2.00"}, Live)
        ' A ready row shows an empty tooltip, while disabled and missing channels each name their
        ' reason.
        Assert.Equal("", Tips(0))
        Assert.StartsWith("Canal deshabilitado.", Tips(1))
        Assert.StartsWith("Canal no disponible.", Tips(4))
        ' Point 3's full-size capture takes a step of its own, the last.
        Assert.Equal({"MEDIDO", "NO MEDIDO (Canal deshabilitado)", "MEDIDO", "NO MEDIDO (Canal no permitido)", "MEDIDO"}, Progress)

        ' The readings and captures are in the file.
        Assert.True(f.Puntos(0).MedicionRealizada)
        ' Compared to two decimal places, so any reading that rounds to 1.41 passes.
        Assert.Equal(1.414F, f.Puntos(0).MedicionAceleracion, 2)
        Assert.False(f.Puntos(1).MedicionRealizada)
        ' Index 0 is P1's waveform and index 1 its spectrum, as MakeRoute laid them out.
        Dim Fdo = f.Analisis(0), Esp = f.Analisis(1)
        Assert.True(Fdo.Anl.MedicionRealizada AndAlso Esp.Anl.MedicionRealizada)
        ' Index 2 is point 2's spectrum, left unmeasured because its channel is off.
        Assert.False(f.Analisis(2).Anl.MedicionRealizada)
        ' Converts the stored 24-bit words back into values using the analysis' KC.
        Dim Onda = Dsp.VcrWord24ToSingle(Fdo.Anl.KC, Fdo.Datos)
        ' 1024 is the WaveformSamples value MakeRoute was given.
        Assert.Equal(1024, Onda.Length)
        ' RMS is computed as the square root of the mean square, √2 for a sine peaking at 2.
        Assert.Equal(Math.Sqrt(2), Math.Sqrt(Onda.Average(Function(x) x * x)), 2)
        Dim Lineas = Dsp.VcrWord24ToSingle(Esp.Anl.KC, Esp.Datos)
        Dim Pico = Array.IndexOf(Lineas, Lineas.Max())
        ' The peak line's index times Fmax over 399, the spacing between 400 lines, must round to
        ' 100 Hz.
        Assert.Equal(100.0, Pico * Dsp.GetEspFmax(400, 3000.0F) / 399, 0)
        Assert.Equal(Math.Sqrt(2), Lineas.Max(), 1)
        ' The averaged spectrum is stored too, its averages capped to one capture; 100 Hz falls
        ' within its fifth line.
        Dim Promediado = f.Analisis(3)
        Assert.True(Promediado.Anl.MedicionRealizada)
        Lineas = Dsp.VcrWord24ToSingle(Promediado.Anl.KC, Promediado.Datos)
        ' At 10000 Hz over 400 lines each line is about 25 Hz apart, so 100 Hz lands on index 4
        ' (100 / 25.06 ≈ 3.99).
        Assert.Equal(4, Array.IndexOf(Lineas, Lineas.Max()))
        ' √0.5 ≈ 0.707 is the RMS of a 1 g sine.
        Assert.Equal(Math.Sqrt(0.5), Lineas.Max(), 1)
        ' The silent channel's spectrum is stored as zeros.
        Dim Silencio = f.Analisis(4)
        Assert.True(Silencio.Anl.MedicionRealizada)
        ' Every value, not just the peak, must be exactly zero.
        Assert.All(Dsp.VcrWord24ToSingle(Silencio.Anl.KC, Silencio.Datos), Sub(x) Assert.Equal(0.0F, x))
    End Sub

    <Fact>
    Public Sub CancellingStopsTheAnalyserAndKeepsTheFile()
        Dim f = MakeRoute(93, 4096)
        Dim Progress As String() = Nothing
        Dim Texts = Measure("127.0.0.22", f,
            Function(Frm, Dev)
                Answering(Sub() Find(Of Button)(Frm, "B_Medir").PerformClick(),
                          Function(p)
                              ' The progress window is cancelled once its first row reads
                              ' MIDIENDO, and any other window the cancel brings up is answered
                              ' Yes.
                              If Not TypeOf p Is FormVspProgress Then Return DialogResult.Yes
                              Dim Lista = CType(Member(p, "ListaDeAnalisis"), ListView)
                              WaitFor(Function() Cells(Lista, 8)(0).StartsWith("MIDIENDO"), "midiendo")
                              Return DialogResult.Cancel
                          End Function)
                ' Cancel closes the measuring form without accepting.
                Return DialogResult.Cancel
            End Function)
        ' Nothing reaches the file: no point or analysis is marked measured, and no analysis holds
        ' samples.
        Assert.False(f.Puntos.Any(Function(p) p.MedicionRealizada))
        Assert.False(f.Analisis.Any(Function(a) a.Anl.MedicionRealizada OrElse a.Datos IsNot Nothing))
    End Sub

    <Fact>
    Public Sub ALostAnalyserLeavesItsRowsNotReady()
        Dim Tips As String() = Nothing, Readings As String() = Nothing
        Measure("127.0.0.24", MakeRoute(3000, 1024),
            Function(Frm, Dev)
                Dim Lv = Find(Of ListView)(Frm, "LV_Rutas")
                Dev.Stop()
                WaitFor(Function() Not Member(Lv.Items(0), "SensorReady"), "sensor no listo")
                Tips = Lv.Items.Cast(Of ListViewItem).Select(Function(i) CStr(Member(i, "SensorToolTipText"))).ToArray()
                ' Rows have nine subitems (seven are left after Skip(2) in the measuring test), so
                ' Skip(6) keeps the last three, the readings that showed 1.41, 22.1 and 2.00
                ' there.
                Readings = Lv.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(6).Select(Function(s) s.Text).ToArray()
                Return DialogResult.Cancel
            End Function)
        ' Every row shows the disconnected message, including rows whose channel was usable
        ' before.
        Assert.All(Tips, Sub(t) Assert.Equal("Melrerix desconectado.", t))
        Assert.Equal({"----", "----", "----"}, Readings)
    End Sub

    <Fact>
    Public Sub PrintsTheConnectionList()
        ' Dark counts the sampled pixels whose brightness is under 0.5.
        Dim Dark = 0, Pages = 0
        Measure("127.0.0.23", MakeRoute(3000, 1024),
            Function(Frm, Dev)
                ' The program's PrintPage handler draws into a preview instead of the printer.
                Dim Doc As New PrintDocument With {.PrintController = New PreviewPrintController}
                ' The form's PrintDocument property is non-public, so it is set through
                ' reflection.
                GetType(FormVspMedir).GetProperty("PrintDocument", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Frm, Doc)
                Doc.Print()
                Dim Info = CType(Doc.PrintController, PreviewPrintController).GetPreviewPageInfo()
                Pages = Info.Length
                ' The preview page image is copied into a Bitmap so that GetPixel can read it.
                Dim Page = New Bitmap(Info(0).Image)
                ' Every third pixel in both directions, about one in nine, is sampled.
                For y = 0 To Page.Height - 1 Step 3
                    For x = 0 To Page.Width - 1 Step 3
                        If Page.GetPixel(x, y).GetBrightness() < 0.5 Then Dark += 1
                    Next
                Next
                Return DialogResult.Cancel
            End Function)
        Assert.Equal(1, Pages)
        ' The single page must yield between 100 and 20000 dark samples.
        Assert.InRange(Dark, 100, 20000)
    End Sub

End Class
