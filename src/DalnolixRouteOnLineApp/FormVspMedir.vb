' Lists a route's accelerometer points, assigns each one a channel on one of up to two instruments
' reached by IP, shows the instruments' live readings and runs the captures configured for the
' route. RutasLoadItems walks the route's machines, points and analyses. It turns each valid
' analysis into a capture configuration (FdoConfig) and merges these per point into AnalisisDePaso
' objects. SetPlanDeAnalisis then packs those objects into sequential steps for each instrument
' within a fixed sample budget. Service events are marshalled onto the UI thread with Invoke and
' update the PuntoItem rows. B_Medir_Click snapshots the readings and opens a progress dialog
' whose Load starts both instruments' step chains; on OK the captured data and readings are
' written back into the route's entities.
Imports Dalnolix.VCR.Entities
Imports Dalnolix.VCR
Imports Dalnolix.Melrerix.Entities
Imports Dalnolix.Melrerix.Service

Partial Public Class FormVspMedir

#Region " PLAN DE ANÁLISIS "

    ''' <summary>
    ''' Ordered steps for one instrument, filled once by SetPlanDeAnalisis. VspNMedirPaso runs the
    ''' steps one after another, so the plan's duration is the sum of its steps.
    ''' </summary>
    Private Class PlanDeAnalisis
        Private _ListaDePasos As New List(Of PasoDeAnalisis)

        Public ReadOnly Property ListaDePasos() As List(Of PasoDeAnalisis)
            Get
                Return _ListaDePasos
            End Get
        End Property

        ''' <summary>
        ''' The result is in milliseconds, because callers divide by 1000 and add "s". It is
        ''' recomputed on every call, so it follows the current Medir flags. For example, steps of
        ''' 2800 and 1500 give 4300, shown as "4.3s".
        ''' </summary>
        Public Function Duracion() As Single
            Duracion = 0.0F
            For Each Paso As PasoDeAnalisis In ListaDePasos
                Duracion += Paso.Duracion
            Next
        End Function
    End Class

    ''' <summary>
    ''' One capture run: the FdoConfig of every checked analysis in the step is handed to the
    ''' instrument together as a single PFdoCfg list.
    ''' </summary>
    Private Class PasoDeAnalisis
        Private _ListaDeAnalisisDePaso As New List(Of AnalisisDePaso)

        Public ReadOnly Property ListaDeAnalisisDePaso() As List(Of AnalisisDePaso)
            Get
                Return _ListaDeAnalisisDePaso
            End Get
        End Property

        ''' <summary>
        ''' Takes the longest measurement time but adds up the transmission times, so captures count
        ''' as overlapping while transfers count one after another. For example, measurements of
        ''' 2000 and 1000 with transfers of 300 and 500 give 2000 + 800 = 2800. Unchecked analyses
        ''' are skipped, and a step with none checked gives 0.
        ''' </summary>
        Public Function Duracion() As Single
            Duracion = 0.0F
            Dim TiempoDeMedicion As Single = 0.0F
            Dim TiempoDeTransmision As Single = 0.0F
            For Each Anl As AnalisisDePaso In ListaDeAnalisisDePaso
                If Anl.Medir Then
                    TiempoDeMedicion = Math.Max(TiempoDeMedicion, Anl.Pfo.DuracionDeMedicion)
                    TiempoDeTransmision += Anl.Pfo.DuracionDeTransmision
                End If
            Next
            Duracion = TiempoDeMedicion + TiempoDeTransmision
        End Function

        ''' <summary>
        ''' Adds up the sample counts of every analysis in the step, whether or not it is checked.
        ''' </summary>
        Public Function Size() As Integer
            Size = 0
            For Each Anl As AnalisisDePaso In ListaDeAnalisisDePaso
                Size += Anl.Pfo.CantidadDeMuestras
            Next
        End Function

        ''' <summary>
        ''' Remaining sample budget out of 40 * 1024 = 40960. Unchecked analyses still use budget.
        ''' For example, analyses of 16384 and 8192 leave 16384. Once the step holds four analyses
        ''' the result is 0, whatever the sizes, which stops SetPlanDeAnalisis from adding more.
        ''' </summary>
        Public Function CantidadDeMuestrasDisponibles() As Integer
            If ListaDeAnalisisDePaso.Count >= 4 Then
                CantidadDeMuestrasDisponibles = 0 'MAXIMO 4 ANALISIS POR MELRERIX
            Else
                Dim Cant As Integer = 40 * 1024
                For Each Anl As AnalisisDePaso In ListaDeAnalisisDePaso
                    Cant -= Anl.Pfo.CantidadDeMuestras
                Next
                CantidadDeMuestrasDisponibles = Cant
            End If
        End Function
    End Class

    ''' <summary>
    ''' The analyses of one point that share a sampling rate and a variable, all read from one
    ''' capture described by Pfo. Ruta, Maquina and Punto point back to the route entities. Medir
    ''' follows the point's checkbox.
    ''' </summary>
    Friend Class AnalisisDePaso
        Private _Anls As New List(Of AnalisisData)

        Public Property Ruta As Ruta
        Public Property Maquina As Maquina
        Public Property Punto As Punto
        Public ReadOnly Property Anls As List(Of AnalisisData)
            Get
                Return _Anls
            End Get
        End Property
        Public Property Medir As Boolean = True
        Public Property Pfo As FdoConfig

        ''' <summary>
        ''' Turns the finished capture into each analysis's stored data. Nothing changes unless the
        ''' analysis is checked and its capture finished with Ok, so a failed capture leaves the
        ''' previous Datos and Fecha in place.
        ''' </summary>
        Public Sub GuardarMedicion()
            If Medir AndAlso Pfo.Estado = FdoConfig.EstadoDeMedicion.Terminado AndAlso Pfo.Resultado = FdoConfig.ResultadoDeMedicion.Ok Then
                For Each AnlData As AnalisisData In Anls
                    If AnlData.Anl.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda Then
                        ' The shared capture can hold more samples than this waveform asked for,
                        ' because Pfo's count was raised to the largest request in the group. Only
                        ' this analysis's own count is taken: a 4096-sample waveform sharing a
                        ' capture with a larger spectrum copies samples 0 to 4095.
                        Dim CantMuestras As Integer = Math.Min(AnlData.Anl.Cantidad, 40960)
                        Dim Muestras() As FdoConfig.Word24 = Pfo.Muestras
                        ' The instrument's 24-bit sample and the file's 24-bit sample are
                        ' different structure types, so each sample is copied field by field.
                        Dim Datos(CantMuestras - 1) As ClsWord24.Word24
                        For I As Integer = 0 To CantMuestras - 1
                            Datos(I).h = Muestras(I).h
                            Datos(I).m = Muestras(I).m
                            Datos(I).l = Muestras(I).l
                        Next
                        AnlData.Datos = Datos
                        AnlData.Anl.KC = Pfo.KConv
                        AnlData.Anl.Fecha = Pfo.FechaDeMedicion
                    ElseIf AnlData.Anl.Tipo = Analisis.ETipoDeAnalisis.Espectro Then
                        Dim KC As Single, Fres As Single
                        Dim KcDatos As Double
                        ' Averages are capped with the same call and arguments as in GetAnlPFdo,
                        ' so the spectrum uses the average count the capture was sized for.
                        Dim Promedios As Integer = Math.Min(AnlData.Anl.Promedios, Dsp.GetMaxPromedios(40960, AnlData.Anl.Cantidad, 0.75F, 0.21875F))
                        Dim CantMuestras As Integer = Dsp.GetCantMuestras(AnlData.Anl.Cantidad, Promedios, 0.75F, 0.21875F)
                        ' The samples are first scaled to doubles with the capture's KConv. The
                        ' spectrum is then taken over Cantidad lines at the capture's sampling
                        ' rate with a Hanning window.
                        Dim Espc() As Double = Dsp.GetEspectro(Dsp.VspWord24ToDouble(Pfo.KConv, Pfo.Muestras), AnlData.Anl.Cantidad, Pfo.FrecuenciaDeMuestreo, KC, Fres, Dsp.EVentana.Hanning, Promedios, 0.75F, 0.21875F)
                        ' When no spectrum comes back, Datos, KC and Fecha keep their previous
                        ' values.
                        If Espc IsNot Nothing Then
                            ' KcDatos is read after VcrDoubleToWord24 returns and is stored as the
                            ' analysis's KC next to the 24-bit data.
                            AnlData.Datos = Dsp.VcrDoubleToWord24(Espc, KcDatos)
                            AnlData.Anl.KC = CSng(KcDatos)
                            AnlData.Anl.Fecha = Pfo.FechaDeMedicion
                        End If
                    End If
                Next
            End If
        End Sub
    End Class

    ''' <summary>
    ''' List row for one point paired with an instrument index and a channel. Live readings use -1
    ''' for "no value". TomarMedicion copies them into the Med* fields, and GuardarMedicion writes
    ''' those into the Punto.
    ''' </summary>
    Private Class PuntoItem
        Inherits ListViewItem

        Private m_Ruta As Ruta
        Private m_Maquina As Maquina
        Private m_Punto As Punto
        Private m_VspIdx As Integer
        Private m_Chn As Integer
        Private m_SensorReady As Boolean = False
        Private m_SensorToolTipText As String
        Private m_SensorToolTipTitle As String
        Private m_FrecuenciaDeMuestreoMaxima As Single = 0.0F
        ''' <summary>
        ''' -1 means no reading. The setters show "----" for any negative value, and GuardarMedicion
        ''' treats negatives as missing.
        ''' </summary>
        Private m_Acl As Single = -1.0F
        Private m_Vel As Single = -1.0F
        Private m_Des As Single = -1.0F
        Private m_Env As Single = -1.0F
        Private m_MedAcl As Single = -1.0F
        Private m_MedVel As Single = -1.0F
        Private m_MedDes As Single = -1.0F
        Private m_MedEnv As Single = -1.0F

        Public Sub New(ByVal VspIdx As Integer, ByVal Chn As Integer, ByVal Rta As Ruta, ByVal Maq As Maquina, ByVal Pnt As Punto)
            m_VspIdx = VspIdx
            m_Chn = Chn
            m_Ruta = Rta
            m_Maquina = Maq
            m_Punto = Pnt

            ' The order of these sub-items fixes their indexes: 1 sensor id, 2 instrument, 3
            ' "CHn", 4 machine, 5 point and 6 to 8 acceleration, velocity and envelope. The Acl,
            ' Vel and Env setters and ShowToolTip depend on these indexes.
            SubItems.Add(SensorId)
            SubItems.Add(m_VspIdx.ToString())
            SubItems.Add("CH" + m_Chn.ToString())
            SubItems.Add(m_Maquina.Nombre)
            SubItems.Add(m_Punto.Nombre)
            SubItems.Add("----")
            SubItems.Add("----")
            SubItems.Add("----")

            ' Every listed point starts selected for measurement.
            Checked = True
            ' Picks the icon from the sensor type and direction. A direction other than the three
            ' listed leaves ImageIndex unset.
            If m_Punto.Sensor = Punto.ESensor.Acelerometro Then
                Select Case m_Punto.Direccion
                    Case Punto.EDireccion.Vertical
                        Me.ImageIndex = EIcon.PuntoVertical
                    Case Punto.EDireccion.Horizontal
                        Me.ImageIndex = EIcon.PuntoHorizontal
                    Case Punto.EDireccion.Axial
                        Me.ImageIndex = EIcon.PuntoAxial
                End Select
            ElseIf m_Punto.Sensor = Punto.ESensor.Corriente Then
                Me.ImageIndex = EIcon.PuntoDeCorriente
            ElseIf m_Punto.Sensor = Punto.ESensor.Velocidad Then
                Select Case m_Punto.Direccion
                    Case Punto.EDireccion.Vertical
                        Me.ImageIndex = EIcon.PuntoVertical
                    Case Punto.EDireccion.Horizontal
                        Me.ImageIndex = EIcon.PuntoHorizontal
                    Case Punto.EDireccion.Axial
                        Me.ImageIndex = EIcon.PuntoAxial
                End Select
            End If

            ' A row starts not ready, with a "disconnected" tooltip, until the first variables
            ' update from its instrument decides otherwise.
            m_SensorReady = False
            m_SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", SensorId, m_VspIdx, m_Chn)
            m_SensorToolTipText = "Melrerix desconectado."
        End Sub

        Public ReadOnly Property VspIndex() As Integer
            Get
                Return m_VspIdx
            End Get
        End Property

        Public ReadOnly Property Channel() As Integer
            Get
                Return m_Chn
            End Get
        End Property

        Public ReadOnly Property Ruta() As Ruta
            Get
                Return m_Ruta
            End Get
        End Property

        Public ReadOnly Property Maquina() As Maquina
            Get
                Return m_Maquina
            End Get
        End Property

        Public ReadOnly Property Punto() As Punto
            Get
                Return m_Punto
            End Get
        End Property

        ''' <summary>
        ''' Digits joined as text, with no separator: instrument 1, channel 3 gives "13"; instrument
        ''' 2, channel 8 gives "28".
        ''' </summary>
        Public ReadOnly Property SensorId() As String
            Get
                Return m_VspIdx.ToString() + m_Chn.ToString()
            End Get
        End Property

        Public Property SensorReady() As Boolean
            Get
                Return m_SensorReady
            End Get
            Set(ByVal value As Boolean)
                m_SensorReady = value
            End Set
        End Property

        Public Property SensorToolTipText() As String
            Get
                Return m_SensorToolTipText
            End Get
            Set(ByVal value As String)
                m_SensorToolTipText = value
            End Set
        End Property

        Public Property SensorToolTipTitle() As String
            Get
                Return m_SensorToolTipTitle
            End Get
            Set(ByVal value As String)
                m_SensorToolTipTitle = value
            End Set
        End Property

        ''' <summary>
        ''' Point number plus a direction letter, for example point 3 horizontal gives "3H". Other
        ''' directions give the bare number. Used only on the printed sheet.
        ''' </summary>
        Public ReadOnly Property UbicacionDelSensor() As String
            Get
                Select Case m_Punto.Direccion
                    Case Punto.EDireccion.Axial
                        UbicacionDelSensor = CStr(m_Punto.Numero) & "A"
                    Case Punto.EDireccion.Horizontal
                        UbicacionDelSensor = CStr(m_Punto.Numero) & "H"
                    Case Punto.EDireccion.Vertical
                        UbicacionDelSensor = CStr(m_Punto.Numero) & "V"
                    Case Else
                        UbicacionDelSensor = CStr(m_Punto.Numero)
                End Select
            End Get
        End Property

        Public Property FrecuenciaDeMuestreoMaxima() As Single
            Get
                Return m_FrecuenciaDeMuestreoMaxima
            End Get
            Set(ByVal value As Single)
                m_FrecuenciaDeMuestreoMaxima = value
            End Set
        End Property

        ''' <summary>
        ''' Writes column 6 with two decimals, for example 0.456 shows as "0.46". Any negative value
        ''' shows "----".
        ''' </summary>
        Public Property Acl() As Single
            Get
                Return m_Acl
            End Get
            Set(ByVal value As Single)
                m_Acl = value
                If m_Acl >= 0.0F Then
                    SubItems(6).Text = m_Acl.ToString("F2")
                Else
                    SubItems(6).Text = "----"
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same scheme as Acl, but in column 7 with one decimal.
        ''' </summary>
        Public Property Vel() As Single
            Get
                Return m_Vel
            End Get
            Set(ByVal value As Single)
                m_Vel = value
                If m_Vel >= 0.0F Then
                    SubItems(7).Text = m_Vel.ToString("F1")
                Else
                    SubItems(7).Text = "----"
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored for TomarMedicion only; no list column shows displacement.
        ''' </summary>
        Public Property Des() As Single
            Get
                Return m_Des
            End Get
            Set(ByVal value As Single)
                m_Des = value
            End Set
        End Property

        ''' <summary>
        ''' Same scheme as Acl, but in column 8.
        ''' </summary>
        Public Property Env() As Single
            Get
                Return m_Env
            End Get
            Set(ByVal value As Single)
                m_Env = value
                If m_Env >= 0.0F Then
                    SubItems(8).Text = m_Env.ToString("F2")
                Else
                    SubItems(8).Text = "----"
                End If
            End Set
        End Property

        Public ReadOnly Property MedAcl() As Single
            Get
                MedAcl = m_MedAcl
            End Get
        End Property

        Public ReadOnly Property MedVel() As Single
            Get
                MedVel = m_MedVel
            End Get
        End Property

        Public ReadOnly Property MedDes() As Single
            Get
                MedDes = m_MedDes
            End Get
        End Property

        Public ReadOnly Property MedEnv() As Single
            Get
                MedEnv = m_MedEnv
            End Get
        End Property

        ''' <summary>
        ''' Snapshot taken when Medir is pressed. The readings saved later are the ones live at that
        ''' moment, not the ones after the captures run.
        ''' </summary>
        Public Sub TomarMedicion()
            m_MedAcl = m_Acl
            m_MedVel = m_Vel
            m_MedDes = m_Des
            m_MedEnv = m_Env
        End Sub

        ''' <summary>
        ''' If any of the four snapshots is zero or more, all four are written, including those
        ''' still at -1, together with the date. For example, acceleration 0.5 with the rest at -1
        ''' writes 0.5 and three -1 values. With all four negative, the point is marked as not
        ''' measured.
        ''' </summary>
        Public Sub GuardarMedicion(ByVal Fecha As DateTime)
            If m_MedAcl >= 0.0F OrElse m_MedVel >= 0.0F OrElse m_MedDes >= 0.0F OrElse m_MedEnv >= 0.0F Then
                m_Punto.MedicionAceleracion = m_MedAcl
                m_Punto.MedicionVelocidad = m_MedVel
                m_Punto.MedicionDesplazamiento = m_MedDes
                m_Punto.MedicionEnvolvente = m_MedEnv
                m_Punto.Fecha = Fecha
            Else
                m_Punto.SetMedicionNoRealizada()
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Progress-dialog row for one AnalisisDePaso. UpdateStatus copies the live state out of Pfo,
    ''' and UpdateItem later renders from that copy. Both run under the instrument's lock, so the
    ''' service event thread and the timer never touch the same row at once.
    ''' </summary>
    Friend Class AnalisisItem
        Inherits ListViewItem

        Private m_VspIdx As Integer
        Private m_PasoIdx As Integer
        Private m_Anl As AnalisisDePaso
        Private m_Estado As FdoConfig.EstadoDeMedicion
        Private m_Resultado As FdoConfig.ResultadoDeMedicion
        Private m_CantidadDeMuestrasMedidas As Integer
        Private m_CantidadDeMuestrasTransmitidas As Integer
        Private m_BackColorIndex As Integer
        Private m_ProgressBoldFont As Boolean
        Private m_ProgressForeColor As Color = [Color].Black

        ''' <summary>
        ''' BackColorIndex is the running step number from B_Medir_Click, so every row of one step
        ''' shares the same value.
        ''' </summary>
        Public Sub New(ByVal VspIdx As Integer, ByVal PasoIdx As Integer, ByVal Anl As AnalisisDePaso, ByVal BackColorIndex As Integer)
            m_VspIdx = VspIdx
            m_PasoIdx = PasoIdx
            m_Anl = Anl
            m_BackColorIndex = BackColorIndex

            Dim TxtFft As String = "----"
            Dim TxtFdo As String = "----"
            ' If the group holds several analyses of the same type, the last one's count is the
            ' one shown.
            For Each AnlData As AnalisisData In m_Anl.Anls
                Select Case AnlData.Anl.Tipo
                    Case Global.Dalnolix.VCR.Entities.Analisis.ETipoDeAnalisis.FormaDeOnda
                        TxtFdo = AnlData.Anl.Cantidad.ToString() & " muestras"
                    Case Global.Dalnolix.VCR.Entities.Analisis.ETipoDeAnalisis.Espectro
                        TxtFft = AnlData.Anl.Cantidad.ToString() & " líneas"
                End Select
            Next

            ' Text is the step number within this instrument; sub-item 8 is the progress cell that
            ' UpdateItem rewrites.
            Me.Text = m_PasoIdx.ToString()
            Me.SubItems.Add(m_VspIdx.ToString())
            Me.SubItems.Add(m_Anl.Pfo.Canal.ToString())
            Me.SubItems.Add(m_Anl.Maquina.Nombre)
            Me.SubItems.Add(m_Anl.Punto.Nombre)
            Me.SubItems.Add(VariableToString(m_Anl.Pfo.Variable))
            Me.SubItems.Add(TxtFft)
            Me.SubItems.Add(TxtFdo)
            Me.SubItems.Add("")
            Me.Checked = False

            If m_Anl.Punto.Sensor = Punto.ESensor.Acelerometro Then
                Select Case m_Anl.Punto.Direccion
                    Case Punto.EDireccion.Vertical
                        Me.ImageIndex = EIcon.PuntoVertical
                    Case Punto.EDireccion.Horizontal
                        Me.ImageIndex = EIcon.PuntoHorizontal
                    Case Punto.EDireccion.Axial
                        Me.ImageIndex = EIcon.PuntoAxial
                End Select
            ElseIf m_Anl.Punto.Sensor = Punto.ESensor.Corriente Then
                Me.ImageIndex = EIcon.PuntoDeCorriente
            ElseIf m_Anl.Punto.Sensor = Punto.ESensor.Velocidad Then
                Select Case m_Anl.Punto.Direccion
                    Case Punto.EDireccion.Vertical
                        Me.ImageIndex = EIcon.PuntoVertical
                    Case Punto.EDireccion.Horizontal
                        Me.ImageIndex = EIcon.PuntoHorizontal
                    Case Punto.EDireccion.Axial
                        Me.ImageIndex = EIcon.PuntoAxial
                End Select
            End If
        End Sub

        Public ReadOnly Property VspIndex() As Integer
            Get
                Return m_VspIdx
            End Get
        End Property

        Public ReadOnly Property Analisis() As AnalisisDePaso
            Get
                Return m_Anl
            End Get
        End Property

        Public ReadOnly Property BackColorIndex() As Integer
            Get
                Return m_BackColorIndex
            End Get
        End Property

        Public Sub UpdateStatus()
            m_Estado = m_Anl.Pfo.Estado
            m_Resultado = m_Anl.Pfo.Resultado
            m_CantidadDeMuestrasMedidas = m_Anl.Pfo.CantidadDeMuestrasMedidas
            m_CantidadDeMuestrasTransmitidas = m_Anl.Pfo.CantidadDeMuestrasTransmitidas
        End Sub

        ''' <summary>
        ''' Maps the copied state and result to a progress text, a bold flag and a color, which the
        ''' properties below expose. Any other state shows "----" and keeps the previous font and
        ''' color.
        ''' </summary>
        Public Sub UpdateItem()
            Dim Txt As String = ""
            Select Case m_Estado
                Case FdoConfig.EstadoDeMedicion.None
                    m_ProgressBoldFont = False
                    m_ProgressForeColor = [Color].Black
                    Txt = ""
                Case FdoConfig.EstadoDeMedicion.Midiendo
                    m_ProgressBoldFont = True
                    m_ProgressForeColor = [Color].Green
                    ' For example, 4096 of 16384 samples measured gives CInt(25.0), which shows
                    ' "MIDIENDO (25%)". The total is read live from Pfo, while the measured count
                    ' comes from the copy made by UpdateStatus.
                    Txt = String.Format("MIDIENDO ({0}%)", CInt(100 * m_CantidadDeMuestrasMedidas / m_Anl.Pfo.CantidadDeMuestras).ToString())
                Case FdoConfig.EstadoDeMedicion.Transmitiendo
                    m_ProgressBoldFont = True
                    m_ProgressForeColor = [Color].Green
                    Txt = String.Format("TRANSMITIENDO ({0}%)", CInt(100 * m_CantidadDeMuestrasTransmitidas / m_Anl.Pfo.CantidadDeMuestras).ToString())
                ' A finished capture is green only when the result is Ok. Every other result is
                ' red with its reason; an unknown result code shows "NO MEDIDO".
                Case FdoConfig.EstadoDeMedicion.Terminado
                    m_ProgressBoldFont = False
                    If m_Resultado = FdoConfig.ResultadoDeMedicion.Ok Then
                        m_ProgressForeColor = [Color].Green
                    Else
                        m_ProgressForeColor = [Color].Red
                    End If
                    Select Case m_Resultado
                        Case FdoConfig.ResultadoDeMedicion.Ok
                            Txt = "MEDIDO"
                        Case FdoConfig.ResultadoDeMedicion.PFdoStartError
                            Txt = "NO MEDIDO (Error de Inicio)"
                        Case FdoConfig.ResultadoDeMedicion.VspDesconectado
                            Txt = "NO MEDIDO (Melrerix Desconectado)"
                        Case FdoConfig.ResultadoDeMedicion.VspChnDisable
                            Txt = "NO MEDIDO (Canal deshabilitado)"
                        Case FdoConfig.ResultadoDeMedicion.VspSnsError
                            Txt = "NO MEDIDO (Sensor mal configurador)"
                        Case FdoConfig.ResultadoDeMedicion.VspFsAdError
                            Txt = "NO MEDIDO (Frecuencia de muestreo mal configurada)"
                        Case FdoConfig.ResultadoDeMedicion.CfgChnError
                            Txt = "NO MEDIDO (Canal no permitido)"
                        Case FdoConfig.ResultadoDeMedicion.CfgChnNotAvailable
                            Txt = "NO MEDIDO (Canal no disponible)"
                        Case FdoConfig.ResultadoDeMedicion.CfgVarError
                            Txt = "NO MEDIDO (Variable no disponible)"
                        Case FdoConfig.ResultadoDeMedicion.CfgFsError
                            Txt = "NO MEDIDO (Frecuencia no disponible)"
                        Case FdoConfig.ResultadoDeMedicion.CfgMemError
                            Txt = "NO MEDIDO (Memoria insuficiente)"
                        Case FdoConfig.ResultadoDeMedicion.ChnNotReady
                            Txt = "NO MEDIDO (Falla de Sensor)"
                        Case FdoConfig.ResultadoDeMedicion.CommunicationError
                            Txt = "NO MEDIDO (Error de comunicación)"
                        Case FdoConfig.ResultadoDeMedicion.MeasureTimeOut
                            Txt = "NO MEDIDO (Medición no completada a tiempo)"
                        Case FdoConfig.ResultadoDeMedicion.OverFlow
                            Txt = "NO MEDIDO (Fuera de Rango)"
                        Case FdoConfig.ResultadoDeMedicion.MeasureCancel
                            Txt = "NO MEDIDO (Medición Cancelada)"
                        Case Else
                            Txt = "NO MEDIDO"
                    End Select
                Case Else
                    Txt = "----"
            End Select
            Me.SubItems(8).Text = Txt
        End Sub

        Public ReadOnly Property Estado() As FdoConfig.EstadoDeMedicion
            Get
                Return m_Estado
            End Get
        End Property

        Public ReadOnly Property Resultado() As FdoConfig.ResultadoDeMedicion
            Get
                Return m_Resultado
            End Get
        End Property

        Public ReadOnly Property CantidadDeMuestras() As Integer
            Get
                Return m_Anl.Pfo.CantidadDeMuestras
            End Get
        End Property

        Public ReadOnly Property CantidadDeMuestrasMedidas() As Integer
            Get
                Return m_CantidadDeMuestrasMedidas
            End Get
        End Property

        Public ReadOnly Property CantidadDeMuestrasTransmitidas() As Integer
            Get
                Return m_CantidadDeMuestrasTransmitidas
            End Get
        End Property

        Public ReadOnly Property ProgressBoldFont() As Boolean
            Get
                Return m_ProgressBoldFont
            End Get
        End Property

        Public ReadOnly Property ProgressForeColor() As Color
            Get
                Return m_ProgressForeColor
            End Get
        End Property

        ''' <summary>
        ''' Values outside the four known variables, including the -1 from AnlGetVar, show as
        ''' "----".
        ''' </summary>
        Private Shared Function VariableToString(ByVal Value As FdoConfig.TipoDeVariable) As String
            Select Case Value
                Case FdoConfig.TipoDeVariable.Aceleracion
                    Return "Aceleración"
                Case FdoConfig.TipoDeVariable.Velocidad
                    Return "Velocidad"
                Case FdoConfig.TipoDeVariable.Desplazamiento
                    Return "Desplazamiento"
                Case FdoConfig.TipoDeVariable.Envolvente
                    Return "Envolvente"
                Case Else
                    Return "----"
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Double buffering keeps the owner-drawn rows from flickering during the frequent redraws that
    ''' live updates cause.
    ''' </summary>
    Private Class RutaListView
        Inherits ListView

        Public Sub New()
            MyBase.New()
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        End Sub
    End Class

    ''' <summary>
    ''' The values are used directly as indexes into IL_Iconos, so this order must match the order
    ''' in which the constructor adds the images.
    ''' </summary>
    Private Enum EIcon
        Ruta
        Maquina
        PuntoVertical
        PuntoHorizontal
        PuntoAxial
        PuntoDeCorriente
    End Enum

    ''' <summary>
    ''' Indexes into IL_SensorStatus, in the constructor's image order. Drawing uses only Gris and
    ''' Verde.
    ''' </summary>
    Private Enum EState
        Gris
        Verde
        Amarillo
        Rojo
    End Enum

#End Region

#Region " EVENTOS "

    ''' <summary>
    ''' Carries the instrument index through Invoke, so one UI handler serves both instruments.
    ''' </summary>
    Private Delegate Sub VspVariablesUpdatedHandler(ByVal VspIdx As Integer)
    ''' <summary>
    ''' One instrument-and-channel slot. RutasLoadItems builds the slots in order and hands out one
    ''' per accelerometer point.
    ''' </summary>
    Private Structure VspChn
        Dim VspIdx As Integer
        Dim ChnIdx As Integer
    End Structure

