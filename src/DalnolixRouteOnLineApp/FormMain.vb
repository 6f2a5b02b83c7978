' Main window of a desktop tool that opens a binary route file, lets the user pick one route, and
' shows that route's accelerometer points in an owner-drawn list with their measured values. From
' there it runs a measurement dialog, marks the file as changed, and writes it back. The open,
' save and close routines share four fields: the loaded file, its path, the selected route index
' and the changed flag. RutasCerrar must succeed before any new file is opened or the window
' closes. Main either registers a firewall rule (relaunching itself elevated if needed) and exits,
' or runs this form.
Imports Dalnolix.VCR.Service, Dalnolix.VCR.Entities
Imports Dalnolix.Melrerix.Service

Public Class FormMain

#Region " Windows APIs "

    ''' <summary>
    ''' Sequential ANSI layout so the structure marshals as the record ShellExecuteExA reads; Main
    ''' sets cbSize to the marshalled size before the call.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi)> Public Structure SHELLEXECUTEINFO
        Public cbSize As Integer
        Public fMask As Integer
        Public hwnd As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> Public lpVerb As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> Public lpFile As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> Public lpParameters As String
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> Public lpDirectory As String
        Public nShow As Integer
        Public hInstApp As Integer
        Public lpIDList As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStr)> Public lpClass As String
        Public hkeyClass As Integer
        Public dwHotKey As Integer
        Public hIcon As Integer
        Public hProcess As Integer
    End Structure

    Private Declare Ansi Function CloseHandle Lib "kernel32.dll" (ByVal hObject As Integer) As Boolean

    Private Declare Ansi Function GetLastError Lib "kernel32.dll" () As UInteger

    Private Declare Ansi Function WaitForSingleObject Lib "kernel32.dll" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer

    ''' <summary>
    ''' Aliased to the ANSI entry point to match the LPStr string fields of SHELLEXECUTEINFO.
    ''' </summary>
    Private Declare Ansi Function ShellExecuteEx Lib "shell32.dll" Alias "ShellExecuteExA" (ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean

    Private Declare Ansi Function GetExitCodeProcess Lib "kernel32.dll" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Boolean

    Private Declare Ansi Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    Private Declare Ansi Function MessageBox Lib "user32.dll" Alias "MessageBoxA" (ByVal hWnd As Integer, ByVal Text As String, ByVal Caption As String, ByVal [Type] As UInteger) As Integer

#End Region

    ''' <summary>
    ''' The order of the Add calls below fixes each image's index, which must match the EIcon values
    ''' used by PuntoItem and LV_Rutas_DrawSubItem.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        '
        'Inicializar los iconos
        '

        Me.IL_Iconos.Images.Add(My.Resources.Ruta_24x24_256c.ToBitmap)
        Me.IL_Iconos.Images.Add(My.Resources.Maquina_24x24_256c.ToBitmap)
        Me.IL_Iconos.Images.Add(My.Resources.Punto_Vertical_24x24_256c.ToBitmap)
        Me.IL_Iconos.Images.Add(My.Resources.Punto_Horizontal_24x24_256c.ToBitmap)
        Me.IL_Iconos.Images.Add(My.Resources.Punto_Axial_24x24_256c.ToBitmap)
        Me.IL_Iconos.Images.Add(My.Resources.Punto_Corriente_24x24_256c.ToBitmap)

        ' Index 0 is the empty box and index 1 the ticked box; LV_Rutas_DrawSubItem picks between
        ' them by the row's Checked state.
        Me.IL_CheckBox.Images.Add(My.Resources.CheckBox_UnChecked.ToBitmap)
        Me.IL_CheckBox.Images.Add(My.Resources.CheckBox_Checked.ToBitmap)
    End Sub

    ''' <summary>
    ''' Each value is an index into IL_Iconos, so its order must follow the Add calls in New.
    ''' </summary>
    Private Enum EIcon As Integer
        Ruta
        Maquina
        PuntoVertical
        PuntoHorizontal
        PuntoAxial
        PuntoDeCorriente
    End Enum
    ''' <summary>
    ''' Turns on optimized double buffering so the owner-drawn rows repaint without visible flicker.
    ''' </summary>
    Private Class RutaListView : Inherits ListView

        Public Sub New()
            MyBase.New()

            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

    End Class
    ''' <summary>
    ''' One list row that keeps the route, machine and point it shows. Sub-items 1 to 5 hold the
    ''' machine name, the point name, and the acceleration, velocity and envelope readings; 3 to 5
    ''' are filled by SetItem.
    ''' </summary>
    Private Class PuntoItem : Inherits ListViewItem

        Private m_Ruta As Ruta, m_Maquina As Maquina, m_Punto As Punto

        Public Sub New(ByVal Rta As Ruta, ByVal Maq As Maquina, ByVal Pnt As Punto)
            MyBase.New()

            m_Ruta = Rta
            m_Maquina = Maq
            m_Punto = Pnt

            Me.SubItems.Add(m_Maquina.Nombre)
            Me.SubItems.Add(m_Punto.Nombre)
            Me.SubItems.Add("")
            Me.SubItems.Add("")
            Me.SubItems.Add("")

            ' The icon follows the sensor and its direction; velocity points use the same
            ' direction icons as accelerometer points, and current points use a single icon.
            If m_Punto.Sensor = Punto.ESensor.Acelerometro Then
                Select Case m_Punto.Direccion
                    Case Punto.EDireccion.Vertical : Me.ImageIndex = EIcon.PuntoVertical
                    Case Punto.EDireccion.Horizontal : Me.ImageIndex = EIcon.PuntoHorizontal
                    Case Punto.EDireccion.Axial : Me.ImageIndex = EIcon.PuntoAxial
                End Select
            ElseIf m_Punto.Sensor = Punto.ESensor.Corriente Then
                Me.ImageIndex = EIcon.PuntoDeCorriente
            ElseIf m_Punto.Sensor = Punto.ESensor.Velocidad Then
                Select Case m_Punto.Direccion
                    Case Punto.EDireccion.Vertical : Me.ImageIndex = EIcon.PuntoVertical
                    Case Punto.EDireccion.Horizontal : Me.ImageIndex = EIcon.PuntoHorizontal
                    Case Punto.EDireccion.Axial : Me.ImageIndex = EIcon.PuntoAxial
                End Select
            End If

            SetItem()
        End Sub

        ''' <summary>
        ''' A negative reading counts as unavailable and shows "----"; for example an acceleration
        ''' of 1.234 shows "1.23" and a velocity of 4.56 shows "4.6". The constructor calls this,
        ''' and so does RutasMedir after a successful measurement.
        ''' </summary>
        Public Sub SetItem()
            If m_Punto.MedicionRealizada Then
                If m_Punto.MedicionAceleracion >= 0.0! Then Me.SubItems(3).Text = m_Punto.MedicionAceleracion.ToString("F2") Else Me.SubItems(3).Text = "----"
                If m_Punto.MedicionVelocidad >= 0.0! Then Me.SubItems(4).Text = m_Punto.MedicionVelocidad.ToString("F1") Else Me.SubItems(4).Text = "----"
                If m_Punto.MedicionEnvolvente >= 0.0! Then Me.SubItems(5).Text = m_Punto.MedicionEnvolvente.ToString("F2") Else Me.SubItems(5).Text = "----"

                ' The tick mirrors MedicionRealizada; LV_Rutas_ItemCheck keeps the user from
                ' changing it.
                Me.Checked = True
            Else
                Me.SubItems(3).Text = "----"
                Me.SubItems(4).Text = "----"
                Me.SubItems(5).Text = "----"

                Me.Checked = False
            End If
        End Sub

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

    End Class

    ''' <summary>
    ''' These are proportions, not final sizes: P_Rutas_SizeChanged rescales them to the list width.
    ''' Here the full width is 704 and columns 1 to 5 sum to 680.
    ''' </summary>
    Private m_Column0Width As Integer = 24
    Private m_Column1Width As Integer = 160
    Private m_Column2Width As Integer = m_Column1Width
    Private m_Column3Width As Integer = 120
    Private m_Column4Width As Integer = m_Column3Width
    Private m_Column5Width As Integer = m_Column3Width
    Private m_ColumnTWidth As Integer = m_Column0Width + m_Column1Width + m_Column2Width + m_Column3Width + m_Column4Width + m_Column5Width
    Private m_Column15Width As Integer = m_Column1Width + m_Column2Width + m_Column3Width + m_Column4Width + m_Column5Width
    ''' <summary>
    ''' Left-aligned format for names and centered format for the numeric columns and most headers.
    ''' </summary>
    Private m_ItemSFL As New StringFormat() With {.Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}
    Private m_ItemSFC As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.LineLimit}

    ''' <summary>
    ''' State of the open file. m_VcdFile is Nothing and m_VcdRutaIdx is -1 when nothing is open;
    ''' m_VcdFileName is kept after closing so the next Open dialog can start from it.
    ''' </summary>
    Private m_VcdFile As VcrFile
    Private m_VcdChanged As Boolean = False
    Private m_VcdChdDate As Date
    Private m_VcdFileName As String
    Private m_VcdRutaIdx As Integer


