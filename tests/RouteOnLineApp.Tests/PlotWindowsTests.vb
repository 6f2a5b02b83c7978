Imports Dalnolix.Route.OnLine.Diagramas
Imports Xunit

Public Class PlotWindowsTests

    ''' <summary>
    ''' Clicks a toolbar or menu item held in one of the form's fields or properties, found by name.
    ''' </summary>
    Private Shared Sub Click(ByVal Frm As Form, ByVal Name As String)
        CType(Member(Frm, Name), ToolStripItem).PerformClick()
    End Sub

    ''' <summary>Opens a scale dialog from the context menu and accepts it with the given box values.</summary>
    Private Shared Function Scale(ByVal Frm As Form, ByVal Item As String, ParamArray Values() As KeyValuePair(Of String, Decimal)) As List(Of String)
        ' Each pair sets the named EscalaBox before B_Aceptar is pressed. The dialog's own result
        ' is handed back, so Answering keeps what the button decided, and the window texts seen
        ' are returned.
        Return Answering(Sub() Click(Frm, Item),
                         Function(Dlg)
                             For Each V In Values
                                 Find(Of EscalaBox)(Dlg, V.Key).Value = V.Value
                             Next
                             Find(Of Button)(Dlg, "B_Aceptar").PerformClick()
                             Return Dlg.DialogResult
                         End Function)
    End Function

    ''' <summary>
    ''' Pairs a box name with the value Scale types into it.
    ''' </summary>
    Private Shared Function Box(ByVal Name As String, ByVal Value As Decimal) As KeyValuePair(Of String, Decimal)
        Return New KeyValuePair(Of String, Decimal)(Name, Value)
    End Function

    <Fact>
    Public Sub SpectrumWindowCursorsUnitsScalesAndDialogs()
        ' A 400-line spectrum whose only non-zero line is index 100, at 3 g.
        Dim l(399) As Single
        l(100) = 3.0F
        Using Frm As New FormEsp(New FormEsp.AEspectro With {.Lineas = l, .Fmax = 1000.0F, .KWindow = 1.5F, .Variable = "Aceleración", .Unidad = "g", .Nombre = "P1", .Path = "Ruta"})
            Frm.Show()
            Dim D = Find(Of DEspectro)(Frm, "DEsp")
            Assert.Equal("Espectro - Ruta", Frm.Text)
            ' The window opens with frequency in Cpm, and the toolbar button switches it to Hz.
            Assert.Equal(DEspectro.UndFrec.Cpm, D.UnidadF)
            Click(Frm, "TSB_EscalaFrec")
            Assert.Equal(DEspectro.UndFrec.Hz, D.UnidadF)

            Click(Frm, "TSB_Cursor")
            Assert.True(D.CursorVisible)
            Assert.True(CType(Member(Frm, "TSB_Cursor"), ToolStripButton).Checked)
            Assert.InRange(D.CursorFrec, 249.0F, 252.0F)
            Click(Frm, "TSB_AjustarRpm")
            ' Adjusting RPM takes the cursor frequency in Hz times 60.
            Assert.Equal(D.CursorFrec * 60, D.Rpm)

            Click(Frm, "TSB_AutoEscalar")
            Assert.Equal(5.0F, D.EjeYMax)
            Click(Frm, "TSB_ZoomMas")
            Assert.Equal(2.0F, D.EjeYMax)
            ' Only the dialog's title, Escala, is seen, so no error message opened.
            Assert.Equal({"Escala"}, Scale(Frm, "TSMI_EscY_Cambiar", Box("NB_Escala", 20D)))
            Assert.Equal(20.0F, D.EjeYMax)

            ' In log amplitude the Y dialog shows max and min boxes instead of NB_Escala, and it
            ' sets EjeYLogMax and EjeYLogMin.
            Click(Frm, "TSB_EscalaAmp")
            Assert.Equal(DEspectro.EscAmp.Logaritmica, D.EscalaAmp)
            Scale(Frm, "TSMI_EscY_Cambiar", Box("NB_EscMax", 100D), Box("NB_EscMin", 0.01D))
            Assert.Equal({100D, 0.01D}, {D.EjeYLogMax, D.EjeYLogMin})

            ' Equal limits are refused with a message; the dialog stays open until they differ.
            Dim Texts = Answering(Sub() Click(Frm, "TSMI_EscFrec_Cambiar"),
                                  Function(Dlg)
                                      ' The error message box gets OK; only the scale dialog is
                                      ' filled in.
                                      If Not TypeOf Dlg Is FormEscalaMaxMin Then Return DialogResult.OK
                                      Find(Of EscalaBox)(Dlg, "NB_EscMax").Value = 200D
                                      Find(Of EscalaBox)(Dlg, "NB_EscMin").Value = 200D
                                      ' With equal limits this accept raises the message box,
                                      ' which is answered in turn from the dialog's own loop.
                                      Find(Of Button)(Dlg, "B_Aceptar").PerformClick()
                                      ' Lowering the minimum to 100 leaves limits of 100 to 200,
                                      ' which the second accept takes.
                                      Find(Of EscalaBox)(Dlg, "NB_EscMin").Value = 100D
                                      Find(Of Button)(Dlg, "B_Aceptar").PerformClick()
                                      Return Dlg.DialogResult
                                  End Function)
            Assert.Equal({"Escala", "El valor máximo de la escala debe ser mayor al valor mínimo."}, Texts)
            Assert.Equal({100.0F, 200.0F}, {D.FrecInf, D.FrecSup})

            Click(Frm, "TSB_Selector")
            Assert.True(D.SelectorVisible)
            Click(Frm, "TSB_ZoomSelector")
            ' After zooming to the selector, the selector is no longer shown.
            Assert.False(D.SelectorVisible)
        End Using
    End Sub

    <Fact>
    Public Sub WaveformWindowCursorsZoomAndScaleDialogs()
        Dim s(999) As Single
        For i = 0 To 999
            ' A 50 Hz sine of amplitude 2 sampled at 1000 Hz gives 1000 samples over one second,
            ' 50 cycles.
            s(i) = CSng(2 * Math.Sin(2 * Math.PI * 50 * i / 1000.0))
        Next
        Using Frm As New FormFdo(New FormFdo.AFormaDeOnda With {.Muestras = s, .Fs = 1000.0F, .Variable = "Aceleración", .Unidad = "g", .Nombre = "P1", .Path = "Ruta"})
            Frm.Show()
            Dim D = Find(Of DFormaDeOnda)(Frm, "DFdo")
            ' Intervalo is 999 sample steps of 1 ms, the time of the last sample, 0.999 s.
            Assert.Equal(0.999F, D.Intervalo, 3)
            For Each Cursor In {"TSB_CursorPrincipal", "TSB_CursorSecundario", "TSB_CursorPeriodico"}
                Click(Frm, Cursor)
                Assert.True(CType(Member(Frm, Cursor), ToolStripButton).Checked, Cursor)
            Next
            Assert.True(D.CursorPpalVisible AndAlso D.CursorSecdVisible AndAlso D.CursorPerdVisible)

            Click(Frm, "TSB_AutoEscalar")
            Dim Fitted = D.EjeYMax
            ' With a peak of 2, the fitted maximum must lie between 2 and 5.
            Assert.InRange(Fitted, 2.0F, 5.0F)
            Click(Frm, "TSB_ZoomMas")
            Assert.True(D.EjeYMax < Fitted)
            Assert.Equal({"Escala"}, Scale(Frm, "TSMI_EscY_Cambiar", Box("NB_Escala", 10D)))
            Assert.Equal(10.0F, D.EjeYMax)
            ' The time axis reads in ms, and so does its dialog.
            Assert.Equal("ms", D.UnidadX)
            Scale(Frm, "TSMI_EscX_Cambiar", Box("NB_EscMax", 500D), Box("NB_EscMin", 100D))
            ' The boxes, in ms, hold 500 and 100, which become 0.5 and 0.1 s on the axis itself.
            Assert.Equal({0.1F, 0.5F}, {D.EjeXMin, D.EjeXMax})
        End Using
    End Sub

End Class