#End Region

#Region " ATRIBUTOS "

    Private m_VcdFileName As String
    Private m_VcdFile As VcrFile
    Private m_VcdRutaIdx As Integer

    ''' <summary>
    ''' Points listed versus accelerometer points on the route; Load warns when the first is
    ''' smaller.
    ''' </summary>
    Private m_PntInList As Integer = 0
    Private m_PntTotal As Integer = 0

    Private m_Vsp1Enable As Boolean = False
    Private m_Vsp1Ip As String
    Private m_Vsp1Equipo As String
    Private m_Vsp1CantDePuntos As Integer = 0
    ''' <summary>
    ''' Flat list of every AnalisisDePaso for instrument 1, in route order. The plan holds the same
    ''' objects, so changing Medir here also changes what the plan measures.
    ''' </summary>
    Private m_Vsp1ListaDeAnalisis As New List(Of AnalisisDePaso)
    Private m_Vsp1PlanDeAnalisis As New PlanDeAnalisis
    ''' <summary>
    ''' Declared WithEvents so the handlers below attach. Their events go through Invoke before
    ''' touching controls.
    ''' </summary>
    Private WithEvents Vsp1 As New VspService

    Private m_Vsp2Enable As Boolean = False
    Private m_Vsp2Ip As String
    Private m_Vsp2Equipo As String
    Private m_Vsp2CantDePuntos As Integer = 0
    Private m_Vsp2ListaDeAnalisis As New List(Of AnalisisDePaso)
    Private m_Vsp2PlanDeAnalisis As New PlanDeAnalisis
    Private WithEvents Vsp2 As New VspService

    ''' <summary>
    ''' Columns 0 to 3 keep these widths. Columns 4 to 8 use their values only as weights for
    ''' sharing the remaining width in SetLayOut.
    ''' </summary>
    Private m_Column0Width As Integer = 60
    Private m_Column1Width As Integer = 80
    Private m_Column2Width As Integer = 60
    Private m_Column3Width As Integer = 60
    Private m_Column4Width As Integer = 200
    Private m_Column5Width As Integer = 200
    Private m_Column6Width As Integer = 150
    Private m_Column7Width As Integer = 150
    Private m_Column8Width As Integer = 150
    ''' <summary>
    ''' 60 + 80 + 60 + 60 = 260 fixed pixels; the weights of columns 4 to 8 add up to 850.
    ''' </summary>
    Private m_Column03Width As Integer = m_Column0Width + m_Column1Width + m_Column2Width + m_Column3Width
    Private m_Column48Width As Integer = m_Column4Width + m_Column5Width + m_Column6Width + m_Column7Width + m_Column8Width
    Private m_ColumnTWidth As Integer = m_Column0Width + m_Column1Width + m_Column2Width + m_Column3Width + m_Column4Width + m_Column5Width + m_Column6Width + m_Column7Width + m_Column8Width

    ''' <summary>
    ''' Shared text formats for the owner-drawn list: near-aligned for most columns and centered for
    ''' the reading columns.
    ''' </summary>
    Private m_ItemSFL As New StringFormat() With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
    Private m_ItemSFC As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
    ''' <summary>
    ''' The balloon currently shown, if any. It is hidden and disposed before a new one is created
    ''' or when the pointer leaves the sensor cell.
    ''' </summary>
    Private m_SensorToolTip As ToolTip = Nothing

    ''' <summary>
    ''' WithEvents so that the dialog's Load event starts the measurement.
    ''' </summary>
    Private WithEvents m_FormProgress As FormVspProgress

    ''' <summary>
    ''' Guards each instrument's row list while statuses are copied on the service thread and
    ''' rendered on the timer.
    ''' </summary>
    Private m_Vsp1Lock As New Object
    Private m_Vsp2Lock As New Object
    Private m_Vsp1AnlItems As List(Of AnalisisItem)
    Private m_Vsp2AnlItems As List(Of AnalisisItem)
    ''' <summary>
    ''' Each instrument's current step, plus flags that stay True until its step chain runs out. The
    ''' instrument that finishes second calls VspMedirEnd.
    ''' </summary>
    Private m_Vsp1PasoIndex As Integer
    Private m_Vsp2PasoIndex As Integer
    Private m_Vsp1Midiendo As Boolean
    Private m_Vsp2Midiendo As Boolean
    ''' <summary>
    ''' Rebuilt from zero on every refresh and passed to the progress form as measured of total.
    ''' </summary>
    Private m_AnlTotal As Integer
    Private m_AnlMedidos As Integer

    ''' <summary>
    ''' Paging state for one print job, reset before each Print call.
    ''' </summary>
    Private CantidadDePaginas As Integer
    Private NumeroDePagina As Integer
    Private ItemPorPagina As Integer
    Private Const IMP_FONT_FAMILY As String = "Arial"
    Private Const IMP_ENCABEZADO_HEIGHT As Integer = 36
    Private Const IMP_PIE_HEIGHT As Integer = 32
    Private Const IMP_MARGEN As Integer = 10
    Private Const IMP_TITULO_HEIGHT As Integer = 32
    Private Const IMP_HEADER_HEIGHT As Integer = 28
    Private Const IMP_ITEM_HEIGHT As Integer = 24

