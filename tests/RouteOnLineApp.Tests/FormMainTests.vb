Imports System.IO
Imports Dalnolix.VCR
Imports Dalnolix.VCR.Entities
Imports Dalnolix.VCR.Service
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FormMainTests
    Implements IDisposable

    ''' <summary>
    ''' Each test runs on its own instance, so each gets a fresh temporary folder named by a new
    ''' GUID and a newly shown main form. Dispose removes both, deleting the folder with everything
    ''' the test wrote.
    ''' </summary>
    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "rol-" & Guid.NewGuid().ToString("N"))).FullName
    Private ReadOnly Main As New FormMain

    Public Sub New()
        Main.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
        Directory.Delete(Dir, True)
    End Sub

    ''' <summary>MakeFile with a current point (not listed) and a measured waveform on point 0.</summary>
    Private Shared Function MakeFile() As VcrFile
        Dim f = RouteFiles.MakeFile()
        ' The current-sensor point belongs to machine 0 and has Analisis set to 3. The opening
        ' test shows that it is left out of the route list.
        f.Puntos.Add(New Punto With {.Nombre = "Corriente", .Sensor = Punto.ESensor.Corriente, .Maquina = 0, .Analisis = 3})
        Dim Fdo = f.Analisis(1)
        ' Setting Fecha also marks this analysis as measured. Its time becomes the newest
        ' measurement, which Save As stamps into the proposed file name.
        Fdo.Anl.Fecha = New Date(2024, 5, 6, 7, 8, 9)
        Fdo.Anl.KC = 1.0F
        Return f
    End Function

    Private Function Save(ByVal f As VcrFile, ByVal Name As String) As String
        Dim FileName = Path.Combine(Dir, Name)
        ' The Using block closes the file before the path is returned, so the form can reopen it
        ' at once.
        Using bw As New BinaryWriter(File.Create(FileName))
            Assert.True(VcrService.Write(bw, f))
        End Using
        Return FileName
    End Function

    Private Function Open(ByVal FileName As String, Optional ByVal Answer As Func(Of Form, DialogResult) = Nothing) As List(Of String)
        ' Opening runs the form's private RutasAbrir. Answering returns the texts of the dialogs
        ' it answered, with OK by default, so an empty list means the file opened without any
        ' message.
        Return Answering(Sub() Run(Main, "RutasAbrir", FileName), If(Answer, Function(f) DialogResult.OK))
    End Function

    Private ReadOnly Property Lista As ListView
        Get
            Return Find(Of ListView)(Main, "LV_Rutas")
        End Get
    End Property

    <Fact>
    Public Sub OpeningVcdAndVcrFilesListsTheAccelerometerPoints()
        Assert.Empty(Open(Save(MakeFile(), "ruta.vcd")))
        ' Only two rows appear even though MakeFile added a current point.
        Assert.Equal(2, Lista.Items.Count)
        Assert.Equal({"", "Bomba 1", "LA", "1.50", "2.5", "----"}, Lista.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))
        Assert.True(Lista.Items(0).Checked)
        Assert.Equal("----", Lista.Items(1).SubItems(3).Text)
        Assert.Equal("Ruta Norte", CType(Member(Main, "TB_Ruta"), ToolStripItem).Text)

        Dim Vcr = Path.Combine(Dir, "ruta.vcr")
        ' The same route is written as raw VCR bytes by RouteFiles.VcrBytes, and the form records
        ' the opened file's type as VCR.
        File.WriteAllBytes(Vcr, RouteFiles.VcrBytes(MakeFile()))
        Assert.Empty(Open(Vcr))
        Assert.Equal(2, Lista.Items.Count)
        Assert.Equal(VcrFile.ETipoDeArchivo.VCR, CType(Member(Main, "m_VcdFile"), VcrFile).TipoDeArchivo)
    End Sub

    <Fact>
    Public Sub EachOpenErrorGivesItsMessage()
        Assert.Equal({"No se encuentra el archivo nada.vcd."}, Open(Path.Combine(Dir, "nada.vcd")))

        Dim Good = File.ReadAllBytes(Save(MakeFile(), "buena.vcd"))
        Dim Bad = CType(Good.Clone(), Byte())
        ' Replacing the first byte fails the format check. Cutting the last 20 bytes leaves a file
        ' that starts correctly but is too short to read. Each case has its own message.
        Bad(0) = AscW("X"c)
        File.WriteAllBytes(Path.Combine(Dir, "tipo.vcd"), Bad)
        Assert.Equal({"El formato del archivo tipo.vcd es inválido."}, Open(Path.Combine(Dir, "tipo.vcd")))

        File.WriteAllBytes(Path.Combine(Dir, "corta.vcd"), Good.Take(Good.Length - 20).ToArray())
        Assert.Equal({"No se pudo leer el archivo corta.vcd."}, Open(Path.Combine(Dir, "corta.vcd")))

        ' A VcrFile without routes is written successfully, but the form refuses it and leaves the
        ' list empty.
        Assert.Equal({"El archivo vacia.vcd no contiene rutas."}, Open(Save(New VcrFile, "vacia.vcd")))
        Assert.Equal(0, Lista.Items.Count)
    End Sub

    <Fact>
    Public Sub SeveralRoutesAskWhichOne()
        Dim f = MakeFile()
        ' The second route starts at machine index 1, and its machine's single point M1 has
        ' Analisis set to -1.
        f.Rutas.Add(New Ruta With {.Nombre = "Ruta Sur", .Maquinas = 1})
        f.Maquinas.Add(New Maquina With {.Nombre = "Motor", .Ruta = 1, .Punto = 3})
        f.Puntos.Add(New Punto With {.Nombre = "M1", .Maquina = 1, .Analisis = -1})
        ' The answer picks the second route in CB_Rutas and accepts. Only that dialog's title is
        ' collected, and afterwards the list shows just that route's point.
        Dim Titles = Open(Save(f, "dos.vcd"), Function(frm)
                                                  Find(Of ComboBox)(frm, "CB_Rutas").SelectedIndex = 1
                                                  Find(Of Button)(frm, "B_Aceptar").PerformClick()
                                                  Return DialogResult.OK
                                              End Function)
        Assert.Equal({"Seleccionar Ruta"}, Titles)
        Assert.Equal("Ruta Sur", CType(Member(Main, "TB_Ruta"), ToolStripItem).Text)
        Assert.Equal("M1", Lista.Items.Cast(Of ListViewItem).Single().SubItems(2).Text)
    End Sub

    <Fact>
    Public Sub SaveAsStampsTheNewestMeasurementAndAVcrIsAlwaysSavedAs()
        ' The name already ends in a stamp. Save As replaces it with the newest measurement's
        ' hours, minutes and seconds, then its day, month and two-digit year, and gives it an
        ' upper-case extension.
        Open(Save(MakeFile(), "ruta 010101@010101.vcd"))
        Dim Proposed As String = Nothing
        ' Cancelling keeps the test from saving; the proposed name is read from SFD_FileSave while
        ' the dialog is up.
        Dim Dialog = Function(frm As Form)
                         Proposed = CType(Member(Main, "SFD_FileSave"), SaveFileDialog).FileName
                         Return DialogResult.Cancel
                     End Function
        Assert.Single(Answering(Sub() CType(Member(Main, "MI_Rts_GuardarComo"), ToolStripItem).PerformClick(), Dialog))
        Assert.Equal("ruta 070809@060524.VCD", Proposed)

        ' A VCR file's Save goes through Save As; saving under the new name writes a VCD.
        Dim Vcr = Path.Combine(Dir, "ruta.vcr")
        File.WriteAllBytes(Vcr, RouteFiles.VcrBytes(MakeFile()))
        Open(Vcr)
        Proposed = Nothing
        Assert.Single(Answering(Sub() CType(Member(Main, "TBB_Guardar"), ToolStripItem).PerformClick(), Dialog))
        Assert.Equal("ruta 070809@060524.VCD", Proposed)

        Dim Copia = Path.Combine(Dir, Proposed)
        ' Saving through RutasGuardar under the proposed .VCD name writes a VCD, as reopening it
        ' shows.
        Run(Main, "RutasGuardar", Copia)
        Assert.Empty(Open(Copia))
        Assert.Equal(VcrFile.ETipoDeArchivo.VCD, CType(Member(Main, "m_VcdFile"), VcrFile).TipoDeArchivo)
        Assert.Equal(2, Lista.Items.Count)
    End Sub

    <Fact>
    Public Sub ClosingAChangedRouteAsksToSave()
        Dim FileName = Save(MakeFile(), "ruta.vcd")
        ' Bytes past the route, which the save must not leave behind.
        Dim Length = New FileInfo(FileName).Length
        ' The appended text makes the file longer. After a save, its length must return to the
        ' original.
        File.AppendAllText(FileName, "resto")
        Dim Cerrar = Sub() CType(Member(Main, "MI_Rts_Cerrar"), ToolStripItem).PerformClick()
        Dim Changed = GetType(FormMain).GetField("m_VcdChanged", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Open(FileName)
        ' m_VcdChanged is private and set by reflection to mark the route as edited, so closing
        ' asks the question.
        Changed.SetValue(Main, True)
        Dim Question = "¿Desea guardar los cambios del archivo ruta.vcd?"

        ' Cancel leaves the route open with both rows.
        Assert.Equal({Question}, Answering(Cerrar, Function(m) DialogResult.Cancel))
        Assert.Equal(2, Lista.Items.Count)

        ' Yes saves the VCD under its own name before closing.
        CType(Member(Main, "m_VcdFile"), VcrFile).Puntos(1).Nombre = "Nuevo"
        Assert.Equal({Question}, Answering(Cerrar, Function(m) DialogResult.Yes))
        Assert.Equal(0, Lista.Items.Count)
        Assert.Equal(Length, New FileInfo(FileName).Length)
        Open(FileName)
        Assert.Equal("Nuevo", Lista.Items(1).SubItems(2).Text)

        Changed.SetValue(Main, True)
        ' Closing the main form and answering No discards the change, and the form ends up hidden.
        Assert.Equal({Question}, Answering(Sub() Main.Close(), Function(m) DialogResult.No))
        Assert.False(Main.Visible)
    End Sub

    <Fact>
    Public Sub APointShowsItsStoredSpectrumAndWaveform()
        Open(Save(MakeFile(), "ruta.vcd"))
        Lista.Items(0).Selected = True
        Dim Esp As Diagramas.DEspectro = Nothing, Fdo As Diagramas.DFormaDeOnda = Nothing
        Dim Rows As String()() = Nothing
        ' The double-click handler is run directly. For FormPunto, the answer reads its analysis
        ' rows, opens each one with B_Ver and picks up both plots before cancelling. Only the
        ' FormPunto title is collected.
        Dim Texts = Answering(Sub() Run(Main, "LV_Rutas_DoubleClick", Nothing, EventArgs.Empty),
                              Function(frm)
                                  If TypeOf frm Is FormPunto Then
                                      Dim Lv = Find(Of ListView)(frm, "LV_Analisis")
                                      Rows = Lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()).ToArray()
                                      For i = 0 To 1
                                          Lv.Items(i).Selected = True
                                          Find(Of Button)(frm, "B_Ver").PerformClick()
                                      Next
                                      Esp = Find(Of Diagramas.DEspectro)(Application.OpenForms.OfType(Of FormEsp).Single(), "DEsp")
                                      Fdo = Find(Of Diagramas.DFormaDeOnda)(Application.OpenForms.OfType(Of FormFdo).Single(), "DFdo")
                                      Return DialogResult.Cancel
                                  End If
                                  Return DialogResult.OK
                              End Function)
        Assert.Equal({"Punto"}, Texts)
        ' Each row shows the type, variable, size with its unit (lines for a spectrum, samples for
        ' a waveform), frequency and date.
        Assert.Equal({"Espectro", "Velocidad", "3 líneas", "1200 Hz", "06/05/2024 07:08:09"}, Rows(0))
        Assert.Equal({"Forma de onda", "Aceleración", "2 muestras", "6000 Hz", "06/05/2024 07:08:09"}, Rows(1))
        ' Spectrum: words 0x010203, 0x040000 and 0x000009 at KC 0.5, Fmax of 3 lines at 3000 Hz.
        Assert.Equal({66051 * 0.5F, 262144 * 0.5F, 9 * 0.5F}, Esp.Lineas)
        ' Fmax is checked against Dsp.GetEspFmax for 3 lines at 3000 Hz rather than a fixed
        ' number.
        Assert.Equal(Dsp.GetEspFmax(3, 3000.0F), Esp.Fmax)
        Assert.Equal(6000.0F, Fdo.Fs)
        ' Each waveform sample is its 24-bit word times KC, which MakeFile sets to 1. Words of 7 ×
        ' 65536 and 8 × 65536 therefore come through unchanged.
        Assert.Equal({7 * 65536.0F, 8 * 65536.0F}, Fdo.Muestras)
        ' The list is copied with ToList first, because closing a form changes
        ' Application.OpenForms during the loop. The plots are closed so they do not stay open
        ' into the next test.
        For Each Plot In Application.OpenForms.Cast(Of Form).Where(Function(w) TypeOf w Is FormEsp OrElse TypeOf w Is FormFdo).ToList()
            Plot.Close()
        Next
    End Sub

    <Fact>
    Public Sub AnUnmeasuredAnalysisSaysSo()
        Dim f = MakeFile()
        ' FormPunto is built directly with point 1 and only analysis 2. For that analysis B_Ver
        ' shows a message instead of a plot.
        Dim Frm As New FormPunto(f.Rutas(0), f.Maquinas(0), f.Puntos(1), {f.Analisis(2)}.ToList())
        Frm.Show()
        Find(Of ListView)(Frm, "LV_Analisis").Items(0).Selected = True
        Assert.Equal({"El análisis no fue medido"}, Answering(Sub() Find(Of Button)(Frm, "B_Ver").PerformClick(), Function(m) DialogResult.OK))
        Frm.Dispose()
    End Sub

End Class