#Region " File Association Methods "

    ''' <summary>
    ''' GetCommandLineArgs puts the executable path at index 0, so a length of 2 means a single
    ''' argument, which is treated as a file to open.
    ''' </summary>
    Private Sub FormMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not VspService.Init() Then MsgBox("Error al iniciar la librería de comunicación de Melrerix", MsgBoxStyle.Critical, AppService.Name)

        Dim ParAct() As String = System.Environment.GetCommandLineArgs()

        If ParAct IsNot Nothing AndAlso ParAct.Length = 2 Then
            RutasAbrir(ParAct(1))
        End If
    End Sub
    ''' <summary>
    ''' Closing is cancelled when RutasCerrar returns False, that is when the user cancels the save
    ''' prompt or the save does not succeed.
    ''' </summary>
    Private Sub FormMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        e.Cancel = Not RutasCerrar()

    End Sub


    ''' <summary>
    ''' Uses the native MessageBox, owned by the window found by title, because this runs from Main
    ''' outside any form loop. The sub-code is added only when nonzero, e.g. "Codigo de error: 1100
    ''' (5)".
    ''' </summary>
    Private Shared Sub ShowFwMsg(ByVal ErrCode As UInteger, Optional ByVal ErrSubCode As UInteger = 0UI)
        Dim Msg As String

        Try
            System.Windows.Forms.Application.EnableVisualStyles()
        Catch ex As System.Exception
        End Try

        Dim hWnd As Integer = FindWindow(Nothing, AppTitle)

        Msg = "No se pudo configurar el firewall adecuadamente" & vbCrLf & vbCrLf & "Codigo de error: " & ErrCode.ToString
        If ErrSubCode > 0 Then Msg &= " (" & ErrSubCode.ToString & ")"

        MessageBox(hWnd, Msg, AppTitle, &H30UI)
    End Sub
    ''' <summary>
    ''' Arg holds only the real arguments. "/Install" tries to add the firewall rule directly and,
    ''' on failure on OS major version 6 or later, relaunches itself elevated with "/AdmInstall".
    ''' Any error is shown as 1000, 1100, 1200 or the child's exit code. Both install modes return
    ''' without showing the form; any other argument list starts the UI.
    ''' </summary>
    <STAThread()> _
    Public Shared Function Main(ByVal Arg() As String) As Integer
        Dim Wi As SHELLEXECUTEINFO, hRC As Integer

        If Not Arg Is Nothing AndAlso Arg.Length = 1 Then
            If Arg(0) = "/Install" Then
                If Not FirewallService.AddApp(RuleName, AppTitle, Application.ExecutablePath) Then
                    If System.Environment.OSVersion.Version.Major >= 6 Then
                        '
                        'Vista to Seven
                        '
                        Wi = New SHELLEXECUTEINFO
                        Wi.hwnd = FindWindow(Nothing, AppTitle)
                        Wi.cbSize = System.Runtime.InteropServices.Marshal.SizeOf(Wi)
                        Wi.lpVerb = "runas"
                        Wi.lpFile = Application.ExecutablePath
                        Wi.lpParameters = "/AdmInstall"
                        Wi.nShow = 5 'SW_SHOW
                        Wi.fMask = 64 'SEE_MASK_NOCLOSEPROCESS
                        ' The returned process handle is needed for the wait and the exit code; if
                        ' the launch or elevation fails the call returns False and code 1100 is
                        ' shown.
                        If ShellExecuteEx(Wi) Then
                            ' A timeout of -1 waits with no limit until the elevated copy has
                            ' finished adding the rule.
                            WaitForSingleObject(Wi.hProcess, -1)
                            If GetExitCodeProcess(Wi.hProcess, hRC) Then
                                ' The handle is closed in both branches, before the error message
                                ' is shown.
                                CloseHandle(Wi.hProcess)
                                If hRC <> 0 Then
                                    ShowFwMsg(CUInt(hRC))
                                End If
                            Else
                                CloseHandle(Wi.hProcess)
                                ShowFwMsg(1200UI, GetLastError())
                            End If
                        Else
                            ShowFwMsg(1100UI, GetLastError())
                        End If
                    Else
                        '
                        'Windows previot to Vista
                        '
                        ShowFwMsg(1000UI)
                    End If
                End If
                Return 0
            ElseIf Arg(0) = "/AdmInstall" Then
                If FirewallService.AddApp(RuleName, AppTitle, Application.ExecutablePath) Then
                    Return 0
                Else
                    ' The elevated copy's exit code; the parent reads it and passes it to
                    ' ShowFwMsg.
                    Return 2000
                End If
            End If
        End If

        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New FormMain)

        Return 0
    End Function

#End Region


    ''' <summary>
    ''' Used both as the window title searched by FindWindow and as the rule's display name.
    ''' </summary>
    Private Const AppTitle As String = "Route OnLine 1.0"
    Private Const RuleName As String = "Route.OnLine"
    Private Const RuleDesc As String = "Route OnLine 1.0"