#End Region

#Region " CONSTRUCTOR "

    Public Sub New(ByVal Vf As VcrFile, ByVal RutaIndex As Integer, ByVal FileName As String)

        ' Llamada necesaria para el Diseñador.
        InitializeComponent()

        ' Added in EIcon order, because DrawSubItem indexes this list with EIcon values and item
        ' ImageIndex.
        IL_Iconos.Images.Add(My.Resources.Ruta_24x24_256c.ToBitmap())
        IL_Iconos.Images.Add(My.Resources.Maquina_24x24_256c.ToBitmap())
        IL_Iconos.Images.Add(My.Resources.Punto_Vertical_24x24_256c.ToBitmap())
        IL_Iconos.Images.Add(My.Resources.Punto_Horizontal_24x24_256c.ToBitmap())
        IL_Iconos.Images.Add(My.Resources.Punto_Axial_24x24_256c.ToBitmap())
        IL_Iconos.Images.Add(My.Resources.Punto_Corriente_24x24_256c.ToBitmap())

        ' Added in EState order.
        IL_SensorStatus.Images.Add(My.Resources.Gris_24x24_XP.ToBitmap())
        IL_SensorStatus.Images.Add(My.Resources.Verde_24x24_XP.ToBitmap())
        IL_SensorStatus.Images.Add(My.Resources.Amarillo_24x24_XP.ToBitmap())
        IL_SensorStatus.Images.Add(My.Resources.Rojo_24x24_XP.ToBitmap())

        ' Index 0 unchecked and 1 checked, matching the Checked test in DrawSubItem.
        IL_CheckBox.Images.Add(My.Resources.CheckBox_UnChecked.ToBitmap())
        IL_CheckBox.Images.Add(My.Resources.CheckBox_Checked.ToBitmap())

        m_VcdFile = Vf
        m_VcdRutaIdx = RutaIndex
        m_VcdFileName = FileName

        m_Vsp1Enable = My.Settings.Vsp1Enable
        m_Vsp1Ip = My.Settings.Vsp1Ip
        m_Vsp1Equipo = My.Settings.Vsp1Equipo
        L_Vsp1Text.ToolTipText = String.Format("Nombre: {0}{2}IP: {1}", My.Settings.Vsp1Nombre, m_Vsp1Ip, ControlChars.NewLine)

        m_Vsp2Enable = My.Settings.Vsp2Enable
        m_Vsp2Ip = My.Settings.Vsp2Ip
        m_Vsp2Equipo = My.Settings.Vsp2Equipo
        L_Vsp2Text.ToolTipText = String.Format("Nombre: {0}{2}IP: {1}", My.Settings.Vsp2Nombre, m_Vsp2Ip, ControlChars.NewLine)

        ' The two separators are hidden as soon as either instrument is disabled, since they only
        ' divide the two instruments' labels.
        If m_Vsp1Enable = False Then
            L_Vsp1Text.Visible = False
            L_Vsp1Status.Visible = False
            L_VspSeparador.Visible = False
            L_Duracion1Text.Visible = False
            L_Duracion1Value.Visible = False
            L_DuracionSep.Visible = False
        End If
        If m_Vsp2Enable = False Then
            L_Vsp2Text.Visible = False
            L_Vsp2Status.Visible = False
            L_VspSeparador.Visible = False
            L_Duracion2Text.Visible = False
            L_Duracion2Value.Visible = False
            L_DuracionSep.Visible = False
        End If

        ' Sizes the columns before the first paint; Resize runs it again.
        SetLayOut()
    End Sub

#End Region

