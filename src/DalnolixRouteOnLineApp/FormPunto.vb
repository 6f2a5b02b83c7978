Imports Dalnolix.VCR.Entities

''' <summary>
''' Shows a point with its route and machine, and lists its analyses. A measured spectrum opens
''' in FormEsp and a measured waveform in FormFdo.
''' </summary>
Public Class FormPunto

#Region " Campos Privados "
    ''' <summary>
    ''' m_Ruta, m_Maquina and m_Punto are read again only in MostrarAnalisis, to build the window
    ''' path and the plot name. Each analysis itself is reached through its list item's Tag.
    ''' </summary>
    Private m_Ruta As Ruta
    Private m_Maquina As Maquina
    Private m_Punto As Punto
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Each entry of Man becomes one row in list order, with these columns: type, variable, count
    ''' with its unit, rate in Hz, and measurement date or "No medido". An empty list leaves the
    ''' view empty.
    ''' </summary>
    Public Sub New(ByVal Rta As Ruta, ByVal Maq As Maquina, ByVal Pnt As Punto, ByVal Man As List(Of AnalisisData))

        InitializeComponent()

        m_Ruta = Rta
        m_Maquina = Maq
        m_Punto = Pnt

        TB_Ruta.Text = Rta.Nombre
        TB_Maquina.Text = Maq.Nombre
        TB_Punto.Text = Pnt.Nombre

        For Each AnlData As AnalisisData In Man
            Dim Item As New ListViewItem()
            With AnlData.Anl
                ' Any type other than Espectro is listed as a waveform. For a spectrum, Cantidad
                ' is shown as lines and Frecuencia is shown as it stands.
                If .Tipo = Analisis.ETipoDeAnalisis.Espectro Then
                    Item.Text = "Espectro"
                    Item.SubItems.Add(VariableToString(.Variable))
                    Item.SubItems.Add(.Cantidad.ToString() & " líneas")
                    Item.SubItems.Add(.Frecuencia.ToString() & " Hz")
                Else
                    Item.Text = "Forma de onda"
                    Item.SubItems.Add(VariableToString(.Variable))
                    Item.SubItems.Add(.Cantidad.ToString() & " muestras")
                    ' The waveform rate goes through AnlFdoGetFs, the same mapping MostrarAnalisis
                    ' hands to FormFdo, so the list and the plot show the same rate.
                    Item.SubItems.Add(FormVspMedir.AnlFdoGetFs(.Frecuencia).ToString() & " Hz")
                End If
                If .MedicionRealizada Then
                    ' Day, month, year and a 24-hour time.
                    Item.SubItems.Add(.Fecha.ToString("dd/MM/yyyy HH:mm:ss"))
                Else
                    Item.SubItems.Add("No medido")
                End If
            End With
            ' The Tag keeps the whole AnalisisData, raw Datos included, so the selection handler
            ' can open the plot without another lookup.
            Item.Tag = AnlData
            LV_Analisis.Items.Add(Item)
        Next

    End Sub
#End Region

#Region " Private "
    ''' <summary>
    ''' A variable not listed here shows as "----" rather than failing.
    ''' </summary>
    Private Shared Function VariableToString(ByVal Value As Analisis.EVariable) As String
        Select Case Value
            Case Analisis.EVariable.Aceleracion : Return "Aceleración"
            Case Analisis.EVariable.Velocidad : Return "Velocidad"
            Case Analisis.EVariable.Desplazamiento : Return "Desplazamiento"
            Case Analisis.EVariable.Envolvente : Return "Envolvente"
            Case Else : Return "----"
        End Select
    End Function

    ''' <summary>
    ''' Paired with VariableToString case by case, and an unlisted variable gives an empty unit.
    ''' </summary>
    Private Shared Function UnidadToString(ByVal Value As Analisis.EVariable) As String
        Select Case Value
            Case Analisis.EVariable.Aceleracion : Return "g"
            Case Analisis.EVariable.Velocidad : Return "mm/s"
            Case Analisis.EVariable.Desplazamiento : Return "µm"
            Case Analisis.EVariable.Envolvente : Return "gE"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Opens the analysis' plot window. The rate comes from the same frequency mapping that
    ''' FormVspMedir measures with.
    ''' </summary>
    Private Sub MostrarAnalisis(ByVal AnlData As AnalisisData)
        ' Both checks are needed. An analysis marked as measured but with Datos set to Nothing
        ' would otherwise reach the conversion below.
        If Not AnlData.Anl.MedicionRealizada OrElse AnlData.Datos Is Nothing Then
            MsgBox("El análisis no fue medido", MsgBoxStyle.Exclamation, AppService.Name)
            Return
        End If

        ' The raw data is converted with the analysis' KC. The same Single array then serves as
        ' spectrum lines or as waveform samples.
        Dim Valores() As Single = Dsp.VcrWord24ToSingle(AnlData.Anl.KC, AnlData.Datos)
        ' For example, route "R1", machine "M2" and point "P3" give "R1 / M2 / P3".
        Dim Path As String = m_Ruta.Nombre & " / " & m_Maquina.Nombre & " / " & m_Punto.Nombre

        If AnlData.Anl.Tipo = Analisis.ETipoDeAnalisis.Espectro Then
            ' A spectrum takes its rate from AnlEspGetFs, while the list column and waveforms use
            ' AnlFdoGetFs.
            Dim Fs As Single = FormVspMedir.AnlEspGetFs(AnlData.Anl.Frecuencia)
            Dim Fmax As Single, Fw As Single
            ' Fw is the window factor GetEspectro computes for these lines with a Hanning window.
            Dsp.GetEspectro(New Double(Dsp.GetCantMuestras(AnlData.Anl.Cantidad) - 1) {}, AnlData.Anl.Cantidad, Fs, Fmax, Fw, Dsp.EVentana.Hanning)
            ' The Fmax shown on the plot is computed by GetEspFmax from the line count and Fs.
            Dim Esp As New FormEsp.AEspectro With {.Lineas = Valores, .Fmax = Dsp.GetEspFmax(AnlData.Anl.Cantidad, Fs), .KWindow = Fw,
                                                  .Variable = VariableToString(AnlData.Anl.Variable), .Unidad = UnidadToString(AnlData.Anl.Variable),
                                                  .Nombre = m_Punto.Nombre, .Path = Path}
            Dim Frm As New FormEsp(Esp)
            ' Show(Me) opens the plot modeless and owned by this form, so several plots can be
            ' open at once.
            Frm.Show(Me)
        Else
            Dim Fdo As New FormFdo.AFormaDeOnda With {.Muestras = Valores, .Fs = FormVspMedir.AnlFdoGetFs(AnlData.Anl.Frecuencia),
                                                     .Variable = VariableToString(AnlData.Anl.Variable), .Unidad = UnidadToString(AnlData.Anl.Variable),
                                                     .Nombre = m_Punto.Nombre, .Path = Path}
            Dim Frm As New FormFdo(Fdo)
            Frm.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' The double-click and the B_Ver button share this path, and only the first selected item is
    ''' opened.
    ''' </summary>
    Private Sub LV_Analisis_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_Analisis.DoubleClick, B_Ver.Click
        If LV_Analisis.SelectedItems.Count > 0 Then
            MostrarAnalisis(CType(LV_Analisis.SelectedItems(0).Tag, AnalisisData))
        End If
    End Sub

    Private Sub LV_Analisis_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_Analisis.SelectedIndexChanged
        ' B_Ver stays disabled while nothing is selected.
        B_Ver.Enabled = LV_Analisis.SelectedItems.Count > 0
    End Sub
#End Region

End Class