#Region " Rutas "

    '
    'Rutas - Method
    '
    Private Sub RutasUnLoad()
        ' Clears the view after RutasCerrar has reset the state: hides the panel, empties the list
        ' and header, and disables Save and Measure.
        P_Rutas.Visible = False

        LV_Rutas.BeginUpdate()
        LV_Rutas.SelectedItems.Clear()
        LV_Rutas.Items.Clear()
        LV_Rutas.EndUpdate()
        TB_Ruta.Text = ""
        TB_Archivo.Text = ""
        TB_Archivo.ToolTipText = ""

        TBB_Guardar.Enabled = False
        TBB_Medir.Enabled = False
    End Sub
    ''' <summary>
    ''' Rebuilds the rows between BeginUpdate and EndUpdate so the list repaints once. The route box
    ''' shows "----" when the stored index is out of range.
    ''' </summary>
    Private Sub RutasLoad()
        LV_Rutas.BeginUpdate()
        LV_Rutas.SelectedItems.Clear()
        LV_Rutas.Items.Clear()
        RutasLoadItems()
        LV_Rutas.EndUpdate()
        P_Rutas.Visible = True

        LV_Rutas.Refresh()
        TBB_Guardar.Enabled = True
        TBB_Medir.Enabled = True

        If m_VcdRutaIdx >= 0 AndAlso m_VcdRutaIdx < m_VcdFile.Rutas.Count Then
            TB_Ruta.Text = m_VcdFile.Rutas(m_VcdRutaIdx).Nombre
        Else
            TB_Ruta.Text = "----"
        End If

        TB_Archivo.Text = IO.Path.GetFileName(m_VcdFileName)
        TB_Archivo.ToolTipText = IO.Path.GetFullPath(m_VcdFileName)
        ' The header's boxes are laid out from their texts, so they are sized once these are set.
        P_Rutas_SizeChanged(P_Rutas, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Walks index-linked tables. The route's Maquinas value is the first index of a contiguous run
    ''' of machines whose Ruta equals the route index, and each machine's Punto starts a run of
    ''' points whose Maquina equals that machine index. Each walk stops at the first mismatch or at
    ''' the end of the table. For example, with Maquinas = 3 and machines 3 and 4 on this route but
    ''' 5 on another, only 3 and 4 are visited. A negative start index adds nothing.
    ''' </summary>
    Private Sub RutasLoadItems()
        Dim Rta As Ruta, Maq As Maquina, Pnt As Punto
        Dim im As Integer, ip As Integer

        If m_VcdRutaIdx >= 0 AndAlso m_VcdRutaIdx < m_VcdFile.Rutas.Count Then
            Rta = m_VcdFile.Rutas(m_VcdRutaIdx)

            im = Rta.Maquinas
            While im >= 0 AndAlso im < m_VcdFile.Maquinas.Count
                Maq = m_VcdFile.Maquinas(im)
                If Maq.Ruta <> m_VcdRutaIdx Then Exit While

                ip = Maq.Punto
                While ip >= 0 AndAlso ip < m_VcdFile.Puntos.Count
                    Pnt = m_VcdFile.Puntos(ip)
                    If Pnt.Maquina <> im Then Exit While

                    ' Only accelerometer points get a row; current and velocity points are
                    ' skipped.
                    If Pnt.Sensor = Punto.ESensor.Acelerometro Then
                        LV_Rutas.Items.Add(New PuntoItem(Rta, Maq, Pnt))
                    End If

                    ip += 1
                End While

                im += 1
            End While
        End If
    End Sub

    Private Sub MI_Rutas_DropDownOpening(sender As Object, e As System.EventArgs) Handles MI_Rutas.DropDownOpening
        ' The file commands are usable only while a file is loaded.
        If m_VcdFile Is Nothing Then
            MI_Rts_Guardar.Enabled = False
            MI_Rts_GuardarComo.Enabled = False
            MI_Rts_Cerrar.Enabled = False
            MI_Rts_Medir.Enabled = False
        Else
            MI_Rts_Guardar.Enabled = True
            MI_Rts_GuardarComo.Enabled = True
            MI_Rts_Cerrar.Enabled = True
            MI_Rts_Medir.Enabled = True
        End If
    End Sub
    Private Sub MI_Rts_Abrir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Rts_Abrir.Click
        RutasAbrir()
    End Sub
    Private Sub MI_Rts_Guardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Rts_Guardar.Click
        RutasGuardar()
    End Sub
    Private Sub MI_Rts_GuardarComo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Rts_GuardarComo.Click
        RutasGuardarComo()
    End Sub
    Private Sub MI_Rts_Medir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Rts_Medir.Click
        RutasMedir()
    End Sub
    Private Sub MI_Rts_Cerrar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Rts_Cerrar.Click
        RutasCerrar()
    End Sub
    Private Sub MI_Rts_Salir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Rts_Salir.Click
        Me.Close()
    End Sub

    Private Sub MI_Instrumentos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Instrumentos.Click
        VspConfig()
    End Sub


    Private Sub MI_Ayd_AcercaDe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MI_Ayd_AcercaDe.Click
        Dim Frm As New FormAcercaDe()

        Frm.ShowDialog()
    End Sub

    Private Sub TBB_Abrir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBB_Abrir.Click
        RutasAbrir()
    End Sub
    Private Sub TBB_Guardar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBB_Guardar.Click
        RutasGuardar()
    End Sub
    Private Sub TBB_Medir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBB_Medir.Click
        RutasMedir()
    End Sub


    Private Sub LV_Rutas_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV_Rutas.DoubleClick
        ' The detail view opens only when exactly one row is selected.
        If LV_Rutas.SelectedItems.Count = 1 Then
            RutasMostrarPunto(CType(LV_Rutas.SelectedItems(0), PuntoItem))
        End If
    End Sub

    '
    'Default handler for ItemCheck
    '
    Private Sub LV_Rutas_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LV_Rutas.ItemCheck
        ' Whatever the user clicks, the new check state is forced back to match whether the point
        ' was measured, so the box only displays status.
        If CType(LV_Rutas.Items(e.Index), PuntoItem).Punto.MedicionRealizada Then
            e.NewValue = CheckState.Checked
        Else
            e.NewValue = CheckState.Unchecked
        End If
    End Sub

    ''' <summary>
    ''' Columns 3 to 5 get an equal share of the width, capped at 200, and columns 1 and 2 split the
    ''' rest. For example, a 704-pixel list gives DeltaX 656, Col35Width CInt(120*656/680) = 116,
    ''' and labels (656-348)/2 = 154.
    ''' </summary>
    Private Sub P_Rutas_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles P_Rutas.SizeChanged
        Dim DeltaX As Integer, Col35Width As Integer
        Dim LblWidth As Integer

        If m_ColumnTWidth > 0 Then
            DeltaX = LV_Rutas.Width - m_Column0Width - 24
            Col35Width = CInt((m_Column3Width * DeltaX) / m_Column15Width)
            If Col35Width > 200 Then Col35Width = 200
            LblWidth = CInt((DeltaX - 3 * Col35Width) / 2)

            LV_Rutas.BeginUpdate()
            LV_Rutas.Columns(0).Width = m_Column0Width
            LV_Rutas.Columns(1).Width = LblWidth
            LV_Rutas.Columns(2).Width = LblWidth
            LV_Rutas.Columns(3).Width = Col35Width
            LV_Rutas.Columns(4).Width = Col35Width
            LV_Rutas.Columns(5).Width = Col35Width

            LV_Rutas.EndUpdate()
            LV_Rutas.Refresh()
        End If

        ' The space left in the header toolbar after the labels, the separator and 48 pixels is
        ' split between the two boxes; they are resized only when each half is over 15 pixels.
        LblWidth = TB_Header.Width - L_Ruta.Width - L_Archivo.Width - TBB_HdrSep.Width - 48
        LblWidth = CInt(LblWidth / 2)

        If LblWidth > 15 Then
            TB_Archivo.Width = LblWidth
            TB_Ruta.Width = LblWidth
        End If
    End Sub


    '
    'Controles personalizados
    '
    Private Sub LV_Rutas_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles LV_Rutas.DrawSubItem
        ' Owner draw of each cell, clipped to its bounds. Selected rows use caption colors; other
        ' rows alternate, with odd indices on the control color and even ones on the window color.
        ' The machine and point columns draw an icon 2 pixels from the left, centered vertically,
        ' with text from 2 pixels past it; the check column draws only the box image.
        Dim CH As ColumnHeader = LV_Rutas.Columns(e.ColumnIndex)


        Dim Bp As Brush, Fr As Rectangle, Fs As RectangleF
        Dim Im As Image = Nothing


        Bp = SystemBrushes.ControlText

        e.Graphics.SetClip(e.Bounds)

        If LV_Rutas.SelectedItems.Contains(e.Item) Then
            e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, e.Bounds)
            Bp = SystemBrushes.ActiveCaptionText
        ElseIf e.ItemIndex And 1 Then
            e.Graphics.FillRectangle(SystemBrushes.Control, e.Bounds)
            Bp = SystemBrushes.ControlText
        Else
            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            Bp = SystemBrushes.WindowText
        End If

        If CH Is CH_Maquina Then
            Im = IL_Iconos.Images(EIcon.Maquina)

            Fr = New Rectangle(e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - Im.Height) / 2, Im.Size.Width, Im.Size.Height)
            Fs = New RectangleF(e.Bounds.X + 4 + Im.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - Im.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(Im, Fr, New Rectangle(0, 0, Im.Width, Im.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, Bp, Fs, m_ItemSFL)
        ElseIf CH Is CH_Punto Then
            ' The point column uses the icon chosen for the row in the PuntoItem constructor.
            Im = IL_Iconos.Images(e.Item.ImageIndex)

            Fr = New Rectangle(e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - Im.Height) / 2, Im.Size.Width, Im.Size.Height)
            Fs = New RectangleF(e.Bounds.X + 4 + Im.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - Im.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(Im, Fr, New Rectangle(0, 0, Im.Width, Im.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, Bp, Fs, m_ItemSFL)
        ElseIf CH Is CH_Medir Then
            If e.Item.Checked Then
                Im = IL_CheckBox.Images(1)
            Else
                Im = IL_CheckBox.Images(0)
            End If

            Fr = New Rectangle(e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - Im.Height) / 2, Im.Size.Width, Im.Size.Height)
            e.Graphics.DrawImage(Im, Fr, New Rectangle(0, 0, Im.Width, Im.Height), GraphicsUnit.Pixel)
        ElseIf CH Is CH_Aceleracion OrElse CH Is CH_Velocidad OrElse CH Is CH_Envolvente Then
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, Bp, e.Bounds, m_ItemSFC)
        Else
            e.Graphics.DrawString(e.SubItem.Text, LV_Rutas.Font, Bp, e.Bounds, m_ItemSFL)
        End If

    End Sub
    ''' <summary>
    ''' Headers align like their cells: the machine and point headers on the left, the rest
    ''' centered. The brush is created for each call and disposed here.
    ''' </summary>
    Private Sub LV_Rutas_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles LV_Rutas.DrawColumnHeader
        Dim CH As ColumnHeader = LV_Rutas.Columns(e.ColumnIndex)
        Dim Bp As Brush

        e.DrawBackground()

        Bp = New SolidBrush(e.ForeColor)

        If CH Is CH_Maquina OrElse CH Is CH_Punto Then
            e.Graphics.DrawString(CH.Text, e.Font, Bp, e.Bounds, m_ItemSFL)
        Else
            e.Graphics.DrawString(CH.Text, e.Font, Bp, e.Bounds, m_ItemSFC)
        End If
        Bp.Dispose()
    End Sub

    ''' <summary>
    ''' The current file is closed first; if the user then cancels the dialog, no file stays open.
    ''' The dialog is seeded with the last file's folder and name, which survive RutasCerrar.
    ''' </summary>
    Private Sub RutasAbrir()
        If Not RutasCerrar() Then Return

        If Not OFD_FileOpen.FileName Is Nothing AndAlso OFD_FileOpen.FileName.Length > 0 Then
            OFD_FileOpen.FileName = IO.Path.GetFileName(OFD_FileOpen.FileName)
        End If
        If Not m_VcdFileName Is Nothing AndAlso m_VcdFileName.Length > 0 Then
            Dim DirName As String, FileName As String

            DirName = IO.Path.GetDirectoryName(m_VcdFileName)
            FileName = IO.Path.GetFileName(m_VcdFileName)

            If Not DirName Is Nothing AndAlso IO.Directory.Exists(DirName) Then
                OFD_FileOpen.InitialDirectory = DirName
            End If
            If Not FileName Is Nothing AndAlso FileName.Length > 0 Then
                OFD_FileOpen.FileName = FileName
            End If
        End If

        If OFD_FileOpen.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return

        ' The overload calls RutasCerrar again, which returns True at once because nothing is
        ' loaded now.
        RutasAbrir(OFD_FileOpen.FileName)
    End Sub
    ''' <summary>
    ''' Every failure shows a message and returns before the form state is touched, so a failed open
    ''' leaves nothing loaded. The new file, path and route index are stored only after reading and
    ''' route selection succeed.
    ''' </summary>
    Private Sub RutasAbrir(ByVal FileName As String)
        Dim FStr As System.IO.FileStream
        Dim BinR As System.IO.BinaryReader
        Dim Vcd As VcrFile
        Dim RutaIdx As Integer

        If Not RutasCerrar() Then Return

        '
        'Validar si existe el archivo
        '
        If Not System.IO.File.Exists(FileName) Then
            MsgBox(String.Format("No se encuentra el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            Return
        End If

        '
        'Abrir el archivo
        '
        Try
            FStr = New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As System.Exception
            MsgBox(String.Format("No se pudo abrir el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            Return
        End Try

        Try
            BinR = New IO.BinaryReader(FStr)
        Catch ex As System.Exception
            Try
                FStr.Close()
            Catch iex As System.Exception
            End Try
            MsgBox(String.Format("No se pudo abrir el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            Return
        End Try

        '
        'Leer el archivo
        '
        Vcd = VcrService.Read(BinR)

        '
        'Cerrar el archivo
        '
        Try
            ' The reader and stream are closed before the result is checked, so the file is
            ' released even when reading failed.
            BinR.Close()
        Catch ex As System.Exception
        End Try
        Try
            FStr.Close()
        Catch ex As System.Exception
        End Try

        '
        'Procesar los errores
        '
        If Vcd Is Nothing Then
            Select Case VcrService.LastError
                Case VcrService.TipoDeErrores.ReadError
                    MsgBox(String.Format("No se pudo leer el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
                    Return
                Case VcrService.TipoDeErrores.TypeError
                    MsgBox(String.Format("El formato del archivo {0} es inválido.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
                    Return
                Case Else
                    MsgBox(String.Format("Error al leer el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
                    Return
            End Select
        End If

        '
        'Validar si el archivo se leyó correctamente
        '
        If Vcd.Rutas.Count = 0 Then
            ' With no routes there is nothing to show; one route is chosen at once and several go
            ' through FormRuta.
            MsgBox(String.Format("El archivo {0} no contiene rutas.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            Return

            '
            'Seleccionar la ruta
            '
        ElseIf Vcd.Rutas.Count = 1 Then
            RutaIdx = 0
        Else
            '
            'Ask to the user some options
            '
            Dim FrmR As FormRuta

            ' Shows the main window before the modal route picker, since this path can run from
            ' FormMain_Load before the form is visible.
            Me.Show()
            FrmR = New FormRuta(Vcd)
            If FrmR.ShowDialog() <> DialogResult.OK Then
                Return
            Else
                RutaIdx = FrmR.SelectedRutaIndex
            End If
        End If


        '
        'Asignar el archivo a la interface
        '
        m_VcdFile = Vcd
        m_VcdChanged = False
        m_VcdFileName = FileName
        m_VcdRutaIdx = RutaIdx

        RutasLoad()
    End Sub
    Private Sub RutasGuardar()
        If m_VcdFile Is Nothing Then Return

        ' Files of VCR type go through Save As, so a plain Save never writes over them; other
        ' types are written back to the same path.
        If m_VcdFile.TipoDeArchivo = VcrFile.ETipoDeArchivo.VCR Then
            RutasGuardarComo()
        Else
            RutasGuardar(m_VcdFileName)
        End If
    End Sub
    ''' <summary>
    ''' The suggested name drops any trailing space, six digits, "@" and six digits, then appends
    ''' the stamp of the latest measurement, so repeated saves replace the stamp instead of stacking
    ''' them. With no measured point, Ticks is 0 and the name is left unchanged.
    ''' </summary>
    Private Sub RutasGuardarComo()
        Dim DirName As String, FileName As String, FechaDeMedicion As Date


        If m_VcdFile Is Nothing Then Return

        DirName = IO.Path.GetDirectoryName(m_VcdFileName)
        FileName = IO.Path.GetFileNameWithoutExtension(m_VcdFileName)
        FechaDeMedicion = GetFechaDeMedicion()
        If FechaDeMedicion.Ticks > 0 Then FileName = System.Text.RegularExpressions.Regex.Replace(FileName, "\s\d{6}@\d{6}$", String.Empty) & FechaDeMedicion.ToString(" HHmmss@ddMMyy")

        If Not DirName Is Nothing AndAlso IO.Directory.Exists(DirName) Then SFD_FileSave.InitialDirectory = DirName
        SFD_FileSave.FileName = FileName & ".VCD"

        If SFD_FileSave.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return

        RutasGuardar(SFD_FileSave.FileName)
    End Sub
    ''' <summary>
    ''' FileMode.Create truncates an existing file. On failure the path and the changed flag are
    ''' left as they were, which lets RutasCerrar see that the save did not happen.
    ''' </summary>
    Private Sub RutasGuardar(ByVal FileName As String)
        Dim FStr As System.IO.FileStream, BinW As System.IO.BinaryWriter
        Dim Res As Boolean

        '
        'Abrir el Archivo
        '
        Try
            FStr = New System.IO.FileStream(FileName, IO.FileMode.Create, IO.FileAccess.Write)
        Catch ex As System.Exception
            MsgBox(String.Format("No se pudo guardar el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            Return
        End Try

        '
        'Crear el Binary Writer
        '
        Try
            BinW = New System.IO.BinaryWriter(FStr)
        Catch ex As System.Exception
            Try
                FStr.Close()
            Catch iex As System.Exception
            End Try
            MsgBox(String.Format("No se pudo guardar el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            Return
        End Try


        '
        'Escribir el archivo
        '
        Res = VcrService.Write(BinW, m_VcdFile)

        '
        'Cerrar el archivo y el binary writer
        '
        Try
            BinW.Close()
        Catch ex As System.Exception
        End Try
        Try
            FStr.Close()
        Catch ex As System.Exception
        End Try

        '
        'Procesar losd errores y retornar
        '
        If Not Res Then
            Select Case VcrService.LastError
                Case VcrService.TipoDeErrores.WriteError
                    MsgBox(String.Format("No se pudo escribir el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
                Case VcrService.TipoDeErrores.TypeError
                    MsgBox(String.Format("El formato del archivo {0} es inválido.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
                Case Else
                    MsgBox(String.Format("Error al escribir el archivo {0}.", IO.Path.GetFileName(FileName)), MsgBoxStyle.Critical, AppService.Name)
            End Select
            Return
        End If

        '
        'Cambiar el nombre del archivo actual
        '
        m_VcdFileName = FileName
        m_VcdChanged = False
        TB_Archivo.Text = IO.Path.GetFileName(m_VcdFileName)
        TB_Archivo.ToolTipText = IO.Path.GetFullPath(m_VcdFileName)
    End Sub

    ''' <summary>
    ''' Returns True when nothing is loaded or after the file has been released. Cancel returns
    ''' False. Yes returns False if the changed flag is still set afterwards, for example when Save
    ''' As was cancelled or the write failed. No discards the changes.
    ''' </summary>
    Private Function RutasCerrar() As Boolean

        If m_VcdFile Is Nothing Then
            Return True
        End If

        If m_VcdChanged Then
            Select Case MsgBox(String.Format("¿Desea guardar los cambios del archivo {0}?", IO.Path.GetFileName(m_VcdFileName)), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, AppService.Name)
                Case MsgBoxResult.Cancel
                    Return False
                Case MsgBoxResult.Yes
                    RutasGuardar()
                    If m_VcdChanged Then Return False
                Case MsgBoxResult.No

            End Select
        End If

        m_VcdFile = Nothing
        m_VcdChanged = False
        m_VcdRutaIdx = -1

        RutasUnLoad()

        Return True
    End Function

    ''' <summary>
    ''' Rows may reference machines or routes out of range, so the indices are checked first.
    ''' Pnt.Analisis starts a contiguous run of analysis records whose Punto matches this point's
    ''' position in Puntos; the run ends at the first record for another point. The records are
    ''' collected and shown in FormPunto.
    ''' </summary>
    Private Sub RutasMostrarPunto(ByVal pi As PuntoItem)
        If m_VcdFile Is Nothing Then Return

        Dim Pnt As Punto, Maq As Maquina, Rta As Ruta, Man As List(Of AnalisisData)
        Dim pi1 As Integer, Frm As FormPunto

        Pnt = pi.Punto
        If Pnt.Maquina < 0 OrElse Pnt.Maquina >= m_VcdFile.Maquinas.Count Then Return

        Maq = m_VcdFile.Maquinas(Pnt.Maquina)
        If Maq.Ruta < 0 OrElse Maq.Ruta >= m_VcdFile.Rutas.Count Then Return

        Rta = m_VcdFile.Rutas(Maq.Ruta)

        Man = New List(Of AnalisisData)

        pi1 = m_VcdFile.Puntos.IndexOf(Pnt)
        Dim ip As Integer = Pnt.Analisis
        While ip >= 0 AndAlso ip < m_VcdFile.Analisis.Count
            Dim Anl As AnalisisData = m_VcdFile.Analisis(ip)
            If Anl.Anl.Punto <> pi1 Then Exit While
            Man.Add(Anl)

            ip += 1
        End While

        Frm = New FormPunto(Rta, Maq, Pnt, Man)
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub
    Private Sub RutasMedir()
        If m_VcdFile Is Nothing Then Return
        Dim pi As PuntoItem

        ' At least one of the two instruments must be enabled and at least one must have a valid
        ' setup; otherwise the user is sent to the configuration dialog and no measurement runs.
        If Not My.Settings.Vsp1Enable AndAlso Not My.Settings.Vsp2Enable Then
            MsgBox("Para medir es necesario habilitar la instrumentación primero", MsgBoxStyle.Exclamation, AppService.Name)
            VspConfig()
            Return
        ElseIf Not VspValidConfig(My.Settings.Vsp1Enable, My.Settings.Vsp1Equipo, My.Settings.Vsp1Ip) AndAlso _
               Not VspValidConfig(My.Settings.Vsp2Enable, My.Settings.Vsp2Equipo, My.Settings.Vsp2Ip) Then
            MsgBox("Para medir es necesario configurar la instrumentación primero", MsgBoxStyle.Exclamation, AppService.Name)
            VspConfig()
            Return
        End If

        ' On OK, each row is refreshed from its Punto through SetItem and the file is marked
        ' changed, so closing will prompt to save.
        With New FormVspMedir(m_VcdFile, m_VcdRutaIdx, m_VcdFileName)
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                LV_Rutas.BeginUpdate()
                For Each pi In LV_Rutas.Items
                    pi.SetItem()
                Next
                LV_Rutas.EndUpdate()
                LV_Rutas.Refresh()

                m_VcdChanged = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' Scans every point in the file, not only the selected route. Returns the latest date among
    ''' measured points, or the zero date when none was measured.
    ''' </summary>
    Private Function GetFechaDeMedicion() As Date
        Dim FechaDeMedicion As Date = New Date(0)

        For Each Pnt As Punto In m_VcdFile.Puntos
            With Pnt
                If .MedicionRealizada AndAlso Date.Compare(.Fecha, FechaDeMedicion) > 0 Then FechaDeMedicion = .Fecha
            End With
        Next

        Return FechaDeMedicion
    End Function

#End Region

#Region " VSP "

    Private Sub VspConfig()
        With New FormVspConfig()
            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so the setup is valid only when it is enabled, the model
    ''' is one of the three listed strings, and the address converts to a valid IP.
    ''' </summary>
    Private Function VspValidConfig(ByVal Enable As Boolean, ByVal Equipo As String, ByVal Ip As String) As Boolean
        If Not Enable OrElse _
           Equipo <> "VSP200" AndAlso _
           Equipo <> "VSP400" AndAlso _
           Equipo <> "VSP800" OrElse _
           Not IPService.ValidIP(IPService.IPtoInt(Ip)) Then Return False

        Return True
    End Function

#End Region

End Class