#Region " FORM "

    ''' <summary>
    ''' RutasLoadItems must run first, because it fills the analysis lists that SetPlanDeAnalisis
    ''' packs. The connections open after the rows exist, so the first variables update finds them.
    ''' </summary>
    Private Sub FormVspMedir_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LV_Rutas.BeginUpdate()
        LV_Rutas.SelectedItems.Clear()
        LV_Rutas.Items.Clear()
        RutasLoadItems()
        LV_Rutas.EndUpdate()
        SetPlanDeAnalisis(m_Vsp1PlanDeAnalisis, m_Vsp1ListaDeAnalisis)
        SetPlanDeAnalisis(m_Vsp2PlanDeAnalisis, m_Vsp2ListaDeAnalisis)
        L_Duracion1Value.Text = (m_Vsp1PlanDeAnalisis.Duracion / 1000.0F).ToString("F1") & "s"
        L_Duracion2Value.Text = (m_Vsp2PlanDeAnalisis.Duracion / 1000.0F).ToString("F1") & "s"
        If m_Vsp1Enable Then
            Vsp1.Connect(IPService.IPtoInt(m_Vsp1Ip))
        End If
        If m_Vsp2Enable Then
            Vsp2.Connect(IPService.IPtoInt(m_Vsp2Ip))
        End If
        ' For example, 6 channels and 8 accelerometer points give "6 de los 8".
        If m_PntInList < m_PntTotal Then
            MsgBox(String.Format("La instrumentación alcanaza para medir solamente {0} de los {1} puntos que contiene la ruta", m_PntInList, m_PntTotal), MsgBoxStyle.Exclamation, AppService.Name)
        End If
    End Sub

    ''' <summary>
    ''' Both services are disconnected, even one that was never connected because it is disabled.
    ''' </summary>
    Private Sub FormVspMedir_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        Vsp1.Disconnect()
        Vsp2.Disconnect()
    End Sub

#End Region

#Region " LISTADO - DIBUJAR ITEMS "

    ''' <summary>
    ''' Draws every cell by hand: a highlight when selected, otherwise alternating stripes, then an
    ''' icon and text or plain text depending on the column.
    ''' </summary>
    Private Sub LV_Rutas_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles LV_Rutas.DrawSubItem
        Dim Column As ColumnHeader = LV_Rutas.Columns(e.ColumnIndex)
        Dim TextBrush As Brush
        If LV_Rutas.SelectedItems.Contains(e.Item) Then
            e.Graphics.FillRectangle(New SolidBrush(SystemColors.ActiveCaption), e.Bounds)
            TextBrush = New SolidBrush(SystemColors.ActiveCaptionText)
        Else
            ' Odd-index rows use the control color and even ones the window color, giving
            ' alternating stripes.
            If (e.ItemIndex And 1) Then
                e.Graphics.FillRectangle(New SolidBrush(SystemColors.Control), e.Bounds)
                TextBrush = New SolidBrush(SystemColors.ControlText)
            Else
                e.Graphics.FillRectangle(New SolidBrush(SystemColors.Window), e.Bounds)
                TextBrush = New SolidBrush(SystemColors.WindowText)
            End If
        End If
        ' The clip keeps icons and long text inside the cell.
        e.Graphics.Clip = New Region(e.Bounds)

        If Column Is CH_Punto Then
            Dim PntImg As System.Drawing.Image = IL_Iconos.Images(e.Item.ImageIndex)
            ' The icon is centered vertically: a 30-pixel row with a 24-pixel icon puts it at Y +
            ' 3. The text starts 4 pixels to its right.
            Dim PntImgBounds As New Rectangle(e.Bounds.X + 2, CInt(e.Bounds.Y + (e.Bounds.Height - PntImg.Height) / 2.0#), PntImg.Size.Width, PntImg.Size.Height)

            Dim PntTxtBounds As New RectangleF(e.Bounds.X + 4 + PntImg.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - PntImg.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(PntImg, PntImgBounds, New Rectangle(0, 0, PntImg.Width, PntImg.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, TextBrush, PntTxtBounds, m_ItemSFL)

        ElseIf Column Is CH_Maquina Then
            Dim MqnImg As System.Drawing.Image = IL_Iconos.Images(EIcon.Maquina)
            Dim MqnImgBounds As New Rectangle(e.Bounds.X + 2, CInt(e.Bounds.Y + (e.Bounds.Height - MqnImg.Height) / 2.0#), MqnImg.Size.Width, MqnImg.Size.Height)

            Dim MqnTxtBounds As New RectangleF(e.Bounds.X + 4 + MqnImg.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - MqnImg.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(MqnImg, MqnImgBounds, New Rectangle(0, 0, MqnImg.Width, MqnImg.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, TextBrush, MqnTxtBounds, m_ItemSFL)

        ElseIf Column Is CH_Sensor Then
            ' Every row in this list is a PuntoItem, so the cast holds.
            Dim SensorReady As Boolean = CType(e.Item, PuntoItem).SensorReady
            Dim StsImg As Image
            If SensorReady Then
                StsImg = IL_SensorStatus.Images(EState.Verde)
            Else
                StsImg = IL_SensorStatus.Images(EState.Gris)
            End If
            Dim StsImgBounds As New Rectangle(e.Bounds.X + 2, CInt(e.Bounds.Y + (e.Bounds.Height - StsImg.Height) / 2.0#), StsImg.Size.Width, StsImg.Size.Height)
            Dim StsTxtBounds As New RectangleF(e.Bounds.X + 4 + StsImg.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - StsImg.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(StsImg, StsImgBounds, New Rectangle(0, 0, StsImg.Width, StsImg.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, TextBrush, StsTxtBounds, m_ItemSFL)
        ElseIf Column Is CH_Iconos Then
            Dim ImageIndex As Integer
            If e.Item.Checked Then
                ImageIndex = 1
            Else
                ImageIndex = 0
            End If
            Dim StsImg As Image = IL_CheckBox.Images(ImageIndex)
            Dim StsImgBounds As New Rectangle(e.Bounds.X + 2, CInt(e.Bounds.Y + (e.Bounds.Height - StsImg.Height) / 2.0#), StsImg.Size.Width, StsImg.Size.Height)
            e.Graphics.DrawImage(StsImg, StsImgBounds, New Rectangle(0, 0, StsImg.Width, StsImg.Height), GraphicsUnit.Pixel)
        ElseIf Column Is CH_Aceleracion OrElse Column Is CH_Velocidad OrElse Column Is CH_Envolvente Then
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, TextBrush, e.Bounds, m_ItemSFC)
        Else
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, TextBrush, e.Bounds, m_ItemSFL)
        End If
    End Sub

    ''' <summary>
    ''' Header text uses the same alignment as its column's cells.
    ''' </summary>
    Private Sub LV_Rutas_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles LV_Rutas.DrawColumnHeader
        e.DrawBackground()
        Dim Column As ColumnHeader = LV_Rutas.Columns(e.ColumnIndex)
        Dim TextBrush As Brush = New SolidBrush(e.ForeColor)
        If Column Is CH_Aceleracion OrElse Column Is CH_Velocidad OrElse Column Is CH_Envolvente Then
            e.Graphics.DrawString(Column.Text, e.Font, TextBrush, e.Bounds, m_ItemSFC)
        Else
            e.Graphics.DrawString(Column.Text, e.Font, TextBrush, e.Bounds, m_ItemSFL)
        End If
    End Sub

#End Region

#Region " LINKS DE VSP "

    ''' <summary>
    ''' Opening an http URL through Process.Start starts the default browser at the instrument's
    ''' address. Any failure shows a message instead.
    ''' </summary>
    Private Sub L_Vsp1Text_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles L_Vsp1Text.Click
        Try
            Process.Start(String.Format("http://{0}/", m_Vsp1Ip))
        Catch ex As Exception
            MsgBox(String.Format("No se pudo abrir el link http://{0}/ correspondiente al Melrerix 1", m_Vsp1Ip), MsgBoxStyle.Critical, AppService.Name)
        End Try
    End Sub

    Private Sub L_Vsp2Text_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles L_Vsp2Text.Click
        Try
            Process.Start(String.Format("http://{0}/", m_Vsp2Ip))
        Catch ex As Exception
            MsgBox(String.Format("No se pudo abrir el link http://{0}/ correspondiente al Melrerix 2", m_Vsp2Ip), MsgBoxStyle.Critical, AppService.Name)
        End Try
    End Sub

#End Region

#Region " LAYOUT "

    Private Sub FormVspMedir_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetLayOut()
    End Sub

    ''' <summary>
    ''' Shares the status bar between the instruments, then fits the list columns to the current
    ''' width.
    ''' </summary>
    Private Sub SetLayOut()
        If m_Vsp1Enable AndAlso m_Vsp2Enable Then
            ' Takes what is left after the name labels, the separator and a 64-pixel allowance,
            ' and gives half to each instrument.
            Dim Ancho As Integer = SB_Melrerixs.Width - L_Vsp1Text.Width - L_Vsp2Text.Width - L_VspSeparador.Width - 64
            Ancho = CInt(Ancho / 2.0#)
            ' Widths of 15 or less are not applied, so a very narrow window keeps the old widths
            ' instead of getting tiny or negative ones.
            If Ancho > 15 Then
                L_Vsp1Status.Width = Ancho
                L_Vsp2Status.Width = Ancho
                L_Duracion1Value.Width = Ancho
                L_Duracion2Value.Width = Ancho
            End If
        ElseIf m_Vsp1Enable Then
            Dim Ancho As Integer = SB_Melrerixs.Width - L_Vsp1Text.Width - 48
            If Ancho > 15 Then
                L_Vsp1Status.Width = Ancho
                L_Duracion1Value.Width = Ancho
            End If
        ElseIf m_Vsp2Enable Then
            Dim Ancho As Integer = SB_Melrerixs.Width - L_Vsp2Text.Width - 48
            If Ancho > 15 Then
                L_Vsp2Status.Width = Ancho
                L_Duracion2Value.Width = Ancho
            End If
        End If

        If m_ColumnTWidth > 0 Then
            ' Columns 4 to 8 share the width left after the fixed 260 pixels and a 24-pixel
            ' allowance. For example, a 1224-pixel list leaves 940, so column 4 gets CInt(200 *
            ' 940 / 850) = 221 and column 6 gets 166.
            Dim AnchoVariable As Single = LV_Rutas.Width - m_Column03Width - 24
            LV_Rutas.BeginUpdate()
            LV_Rutas.Columns(0).Width = m_Column0Width
            LV_Rutas.Columns(1).Width = m_Column1Width
            LV_Rutas.Columns(2).Width = m_Column2Width
            LV_Rutas.Columns(3).Width = m_Column3Width
            LV_Rutas.Columns(4).Width = CInt(m_Column4Width * AnchoVariable / m_Column48Width)
            LV_Rutas.Columns(5).Width = CInt(m_Column5Width * AnchoVariable / m_Column48Width)
            LV_Rutas.Columns(6).Width = CInt(m_Column6Width * AnchoVariable / m_Column48Width)
            LV_Rutas.Columns(7).Width = CInt(m_Column7Width * AnchoVariable / m_Column48Width)
            LV_Rutas.Columns(8).Width = CInt(m_Column8Width * AnchoVariable / m_Column48Width)
            LV_Rutas.EndUpdate()
            LV_Rutas.Refresh()
        End If
    End Sub

#End Region

#Region " SELECCIONAR ITEMS "

    ''' <summary>
    ''' Copies the checkbox into Medir for that point's analyses, then refreshes both duration
    ''' labels.
    ''' </summary>
    Private Sub LV_Rutas_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles LV_Rutas.ItemChecked
        Dim Item As PuntoItem = e.Item
        Dim Check As Boolean = Item.Checked
        If Item.VspIndex = 1 Then
            For Each Anl As AnalisisDePaso In m_Vsp1ListaDeAnalisis
                ' A reference comparison, so only the AnalisisDePaso objects built for this exact
                ' Punto are affected.
                If Anl.Punto Is Item.Punto Then
                    Anl.Medir = Check
                End If
            Next
        ElseIf Item.VspIndex = 2 Then
            For Each Anl As AnalisisDePaso In m_Vsp2ListaDeAnalisis
                If Anl.Punto Is Item.Punto Then
                    Anl.Medir = Check
                End If
            Next
        End If
        ' Unchecked analyses drop out of PasoDeAnalisis.Duracion, so the totals shrink as points
        ' are unchecked.
        L_Duracion1Value.Text = (m_Vsp1PlanDeAnalisis.Duracion / 1000.0F).ToString("F1") & "s"
        L_Duracion2Value.Text = (m_Vsp2PlanDeAnalisis.Duracion / 1000.0F).ToString("F1") & "s"
    End Sub

#End Region

#Region " MOSTRAR TOOLTIP "

    ''' <summary>
    ''' Over a sensor cell that is not ready, the cursor changes to help. Anywhere else, an open
    ''' balloon is closed.
    ''' </summary>
    Private Sub LV_Rutas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV_Rutas.MouseMove
        Dim Info As ListViewHitTestInfo = LV_Rutas.HitTest(e.X, e.Y)
        If ShowToolTip(Info) Then
            LV_Rutas.Cursor = Cursors.Help
        Else
            LV_Rutas.Cursor = Cursors.Default
            If Not (m_SensorToolTip Is Nothing) Then
                ' Showing empty text before disposing takes the visible balloon off screen.
                m_SensorToolTip.Show(String.Empty, LV_Rutas, 0)
                m_SensorToolTip.Dispose()
                m_SensorToolTip = Nothing
            End If
        End If
    End Sub

    Private Sub LV_Rutas_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_Rutas.MouseEnter
        LV_Rutas.Cursor = Cursors.Default
    End Sub

    Private Sub LV_Rutas_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_Rutas.MouseLeave
        LV_Rutas.Cursor = Cursors.Default
    End Sub

#End Region

#Region " MOSTRAR TOOLTIP "

    ''' <summary>
    ''' True only when the pointer is on sub-item 1 (the sensor id) of a row whose sensor is not
    ''' ready; a miss on any level gives False.
    ''' </summary>
    Public Function ShowToolTip(ByVal info As ListViewHitTestInfo) As Boolean
        If info Is Nothing Then
            ShowToolTip = False
        ElseIf info.Item Is Nothing Then
            ShowToolTip = False
        ElseIf info.SubItem Is Nothing Then
            ShowToolTip = False
        Else
            Dim Item As PuntoItem = info.Item
            If Item.SubItems.IndexOf(info.SubItem) <> 1 Then
                ShowToolTip = False
            ElseIf Item.SensorReady = True Then
                ShowToolTip = False
            Else
                ShowToolTip = True
            End If
        End If
    End Function

#End Region

#Region " MOSTRAR TOOLTIP "

    ''' <summary>
    ''' Clicking a not-ready sensor cell replaces any open balloon with an error balloon that shows
    ''' the row's reason for 5000 ms.
    ''' </summary>
    Private Sub LV_Rutas_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV_Rutas.MouseClick
        Dim Info As ListViewHitTestInfo = LV_Rutas.HitTest(e.X, e.Y)
        If ShowToolTip(Info) Then
            Dim Item As PuntoItem = Info.Item
            If Not (m_SensorToolTip Is Nothing) Then
                m_SensorToolTip.Show(String.Empty, LV_Rutas, 0)
                m_SensorToolTip.Dispose()
                m_SensorToolTip = Nothing
            End If
            Dim TlTp As New ToolTip
            TlTp.IsBalloon = True
            TlTp.ToolTipIcon = ToolTipIcon.Error
            TlTp.ToolTipTitle = Item.SensorToolTipTitle
            TlTp.Show(String.Empty, LV_Rutas, 0)
            TlTp.Show(Item.SensorToolTipText, LV_Rutas, e.X, e.Y, 5000)
            TlTp.Show(Item.SensorToolTipText, LV_Rutas, e.X, e.Y, 5000)
            ' Kept so that the next MouseMove or click can close and dispose it.
            m_SensorToolTip = TlTp
        End If
    End Sub

#End Region

#Region " CARGAR PUNTOS "

    ''' <summary>
    ''' Builds one list row per accelerometer point while channel slots last. For each row it
    ''' gathers the point's valid analyses, merged by sampling rate and variable, into the
    ''' instrument's analysis list.
    ''' </summary>
    Private Sub RutasLoadItems()
        Dim AsignacionDeSensores As New List(Of VspChn)
        Dim SensorIndex As Integer = 0

        ' Slots go in order: every channel of instrument 1, then every channel of instrument 2. A
        ' model of 4 channels on 1 and 2 channels on 2 gives six slots, 1/1 to 1/4, then 2/1 and
        ' 2/2.
        If m_Vsp1Enable Then
            Dim Cantidad As Integer = GetCantDeCanales(m_Vsp1Equipo)
            For CanalI As Integer = 1 To Cantidad
                AsignacionDeSensores.Add(New VspChn() With {.VspIdx = 1, .ChnIdx = CanalI})
            Next
        End If

        If m_Vsp2Enable Then
            Dim Cantidad As Integer = GetCantDeCanales(m_Vsp2Equipo)
            For CanalI As Integer = 1 To Cantidad
                AsignacionDeSensores.Add(New VspChn() With {.VspIdx = 2, .ChnIdx = CanalI})
            Next
        End If

        ' An out-of-range route index leaves the list empty.
        If m_VcdRutaIdx >= 0 AndAlso m_VcdRutaIdx < m_VcdFile.Rutas.Count Then 'LA RUTA
            Dim Rta As Ruta = m_VcdFile.Rutas(m_VcdRutaIdx)

            ' The route stores the index of its first machine. Its machines follow one after
            ' another, and the loop stops at the first machine that belongs to another route.
            ' Points under a machine and analyses under a point are walked the same way.
            Dim MaquinaI As Integer = Rta.Maquinas
            While MaquinaI >= 0 AndAlso MaquinaI < m_VcdFile.Maquinas.Count 'LAS MAQUINAS
                Dim Maq As Maquina = m_VcdFile.Maquinas(MaquinaI)
                If Maq.Ruta <> m_VcdRutaIdx Then
                    Exit While
                End If

                Dim PuntoI As Integer = Maq.Punto
                While PuntoI >= 0 AndAlso PuntoI < m_VcdFile.Puntos.Count 'LOS PUNTOS
                    Dim Pnt As Punto = m_VcdFile.Puntos(PuntoI)
                    If Pnt.Maquina <> MaquinaI Then
                        Exit While
                    End If

                    ' Only accelerometer points count toward the total; other sensors are neither
                    ' listed nor counted.
                    If Pnt.Sensor = Punto.ESensor.Acelerometro Then
                        m_PntTotal += 1
                        ' Once every slot is used, later points are counted in m_PntTotal but get
                        ' no row and no analyses.
                        If SensorIndex < AsignacionDeSensores.Count Then
                            'CREAR UN ITEM Y AGREGARLO AL LISTADO
                            m_PntInList += 1
                            Dim VspChn As VspChn = AsignacionDeSensores(SensorIndex) : SensorIndex += 1
                            Dim PntItem As New PuntoItem(VspChn.VspIdx, VspChn.ChnIdx, Rta, Maq, Pnt)
                            LV_Rutas.Items.Add(PntItem)

                            'AGREGAR LOS ANALISIS DEL PUNTO A LA LISTA
                            Dim ListaDePasos As New List(Of AnalisisDePaso)
                            Dim AnlI As Integer = Pnt.Analisis
                            While AnlI >= 0 AndAlso AnlI < m_VcdFile.Analisis.Count
                                Dim AnlData As AnalisisData = m_VcdFile.Analisis(AnlI)
                                If AnlData.Anl.Punto <> PuntoI Then
                                    Exit While
                                End If
                                ' An analysis with an unsupported frequency, variable, type or
                                ' size gets Nothing and is skipped. The point keeps its row even
                                ' if none of its analyses is valid.
                                Dim PasoDeAnalisis As FdoConfig = GetAnlPFdo(AnlData.Anl, VspChn.ChnIdx)
                                If PasoDeAnalisis IsNot Nothing Then
                                    'VER SI EL ANALISIS ES COMPATIBLE CON UNO EXISTENTE PARA HACER UN PASO
                                    Dim AnlDePaso As AnalisisDePaso = Nothing
                                    For Each AnlTemp As AnalisisDePaso In ListaDePasos
                                        ' Analyses of one point with the same sampling rate and
                                        ' variable share a single capture. For example, a waveform
                                        ' and a spectrum that both need acceleration at 24000 end
                                        ' up in one AnalisisDePaso.
                                        If AnlTemp.Pfo.FrecuenciaDeMuestreo = PasoDeAnalisis.FrecuenciaDeMuestreo AndAlso AnlTemp.Pfo.Variable = PasoDeAnalisis.Variable Then
                                            AnlDePaso = AnlTemp
                                            Exit For
                                        End If
                                    Next

                                    'CREAR UN NUEVO PASO
                                    If AnlDePaso Is Nothing Then
                                        AnlDePaso = New AnalisisDePaso() With {.Ruta = Rta, .Maquina = Maq, .Punto = Pnt}
                                        AnlDePaso.Anls.Add(AnlData)
                                        AnlDePaso.Pfo = PasoDeAnalisis
                                        ListaDePasos.Add(AnlDePaso)
                                    Else 'AGREGAR EL ANALISIS AL PASO
                                        AnlDePaso.Anls.Add(AnlData)
                                        ' Growing the shared count keeps enough samples for every
                                        ' analysis that reads this capture. GuardarMedicion later
                                        ' takes each analysis's own amount from it.
                                        If PasoDeAnalisis.CantidadDeMuestras > AnlDePaso.Pfo.CantidadDeMuestras Then
                                            AnlDePaso.Pfo.CantidadDeMuestras = PasoDeAnalisis.CantidadDeMuestras
                                        End If
                                    End If
                                End If
                                AnlI += 1
                            End While

                            'AGREGAR EL PASO A LA LISTA DE PASOS
                            Dim FrecuenciaDeMuestreoMaxima As Single = 0.0F
                            ' The point's groups go to its instrument's list, and the row records
                            ' the highest sampling rate among them.
                            If VspChn.VspIdx = 1 Then
                                m_Vsp1CantDePuntos += 1
                                For Each Paso As AnalisisDePaso In ListaDePasos
                                    m_Vsp1ListaDeAnalisis.Add(Paso)
                                    FrecuenciaDeMuestreoMaxima = Math.Max(FrecuenciaDeMuestreoMaxima, Paso.Pfo.FrecuenciaDeMuestreo)
                                Next
                            ElseIf VspChn.VspIdx = 2 Then
                                m_Vsp2CantDePuntos += 1
                                For Each Paso As AnalisisDePaso In ListaDePasos
                                    m_Vsp2ListaDeAnalisis.Add(Paso)
                                    FrecuenciaDeMuestreoMaxima = Math.Max(FrecuenciaDeMuestreoMaxima, Paso.Pfo.FrecuenciaDeMuestreo)
                                Next
                            End If

                            'ACTUALIZAR EL ITEM CON LOS DATOS NECESARIOS PARA ESTABLECER SI ESTA LISTO O NO PARA MEDIR
                            PntItem.FrecuenciaDeMuestreoMaxima = FrecuenciaDeMuestreoMaxima
                        End If
                    End If
                    PuntoI += 1
                End While
                MaquinaI += 1
            End While
        End If
    End Sub

    ''' <summary>
    ''' Counts the consecutive machines starting at the given route's first machine index. It stops
    ''' at the first machine whose Ruta differs from m_VcdRutaIdx; an out-of-range start gives 0.
    ''' </summary>
    Private Function RutaCheckMaquinas(ByVal RtaIdx As Integer) As Integer
        Dim Mqni As Integer = m_VcdFile.Rutas(RtaIdx).Maquinas
        RutaCheckMaquinas = 0
        While Mqni >= 0 AndAlso Mqni < m_VcdFile.Maquinas.Count
            If m_VcdFile.Maquinas(Mqni).Ruta <> m_VcdRutaIdx Then
                Exit While
            Else
                RutaCheckMaquinas += 1
            End If
            Mqni += 1
        End While
    End Function

    ''' <summary>
    ''' Greedy packing: the first group left in the pool starts a step. Other groups with the same
    ''' variable, taken in list order, join the step while their samples fit the budget left.
    ''' </summary>
    Private Sub SetPlanDeAnalisis(ByVal Pda As PlanDeAnalisis, ByVal ListaAnalisis As List(Of AnalisisDePaso))
        Dim AnlPool As New List(Of AnalisisDePaso)
        For Each Anl As AnalisisDePaso In ListaAnalisis
            AnlPool.Add(Anl)
        Next

        ' For example, A accel 16384, B vel 8192, C accel 16384 and D accel 16384 give step 1 = A
        ' + C with 8192 left, so D no longer fits. Step 2 = B alone and step 3 = D.
        While AnlPool.Count > 0
            Dim Paso As New PasoDeAnalisis
            ' The master joins without a size check; only the groups added after it are tested
            ' against the budget.
            Dim AnlMaster As AnalisisDePaso = AnlPool.Item(0)
            Paso.ListaDeAnalisisDePaso.Add(AnlMaster)
            AnlPool.Remove(AnlMaster)

            ' Candidates are collected first and removed afterwards, so the pool is not changed
            ' while it is being enumerated.
            Dim AnlSlaves As New List(Of AnalisisDePaso)
            For Each AnlSlave As AnalisisDePaso In AnlPool
                If AnlSlave.Pfo.Variable = AnlMaster.Pfo.Variable Then
                    AnlSlaves.Add(AnlSlave)
                End If
            Next

            For Each AnlSlave As AnalisisDePaso In AnlSlaves
                If AnlSlave.Pfo.CantidadDeMuestras <= Paso.CantidadDeMuestrasDisponibles Then
                    Paso.ListaDeAnalisisDePaso.Add(AnlSlave)
                    AnlPool.Remove(AnlSlave)
                    ' Stops early once the budget or the four-analysis limit leaves nothing
                    ' available.
                    If Paso.CantidadDeMuestrasDisponibles <= 0 Then
                        Exit For
                    End If
                End If
            Next
            Pda.ListaDePasos.Add(Paso)
        End While
    End Sub

    ''' <summary>
    ''' Builds the capture configuration for one analysis on a channel. The result is Nothing when
    ''' the frequency has no mapped rate, when the averages or sample count are not positive, when
    ''' the variable is unknown or when the type is neither spectrum nor waveform.
    ''' </summary>
    Private Function GetAnlPFdo(ByVal Anl As Analisis, ByVal Chn As Integer) As FdoConfig
        If Anl.Tipo = Analisis.ETipoDeAnalisis.Espectro Then
            Dim Fs As Single = AnlEspGetFs(Anl.Frecuencia)
            ' Averages are capped so the capture fits 40960 samples, and the sample count is
            ' derived from the lines and the capped averages.
            Dim Promedios As Integer = Math.Min(Anl.Promedios, Dsp.GetMaxPromedios(40960, Anl.Cantidad, 0.75F, 0.21875F))
            Dim CantMuestras As Integer = Dsp.GetCantMuestras(Anl.Cantidad, Promedios, 0.75F, 0.21875F)
            Dim Var As FdoConfig.TipoDeVariable = AnlGetVar(Anl.Variable)
            If Fs <= 0.0F Then
                GetAnlPFdo = Nothing
            ElseIf Promedios <= 0 Then
                GetAnlPFdo = Nothing
            ElseIf CantMuestras <= 0 Then
                GetAnlPFdo = Nothing
            ElseIf Var < 0 Then
                GetAnlPFdo = Nothing
            Else
                GetAnlPFdo = New FdoConfig() With {.Canal = Chn, .Variable = Var, .FrecuenciaDeMuestreo = Fs, .CantidadDeMuestras = CantMuestras}
            End If
        ElseIf Anl.Tipo = Analisis.ETipoDeAnalisis.FormaDeOnda Then
            Dim Fs As Single = AnlFdoGetFs(Anl.Frecuencia)
            ' A waveform asks for at most 40960 samples, the same budget a step has.
            Dim CantMuestras As Integer = Math.Min(Anl.Cantidad, 40960)
            Dim Var As FdoConfig.TipoDeVariable = AnlGetVar(Anl.Variable)
            If Fs <= 0.0F Then
                GetAnlPFdo = Nothing
            ElseIf CantMuestras <= 0 Then
                GetAnlPFdo = Nothing
            ElseIf Var < 0 Then
                GetAnlPFdo = Nothing
            Else
                GetAnlPFdo = New FdoConfig() With {.Canal = Chn, .Variable = Var, .FrecuenciaDeMuestreo = Fs, .CantidadDeMuestras = CantMuestras}
            End If
        Else
            GetAnlPFdo = Nothing
        End If
    End Function

    ''' <summary>
    ''' Maps a spectrum's frequency value to its sampling rate, always at a ratio of 2.4. For
    ''' example, 600 gives 1500 and 37 gives 93.75. Any other value gives -1, which GetAnlPFdo
    ''' rejects.
    ''' </summary>
    Friend Shared Function AnlEspGetFs(ByVal frec As Integer) As Single
        Select Case frec
            Case 10000
                AnlEspGetFs = 24000.0F
            Case 5000
                AnlEspGetFs = 12000.0F
            Case 2500
                AnlEspGetFs = 6000.0F
            Case 1200
                AnlEspGetFs = 3000.0F
            Case 600
                AnlEspGetFs = 1500.0F
            Case 300
                AnlEspGetFs = 750.0F
            Case 150
                AnlEspGetFs = 375.0F
            Case 75
                AnlEspGetFs = 187.5F
            Case 37
                AnlEspGetFs = 93.75F
            Case Else
                AnlEspGetFs = -1.0F
        End Select
    End Function

    ''' <summary>
    ''' Maps a waveform's frequency value to the same sampling rate, except that the integer keys
    ''' 187 and 93 pick the fractional rates 187.5 and 93.75. Unknown values give -1.
    ''' </summary>
    Friend Shared Function AnlFdoGetFs(ByVal frec As Integer) As Single
        Select Case frec
            Case 24000
                AnlFdoGetFs = 24000.0F
            Case 12000
                AnlFdoGetFs = 12000.0F
            Case 6000
                AnlFdoGetFs = 6000.0F
            Case 3000
                AnlFdoGetFs = 3000.0F
            Case 1500
                AnlFdoGetFs = 1500.0F
            Case 750
                AnlFdoGetFs = 750.0F
            Case 375
                AnlFdoGetFs = 375.0F
            Case 187
                AnlFdoGetFs = 187.5F
            Case 93
                AnlFdoGetFs = 93.75F
            Case Else
                AnlFdoGetFs = -1.0F
        End Select
    End Function

    ''' <summary>
    ''' Unknown variables come back as -1 cast to the enum, which GetAnlPFdo rejects with its Var
    ''' &lt; 0 test.
    ''' </summary>
    Private Shared Function AnlGetVar(ByVal Variable As Analisis.EVariable) As FdoConfig.TipoDeVariable
        Select Case Variable
            Case Analisis.EVariable.Aceleracion
                Return FdoConfig.TipoDeVariable.Aceleracion
            Case Analisis.EVariable.Velocidad
                Return FdoConfig.TipoDeVariable.Velocidad
            Case Analisis.EVariable.Desplazamiento
                Return FdoConfig.TipoDeVariable.Desplazamiento
            Case Analisis.EVariable.Envolvente
                Return FdoConfig.TipoDeVariable.Envolvente
            Case Else
                Return CType(-1, FdoConfig.TipoDeVariable)
        End Select
    End Function

    ''' <summary>
    ''' An unknown model gives 0 channels, so that instrument gets no slots and no points.
    ''' </summary>
    Private Shared Function GetCantDeCanales(ByVal Modelo As String) As Integer
        Select Case Modelo
            Case "VSP200"
                Return 2
            Case "VSP400"
                Return 4
            Case "VSP800"
                Return 8
            Case Else
                Return 0
        End Select
    End Function

#End Region

#Region " CONEXION DE VSP "

    ''' <summary>
    ''' The service raises this event off the UI thread, so the label update is marshalled with
    ''' Invoke. Any exception from Invoke, for example once the form's handle is gone, is ignored.
    ''' </summary>
    Private Sub Vsp1_OnConnectionStatusChange(ByVal status As VspService.CxStatus) Handles Vsp1.OnConnectionStatusChange
        Try
            Me.Invoke(New VspService.ConnectionStatusChangeHandler(AddressOf Vsp1OnConnectionStatusChangeHnd), status)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each of the three known states gets its own text and color; any other status leaves the
    ''' label unchanged.
    ''' </summary>
    Private Sub Vsp1OnConnectionStatusChangeHnd(ByVal status As VspService.CxStatus)
        If status = VspService.CxStatus.Conectado Then
            L_Vsp1Status.Text = "CONECTADO"
            L_Vsp1Status.ForeColor = [Color].Green
        ElseIf status = VspService.CxStatus.Conectando Then
            L_Vsp1Status.Text = "CONECTANDO"
            L_Vsp1Status.ForeColor = [Color].Orange
        ElseIf status = VspService.CxStatus.Desconectado Then
            L_Vsp1Status.Text = "DESCONECTADO"
            L_Vsp1Status.ForeColor = [Color].Red
        End If
    End Sub

    Private Sub Vsp2_OnConnectionStatusChange(ByVal status As VspService.CxStatus) Handles Vsp2.OnConnectionStatusChange
        Try
            Me.Invoke(New VspService.ConnectionStatusChangeHandler(AddressOf Vsp2OnConnectionStatusChangeHnd), status)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Vsp2OnConnectionStatusChangeHnd(ByVal status As VspService.CxStatus)
        If status = VspService.CxStatus.Conectado Then
            L_Vsp2Status.Text = "CONECTADO"
            L_Vsp2Status.ForeColor = [Color].Green
        ElseIf status = VspService.CxStatus.Conectando Then
            L_Vsp2Status.Text = "CONECTANDO"
            L_Vsp2Status.ForeColor = [Color].Orange
        ElseIf status = VspService.CxStatus.Desconectado Then
            L_Vsp2Status.Text = "DESCONECTADO"
            L_Vsp2Status.ForeColor = [Color].Red
        End If
    End Sub

#End Region

#Region " ACTUALIZAR VARIABLES "

    ''' <summary>
    ''' Both instruments share one UI handler and pass their index through Invoke; exceptions are
    ''' ignored as in the connection handlers.
    ''' </summary>
    Private Sub Vsp1_OnVariablesUpdated() Handles Vsp1.OnVariablesUpdated
        Try
            Me.Invoke(New VspVariablesUpdatedHandler(AddressOf VspOnVariablesUpdatedHnd), 1)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Vsp2_OnVariablesUpdated() Handles Vsp2.OnVariablesUpdated
        Try
            Me.Invoke(New VspVariablesUpdatedHandler(AddressOf VspOnVariablesUpdatedHnd), 2)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Decides whether each of the instrument's rows is ready and copies its live readings. An
    ''' index other than 1 or 2 does nothing.
    ''' </summary>
    Private Sub VspOnVariablesUpdatedHnd(ByVal VspIdx As Integer)
        Dim Vsp As VspService
        Select Case VspIdx
            Case 1
                Vsp = Vsp1
            Case 2
                Vsp = Vsp2
            Case Else
                Exit Sub
        End Select

        LV_Rutas.BeginUpdate()
        For Each It As PuntoItem In LV_Rutas.Items
            If It.VspIndex = VspIdx Then
                ' Rows number channels from 1 and the service from 0, so CH3 reads service channel
                ' 2.
                Dim Chn As Integer = It.Channel - 1
                Dim VariableChn As Single

                ' The checks run in this order and the first one that fails sets the reason. A
                ' ready row needs a connection, an existing channel, an accelerometer on it, a
                ' 24000 sampling rate and a ready channel.
                If Vsp.ConnectionStatus <> VspService.CxStatus.Conectado Then
                    It.SensorReady = False
                    It.SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", It.SensorId, It.VspIndex, It.Channel)
                    It.SensorToolTipText = "Melrerix desconectado."
                ElseIf Chn >= Vsp.GetChnCount() Then
                    It.SensorReady = False
                    It.SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", It.SensorId, It.VspIndex, It.Channel)
                    It.SensorToolTipText = "Canal no disponible." & ControlChars.NewLine & "Verifique el modelo del Melrerix configurado."
                ElseIf Vsp.GetChnTipoDeSensor(Chn) = VspService.TipoDeSensor.None Then
                    It.SensorReady = False
                    It.SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", It.SensorId, It.VspIndex, It.Channel)
                    It.SensorToolTipText = "Canal deshabilitado." & ControlChars.NewLine & "Utilice el Confix para habilitar el canal " & It.Channel.ToString() & "."
                ElseIf Vsp.GetChnTipoDeSensor(Chn) <> VspService.TipoDeSensor.Acelerometro Then
                    It.SensorReady = False
                    It.SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", It.SensorId, It.VspIndex, It.Channel)
                    It.SensorToolTipText = "Tipo de sensor incorrecto." & ControlChars.NewLine & "Utilice el Confix para seleccionar un acelerómetro en el tipo de sensor del canal " & It.Channel.ToString() & "."
                ElseIf Vsp.GetFrecuenciaDeMuestreo() <> 24000.0F Then
                    It.SensorReady = False
                    It.SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", It.SensorId, It.VspIndex, It.Channel)
                    It.SensorToolTipText = "Frecuencia de muetreo incorrecta." & ControlChars.NewLine & "Utilice el Confix para seleccionar 24kHz en el frecuencia de muetreo y verificar las frecuencias máximas de medición."
                ElseIf Vsp.GetChnReady(Chn) = False Then
                    It.SensorReady = False
                    It.SensorToolTipTitle = String.Format("Sesor {0}, Melrerix{1}, Canal {2}", It.SensorId, It.VspIndex, It.Channel)
                    It.SensorToolTipText = "Falla de sensor." & ControlChars.NewLine & "Verifique la conexión del acelerómetro del canal  " & It.Channel.ToString() & "."
                Else
                    It.SensorReady = True
                    It.SensorToolTipTitle = ""
                    It.SensorToolTipText = ""
                End If

                If It.SensorReady Then

                    ' GetVariable reports success through its return value and the code then reads
                    ' VariableChn; a failed read shows "----" for that value only.
                    If Vsp.GetVariable(VariableChn, Chn, VspService.TipoDeVariable.Acl) Then
                        It.Acl = VariableChn
                    Else
                        It.Acl = -1.0F
                    End If

                    If Vsp.GetVariable(VariableChn, Chn, VspService.TipoDeVariable.Vel) Then
                        It.Vel = VariableChn
                    Else
                        It.Vel = -1.0F
                    End If

                    If Vsp.GetVariable(VariableChn, Chn, VspService.TipoDeVariable.Des) Then
                        It.Des = VariableChn
                    Else
                        It.Des = -1.0F
                    End If

                    If Vsp.GetVariable(VariableChn, Chn, VspService.TipoDeVariable.Env) Then
                        It.Env = VariableChn
                    Else
                        It.Env = -1.0F
                    End If
                Else
                    ' A row that is not ready loses all four readings, so its snapshot saves
                    ' nothing unless it becomes ready again.
                    It.Acl = -1.0F
                    It.Vel = -1.0F
                    It.Des = -1.0F
                    It.Env = -1.0F
                End If
            End If
        Next
        LV_Rutas.EndUpdate()
        LV_Rutas.Refresh()
    End Sub

#End Region

#Region " ANALIZAR PUNTOS "

    ''' <summary>
    ''' Builds the progress rows from both plans, snapshots the checked points and runs the captures
    ''' in a modal dialog. On OK it saves the results and closes with OK.
    ''' </summary>
    Private Sub B_Medir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_Medir.Click
        Dim CheckedItems As New List(Of ListViewItem)
        Dim AnalisisDiferentes As Integer = 0
        Dim Vsp1Ready As Boolean = False
        Dim Vsp2Ready As Boolean = False
        Dim AnalisisIndex As Integer

        ' Rows follow plan order, and each step's number restarts at 1 for each instrument.
        AnalisisIndex = 0
        m_Vsp1AnlItems = New List(Of AnalisisItem)
        For Each Paso As PasoDeAnalisis In m_Vsp1PlanDeAnalisis.ListaDePasos
            AnalisisIndex += 1
            AnalisisDiferentes += 1
            For Each AnlPaso As AnalisisDePaso In Paso.ListaDeAnalisisDePaso
                If AnlPaso.Medir Then
                    ' Each checked analysis's capture configuration is initialised before its row
                    ' is built.
                    AnlPaso.Pfo.Init()
                    Dim AnlItem As New AnalisisItem(1, AnalisisIndex, AnlPaso, AnalisisDiferentes)
                    m_Vsp1AnlItems.Add(AnlItem)
                    CheckedItems.Add(AnlItem)
                    Vsp1Ready = True
                End If
            Next
        Next

        AnalisisIndex = 0
        m_Vsp2AnlItems = New List(Of AnalisisItem)
        For Each Paso As PasoDeAnalisis In m_Vsp2PlanDeAnalisis.ListaDePasos
            AnalisisIndex += 1
            ' AnalisisDiferentes is not reset, so instrument 2's steps get BackColorIndex values
            ' after instrument 1's.
            AnalisisDiferentes += 1
            For Each AnlPaso As AnalisisDePaso In Paso.ListaDeAnalisisDePaso
                If AnlPaso.Medir Then
                    AnlPaso.Pfo.Init()
                    Dim AnlItem As New AnalisisItem(2, AnalisisIndex, AnlPaso, AnalisisDiferentes)
                    m_Vsp2AnlItems.Add(AnlItem)
                    CheckedItems.Add(AnlItem)
                    Vsp2Ready = True
                End If
            Next
        Next

        ' One date is shared by every point saved in this run.
        Dim FechaDeMedicion As Date = Now()
        Dim ItemsChecked As Integer = 0
        For Each Item As PuntoItem In LV_Rutas.Items
            If Item.Checked Then
                Item.TomarMedicion()
                ItemsChecked += 1
            End If
        Next
        ' This check comes after the rows are built, so an empty selection discards them without
        ' measuring.
        If ItemsChecked = 0 Then
            MsgBox("Seleccione al menos un punto para medir", MsgBoxStyle.Exclamation, AppService.Name)
            Exit Sub
        End If


        ' Checked points with no valid analyses give no rows; the dialog is then skipped and only
        ' the readings are saved.
        If CheckedItems.Count > 0 Then
            m_Vsp1PasoIndex = 0
            m_Vsp2PasoIndex = 0
            ' Both flags start True, so the instrument that finishes first does not end the run
            ' while the other is still busy.
            m_Vsp1Midiendo = True
            m_Vsp2Midiendo = True

            m_FormProgress = New FormVspProgress(CheckedItems, Vsp1Ready, Vsp2Ready)
            ' Any result other than OK stops both instruments and leaves without saving data or
            ' readings.
            If m_FormProgress.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Vsp1.PFdoStop()
                Vsp2.PFdoStop()
                Exit Sub
            Else
                For Each AnlItem As AnalisisItem In CheckedItems
                    AnlItem.Analisis.GuardarMedicion()
                Next
            End If
        End If

        For Each Item As PuntoItem In LV_Rutas.Items
            If Item.Checked Then
                Item.GuardarMedicion(FechaDeMedicion)
            End If
        Next
        DialogResult = Windows.Forms.DialogResult.OK : Me.Close()
    End Sub

    ''' <summary>
    ''' Starts the timer, then the first step on each instrument, then tells the dialog to begin. An
    ''' instrument with an empty plan finishes at once inside its MedirPaso call.
    ''' </summary>
    Private Sub m_FormProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_FormProgress.Load
        m_FormProgress.Show()
        Me.Timer.Start()
        Vsp1MedirPaso(m_Vsp1PasoIndex)
        Vsp2MedirPaso(m_Vsp2PasoIndex)
        m_FormProgress.Iniciar()
    End Sub

    ''' <summary>
    ''' Runs the given step on instrument 1, or moves on when it cannot. A started step waits for
    ''' OnPFdoFinished to advance; running past the last step clears the flag and may end the whole
    ''' run.
    ''' </summary>
    Private Sub Vsp1MedirPaso(ByVal PasoIndex As Integer)
        If PasoIndex < m_Vsp1PlanDeAnalisis.ListaDePasos.Count Then
            Dim Paso As PasoDeAnalisis = m_Vsp1PlanDeAnalisis.ListaDePasos(PasoIndex)
            Dim Pfo As New List(Of FdoConfig)
            For Each Anl As AnalisisDePaso In Paso.ListaDeAnalisisDePaso
                If Anl.Medir Then
                    Pfo.Add(Anl.Pfo)
                End If
            Next
            If Pfo.Count > 0 Then
                Vsp1.PFdoCfg = Pfo
                ' A start that fails refreshes the rows to show it and goes straight on to the
                ' next step. The recursion depth is at most the number of steps.
                If Vsp1.PFdoStart() = False Then
                    Vsp1ItemsUpdate()
                    m_Vsp1PasoIndex += 1
                    Vsp1MedirPaso(m_Vsp1PasoIndex)
                End If
            Else
                m_Vsp1PasoIndex += 1
                Vsp1MedirPaso(m_Vsp1PasoIndex)
            End If
        Else
            m_Vsp1Midiendo = False
            If m_Vsp2Midiendo = False Then
                VspMedirEnd()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same chain as Vsp1MedirPaso, for instrument 2.
    ''' </summary>
    Private Sub Vsp2MedirPaso(ByVal PasoIndex As Integer)
        If PasoIndex < m_Vsp2PlanDeAnalisis.ListaDePasos.Count Then
            Dim Paso As PasoDeAnalisis = m_Vsp2PlanDeAnalisis.ListaDePasos(PasoIndex)
            Dim Pfo As New List(Of FdoConfig)
            For Each Anl As AnalisisDePaso In Paso.ListaDeAnalisisDePaso
                If Anl.Medir Then
                    Pfo.Add(Anl.Pfo)
                End If
            Next
            If Pfo.Count > 0 Then
                Vsp2.PFdoCfg = Pfo
                If Vsp2.PFdoStart() = False Then
                    Vsp2ItemsUpdate()
                    m_Vsp2PasoIndex = PasoIndex + 1
                    Vsp2MedirPaso(m_Vsp2PasoIndex)
                End If
            Else
                m_Vsp2PasoIndex = PasoIndex + 1
                Vsp2MedirPaso(m_Vsp2PasoIndex)
            End If
        Else
            m_Vsp2Midiendo = False
            If m_Vsp1Midiendo = False Then
                VspMedirEnd()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes a last status copy from both services before the final refresh, so the dialog ends
    ''' with every row's final state.
    ''' </summary>
    Private Sub VspMedirEnd()
        Me.Timer.Stop()
        Vsp1_OnPFdoStatusUpdated()
        Vsp2_OnPFdoStatusUpdated()
        VspItemsUpdate()
        m_FormProgress.Terminar()
    End Sub

#End Region

#Region " Vsps "

    ''' <summary>
    ''' Marshalled onto the UI thread like the other service events.
    ''' </summary>
    Private Sub Vsp1_OnPFdoFinished(ByVal Cancel As Boolean) Handles Vsp1.OnPFdoFinished
        Try
            Me.Invoke(New VspService.PFdoFinishedHandler(AddressOf Vsp1OnPFdoFinishedHnd), Cancel)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A cancelled capture does not advance, so this chain stops without reaching VspMedirEnd.
    ''' </summary>
    Private Sub Vsp1OnPFdoFinishedHnd(ByVal Cancel As Boolean)
        If Cancel = False Then
            m_Vsp1PasoIndex += 1
            Vsp1MedirPaso(m_Vsp1PasoIndex)
        End If
    End Sub

    Private Sub Vsp2_OnPFdoFinished(ByVal Cancel As Boolean) Handles Vsp2.OnPFdoFinished
        Try
            Me.Invoke(New VspService.PFdoFinishedHandler(AddressOf Vsp2OnPFdoFinishedHnd), Cancel)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Vsp2OnPFdoFinishedHnd(ByVal Cancel As Boolean)
        If Cancel = False Then
            m_Vsp2PasoIndex += 1
            Vsp2MedirPaso(m_Vsp2PasoIndex)
        End If
    End Sub

#End Region

#Region " TIMER "

    ''' <summary>
    ''' Refreshes the progress rows while captures run; VspMedirEnd stops it.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        VspItemsUpdate()
    End Sub

#End Region

#Region " PROGRESO "

    ''' <summary>
    ''' Both instruments add to the shared totals between one reset and the SetAnalisis call.
    ''' </summary>
    Private Sub VspItemsUpdate()
        m_AnlTotal = 0
        m_AnlMedidos = 0
        m_FormProgress.ListaDeAnalisis.BeginUpdate()
        Vsp1ItemsUpdate()
        Vsp2ItemsUpdate()
        m_FormProgress.ListaDeAnalisis.EndUpdate()
        m_FormProgress.ListaDeAnalisis.Refresh()
        m_FormProgress.SetAnalisis(m_AnlMedidos, m_AnlTotal)
    End Sub

#End Region

#Region " ANALISIS ITEMS "

    ''' <summary>
    ''' Runs on the thread that raises the event, without Invoke. The lock keeps the copy from
    ''' interleaving with Vsp1ItemsUpdate.
    ''' </summary>
    Private Sub Vsp1_OnPFdoStatusUpdated() Handles Vsp1.OnPFdoStatusUpdated
        SyncLock m_Vsp1Lock
            For Each It As AnalisisItem In m_Vsp1AnlItems
                It.UpdateStatus()
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Progress counts samples: finished rows count in full and rows still measuring or
    ''' transmitting count their measured samples. For example, 16384 finished plus 4096 of 8192
    ''' measured gives CInt(100 * 20480 / 24576) = 83.
    ''' </summary>
    Private Sub Vsp1ItemsUpdate()
        Dim Muestras As Integer = 0
        Dim Medidos As Integer = 0
        SyncLock m_Vsp1Lock
            For Each It As AnalisisItem In m_Vsp1AnlItems
                It.UpdateItem()
                ' Totals count analyses, not rows, so a row that merges a waveform and a spectrum
                ' counts as 2, and as 2 measured when it ends Ok.
                m_AnlTotal += It.Analisis.Anls.Count
                Muestras += It.CantidadDeMuestras
                If It.Estado = FdoConfig.EstadoDeMedicion.Terminado Then
                    Medidos += It.CantidadDeMuestras
                    If It.Resultado = FdoConfig.ResultadoDeMedicion.Ok Then
                        m_AnlMedidos += It.Analisis.Anls.Count
                    End If
                ElseIf It.Estado = FdoConfig.EstadoDeMedicion.Midiendo Or It.Estado = FdoConfig.EstadoDeMedicion.Transmitiendo Then
                    Medidos += It.CantidadDeMuestrasMedidas
                End If
            Next
        End SyncLock
        ' With no rows the progress bar is not updated, which avoids dividing by zero.
        If Muestras > 0 Then
            m_FormProgress.Vsp1SetProgreso(CInt(100 * Medidos / Muestras))
        End If
    End Sub

    ''' <summary>
    ''' Same as Vsp1_OnPFdoStatusUpdated, under instrument 2's lock.
    ''' </summary>
    Private Sub Vsp2_OnPFdoStatusUpdated() Handles Vsp2.OnPFdoStatusUpdated
        SyncLock m_Vsp2Lock
            For Each It As AnalisisItem In m_Vsp2AnlItems
                It.UpdateStatus()
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' Same as Vsp1ItemsUpdate for instrument 2, adding to the same totals.
    ''' </summary>
    Private Sub Vsp2ItemsUpdate()
        Dim Muestras As Integer = 0
        Dim Medidos As Integer = 0
        SyncLock m_Vsp2Lock
            For Each It As AnalisisItem In m_Vsp2AnlItems
                It.UpdateItem()
                m_AnlTotal += It.Analisis.Anls.Count
                Muestras += It.CantidadDeMuestras
                If It.Estado = FdoConfig.EstadoDeMedicion.Terminado Then
                    Medidos += It.CantidadDeMuestras
                    If It.Resultado = FdoConfig.ResultadoDeMedicion.Ok Then
                        m_AnlMedidos += It.Analisis.Anls.Count
                    End If
                ElseIf It.Estado = FdoConfig.EstadoDeMedicion.Midiendo Or It.Estado = FdoConfig.EstadoDeMedicion.Transmitiendo Then
                    Medidos += It.CantidadDeMuestrasMedidas
                End If
            Next
        End SyncLock
        If Muestras > 0 Then
            m_FormProgress.Vsp2SetProgreso(CInt(100 * Medidos / Muestras))
        End If
    End Sub

#End Region

#Region " IMPRIMIR PUNTOS "

    ''' <summary>
    ''' Resetting the paging state makes the first PrintPage work out the page count for this job.
    ''' </summary>
    Private Sub B_Imprimir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles B_Imprimir.Click
        PrintDocument = New System.Drawing.Printing.PrintDocument
        PrintDialog.Document = PrintDocument
        If PrintDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                CantidadDePaginas = 0
                NumeroDePagina = 0
                ItemPorPagina = 0
                PrintDocument.Print()
            Catch ex As Exception
                MsgBox("No se pudo imprimir la lista de puntos.", MsgBoxStyle.Critical, AppService.Name)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lays out header, title, column header, rows and footer inside the margins, then asks for
    ''' another page until the count is reached.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument.PrintPage
        NumeroDePagina += 1

        Dim EncabezadoLugar As New Rectangle(e.MarginBounds.X, e.MarginBounds.Y, e.MarginBounds.Width, IMP_ENCABEZADO_HEIGHT)
        Dim PieLugar As New Rectangle(e.MarginBounds.X, e.MarginBounds.Bottom - IMP_PIE_HEIGHT, e.MarginBounds.Width, IMP_PIE_HEIGHT)
        Dim TituloLugar As New Rectangle(e.MarginBounds.X + IMP_MARGEN, EncabezadoLugar.Bottom + IMP_MARGEN, e.MarginBounds.Width - 2 * IMP_MARGEN, IMP_TITULO_HEIGHT)
        Dim HeaderLugar As New Rectangle(e.MarginBounds.X + IMP_MARGEN, TituloLugar.Bottom + IMP_MARGEN, e.MarginBounds.Width - 2 * IMP_MARGEN, IMP_HEADER_HEIGHT)
        ' Rows fill from below the column header down to 20 pixels above the footer.
        Dim ItemsLugar As Rectangle = New Rectangle(e.MarginBounds.X + IMP_MARGEN, HeaderLugar.Bottom, e.MarginBounds.Width - 2 * IMP_MARGEN, PieLugar.Top - HeaderLugar.Bottom - 20)

        SetCantidadDePaginas(ItemsLugar.Height)
        PrintEncabezado(e.Graphics, EncabezadoLugar)
        PrintTitulo(e.Graphics, TituloLugar)
        PrintHeader(e.Graphics, HeaderLugar)
        PrintItems(e.Graphics, ItemsLugar)
        PrintPie(e.Graphics, PieLugar)

        e.HasMorePages = (NumeroDePagina < CantidadDePaginas)
    End Sub

    ''' <summary>
    ''' The page count is computed once per print job, on the first page. 24 is one row's height,
    ''' IMP_ITEM_HEIGHT. For example, a height of 600 gives 25 rows per page, so 60 points need 3
    ''' pages. An empty list still prints one page.
    ''' </summary>
    Private Sub SetCantidadDePaginas(ByVal Alto As Integer)
        If CantidadDePaginas = 0 Then
            ItemPorPagina = Math.Floor(Alto / 24.0#)
            CantidadDePaginas = Math.Ceiling(LV_Rutas.Items.Count / ItemPorPagina)
            If CantidadDePaginas = 0 Then CantidadDePaginas = 1
        End If
    End Sub

    ''' <summary>
    ''' Logo at the left, route name centered, and application name above the date at the right.
    ''' </summary>
    Private Sub PrintEncabezado(ByVal g As Graphics, ByVal Lugar As Rectangle)
        Dim RegioImprimible As New Region(Lugar)
        g.Clip = RegioImprimible

        Dim FaceT As New Font(IMP_FONT_FAMILY, 10.0F, FontStyle.Regular)
        Dim FaceF As New Font(IMP_FONT_FAMILY, 8.0F, FontStyle.Regular)

        Dim SFR As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
        Dim SFC As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

        Dim Nombre As String = AppService.Name
        Dim Fecha As String = Now.ToShortDateString()

        Dim WidthLogo As Integer = PB_Dalnolix.Width
        Dim WidthNombre As Integer = CInt(g.MeasureString(Nombre, FaceT).Width)
        Dim WidthFecha As Integer = CInt(g.MeasureString(Fecha, FaceF).Width)
        ' The side width is the widest of logo, name and date plus a margin. The centered text
        ' area loses that width on both sides.
        Dim Ancho As Integer = Math.Max(WidthLogo, Math.Max(WidthNombre, WidthFecha)) + IMP_MARGEN

        Dim LugarDeTexto As New Rectangle(Lugar.X + Ancho, Lugar.Y, Lugar.Width - 2 * Ancho, Lugar.Height)
        Dim LugarDeLogo As New Rectangle(Lugar.X, Lugar.Y, PB_Dalnolix.Width, PB_Dalnolix.Height)
        Dim LugarDeNombre As New Rectangle(LugarDeTexto.Right, Lugar.Y, Ancho, CInt(Lugar.Height / 2.0#))
        Dim LugarDeFecha As New Rectangle(LugarDeNombre.Left, LugarDeNombre.Bottom, LugarDeNombre.Width, LugarDeNombre.Height)

        g.DrawImage(PB_Dalnolix.Image, Lugar.X, Lugar.Y, PB_Dalnolix.Width, PB_Dalnolix.Height)
        g.DrawLine(Pens.Black, Lugar.Left, Lugar.Bottom, Lugar.Right, Lugar.Bottom)
        g.DrawString("RUTA" & ControlChars.NewLine & m_VcdFile.Rutas(m_VcdRutaIdx).Nombre, FaceT, Brushes.Black, LugarDeTexto, SFC)
        g.DrawString(Nombre, FaceT, Brushes.Black, LugarDeNombre, SFR)
        g.DrawString(Fecha, FaceF, Brushes.Black, LugarDeFecha, SFR)
    End Sub

    Private Sub PrintTitulo(ByVal g As Graphics, ByVal Lugar As Rectangle)
        Dim RegioImprimible As New Region(Lugar)
        g.Clip = RegioImprimible

        Dim FaceT As New Font(IMP_FONT_FAMILY, 12.0F, FontStyle.Underline)

        Dim SFC As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}

        g.DrawString("LISTADO DE CONEXIONES", FaceT, Brushes.Black, Lugar, SFC)
    End Sub

    ''' <summary>
    ''' Column shares are 32, 32, 12, 12 and 12 percent of the width, the same as in PrintItem, so
    ''' headers line up with rows.
    ''' </summary>
    Private Sub PrintHeader(ByVal g As Graphics, ByVal Lugar As Rectangle)
        Dim MaquinaL As New Rectangle(Lugar.X, Lugar.Y, CInt(0.32 * Lugar.Width), Lugar.Height)
        Dim PuntoL As New Rectangle(MaquinaL.Right, Lugar.Y, CInt(0.32 * Lugar.Width), Lugar.Height)
        Dim VspsL As New Rectangle(PuntoL.Right, Lugar.Y, CInt(0.12 * Lugar.Width), Lugar.Height)
        Dim CanalL As New Rectangle(VspsL.Right, Lugar.Y, CInt(0.12 * Lugar.Width), Lugar.Height)
        Dim SensorL As New Rectangle(CanalL.Right, Lugar.Y, CInt(0.12 * Lugar.Width), Lugar.Height)

        Dim RegioImprimible As New Region(Lugar)
        g.Clip = RegioImprimible

        g.FillRectangle(Brushes.Silver, Lugar)

        Dim SFL As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
        Dim SFC As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}

        Dim FontB As New Font(IMP_FONT_FAMILY, 8.0F, FontStyle.Bold)
        g.DrawString("MÁQUINA", FontB, Brushes.Black, MaquinaL, SFL)
        g.DrawString("PUNTO", FontB, Brushes.Black, PuntoL, SFL)
        g.DrawString("MELRERIX", FontB, Brushes.Black, VspsL, SFC)
        g.DrawString("CANAL", FontB, Brushes.Black, CanalL, SFC)
        g.DrawString("SENSOR", FontB, Brushes.Black, SensorL, SFC)

    End Sub

    ''' <summary>
    ''' Prints this page's slice of rows. For example, with 25 rows per page, page 2 prints items 25
    ''' to 49, and the last page stops at the item count.
    ''' </summary>
    Private Sub PrintItems(ByVal g As Graphics, ByVal Lugar As System.Drawing.Rectangle)
        Dim IndexI As Integer = (NumeroDePagina - 1) * ItemPorPagina
        Dim IndexE As Integer = IndexI + ItemPorPagina
        If IndexE > LV_Rutas.Items.Count Then
            IndexE = LV_Rutas.Items.Count
        End If

        Dim ItemIndex As Integer = 0
        For Index As Integer = IndexI To IndexE - 1
            Dim ItemLugar As New Rectangle(Lugar.X, Lugar.Y + ItemIndex * IMP_ITEM_HEIGHT, Lugar.Width, IMP_ITEM_HEIGHT)
            Dim Item As ListViewItem = LV_Rutas.Items(Index)
            ' Stripes restart on each page: the first row is white, then gainsboro, and so on.
            If (ItemIndex And 1) = 0 Then
                PrintItem(g, ItemLugar, CType(Item, PuntoItem), Brushes.White)
            Else
                PrintItem(g, ItemLugar, CType(Item, PuntoItem), Brushes.Gainsboro)
            End If
            ItemIndex += 1
        Next
    End Sub

    Private Sub PrintItem(ByVal g As Graphics, ByVal Lugar As Rectangle, ByVal Item As PuntoItem, ByVal BackColor As Brush)
        Dim MaquinaL As New Rectangle(Lugar.X, Lugar.Y, CInt(0.32 * Lugar.Width), Lugar.Height)
        Dim PuntoL As New Rectangle(MaquinaL.Right, Lugar.Y, CInt(0.32 * Lugar.Width), Lugar.Height)
        Dim VspsL As New Rectangle(PuntoL.Right, Lugar.Y, CInt(0.12 * Lugar.Width), Lugar.Height)
        Dim CanalL As New Rectangle(VspsL.Right, Lugar.Y, CInt(0.12 * Lugar.Width), Lugar.Height)
        Dim SensorL As New Rectangle(CanalL.Right, Lugar.Y, CInt(0.12 * Lugar.Width), Lugar.Height)

        Dim RegioImprimible As New Region(Lugar)
        g.Clip = RegioImprimible

        g.FillRectangle(BackColor, Lugar)

        Dim SFL As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
        Dim SFC As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}

        Dim FontL As New Font(IMP_FONT_FAMILY, 8.0F, FontStyle.Regular)
        ' Sub-items are picked by each column's DisplayIndex, so the printed text follows the
        ' current column order of the list.
        g.DrawString(Item.SubItems(CH_Maquina.DisplayIndex).Text, FontL, Brushes.Black, MaquinaL, SFL)
        ' The point's name is followed by its number and direction letter, for example "Motor lado
        ' libre  (3H)".
        g.DrawString(Item.SubItems(CH_Punto.DisplayIndex).Text & "  (" & Item.UbicacionDelSensor & ")", FontL, Brushes.Black, PuntoL, SFL)
        g.DrawString(Item.SubItems(CH_Melrerix.DisplayIndex).Text, FontL, Brushes.Black, VspsL, SFC)
        g.DrawString(Item.SubItems(CH_Canal.DisplayIndex).Text, FontL, Brushes.Black, CanalL, SFC)
        g.DrawString(Item.SubItems(CH_Sensor.DisplayIndex).Text, FontL, Brushes.Black, SensorL, SFC)
    End Sub

    ''' <summary>
    ''' The file name is near-aligned on the left, and "Página n de m" is right-aligned in a box 10
    ''' pixels wider than its text.
    ''' </summary>
    Private Sub PrintPie(ByVal g As Graphics, ByVal Lugar As Rectangle)
        Dim RegioImprimible As New Region(Lugar)
        g.Clip = RegioImprimible

        g.DrawLine(Pens.Black, Lugar.Left, Lugar.Top, Lugar.Right, Lugar.Top)

        Dim FaceF As New Font(IMP_FONT_FAMILY, 8.0F, FontStyle.Regular)

        Dim PgNroTxt As String = "Página " & NumeroDePagina.ToString() & " de " & CantidadDePaginas.ToString()
        Dim PgNroWidth As Single = g.MeasureString(PgNroTxt, FaceF).Width + 10
        Dim PgNroLugar As Rectangle = New Rectangle(CInt(Lugar.Right - PgNroWidth), Lugar.Y, CInt(PgNroWidth), Lugar.Height)
        Dim FileLugar As Rectangle = New Rectangle(Lugar.X, Lugar.Y, Lugar.Width - PgNroLugar.Width, Lugar.Height)
        Dim SFL As New StringFormat With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Near}
        Dim SFR As New StringFormat With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Near, .FormatFlags = StringFormatFlags.LineLimit}

        g.DrawString(m_VcdFileName, FaceF, Brushes.Black, FileLugar, SFL)
        g.DrawString(PgNroTxt, FaceF, Brushes.Black, PgNroLugar, SFR)
    End Sub

#End Region

End Class
