''' <summary>
''' Formulario que muestra el progreso de la medición de los analisis
''' </summary>
''' <remarks></remarks>
Partial Public Class FormVspProgress

#Region "   Types"
    ''' <summary>
    ''' Subclase para renderizar el control ListView con DoubleBuffer
    ''' </summary>
    ''' <remarks></remarks>
    Private Class AnalisisListView
        Inherits ListView
        ''' <summary>
        ''' SetStyle is protected on Control, so the subclass is how the list turns on optimized
        ''' double buffering; each repaint is composed off-screen first, which stops the owner-drawn
        ''' rows from flickering while progress updates arrive.
        ''' </summary>
        Public Sub New()
            Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        End Sub
    End Class
    ''' <summary>
    ''' Iconos
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EIcon
        ''' <summary>
        ''' The values follow the order in which the constructor adds images to IL_Iconos, so a
        ''' value such as EIcon.Maquina (1) indexes that image list directly; reordering either side
        ''' breaks the mapping.
        ''' </summary>
        Ruta = 0
        Maquina
        PuntoVertical
        PuntoHorizontal
        PuntoAxial
        PuntoDeCorriente
    End Enum
    ''' <summary>
    ''' Estados
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EState
        ''' <summary>
        ''' These match the order of the images added to IL_SensorStatus: gray at 0, green at 1,
        ''' yellow at 2 and red at 3.
        ''' </summary>
        Gris = 0
        Verde = 1
        Amarillo = 2
        Rojo = 3
    End Enum
#End Region

#Region "   Members"
    ''' <summary>
    ''' Enable, IP and Equipo values are copied from settings in the constructor; the Visible flags
    ''' become True only when the caller asks to measure that unit and settings enable it, and
    ''' SetLayOut reads only the Visible flags.
    ''' </summary>
    Private m_Vsp1Enable As Boolean = False
    Private m_Vsp1Ip As String
    Private m_Vsp1Equipo As String
    Private m_Vsp1Visible As Boolean = False
    Private m_Vsp2Enable As Boolean = False
    Private m_Vsp2Ip As String
    Private m_Vsp2Equipo As String
    Private m_Vsp2Visible As Boolean = False
    ''' <summary>
    ''' Counts timer ticks since Iniciar; Timer_Tick shows it as minutes and seconds, treating each
    ''' tick as one second.
    ''' </summary>
    Private m_Tiempo As Integer = 0
    ''' <summary>
    ''' Left-aligned and vertically centered; LineLimit draws only lines that fit whole in the cell,
    ''' so partly visible lines are left out.
    ''' </summary>
    Private m_ItemSFL As StringFormat = New StringFormat With { _
            .Alignment = StringAlignment.Near, _
            .LineAlignment = StringAlignment.Center, _
            .FormatFlags = StringFormatFlags.LineLimit}
    ''' <summary>
    ''' Centered counterpart, used for plain sub-items and for the headers listed in
    ''' LV_Analisis_DrawColumnHeader.
    ''' </summary>
    Private m_ItemSFC As StringFormat = New StringFormat With { _
            .Alignment = StringAlignment.Center, _
            .LineAlignment = StringAlignment.Center, _
            .FormatFlags = StringFormatFlags.LineLimit}
    ' Anchos reference 
    Private m_Column0Width As Integer = 60
    ''' <summary>
    ''' Reference widths in pixels for columns 0 to 8, applied as they are when the list is wide
    ''' enough and used as proportions when it is narrower.
    ''' </summary>
    Private m_Column1Width As Integer = 60
    Private m_Column2Width As Integer = 60
    Private m_Column3Width As Integer = 200
    Private m_Column4Width As Integer = 200
    Private m_Column5Width As Integer = 120
    Private m_Column6Width As Integer = 150
    Private m_Column7Width As Integer = 150
    Private m_Column8Width As Integer = 300
    ' Anchos que varían
    Private m_Column02Width As Integer = m_Column0Width + m_Column1Width + m_Column2Width
    Private m_Column38Width As Integer = m_Column3Width + m_Column4Width + _
                                         m_Column5Width + m_Column6Width + _
                                         m_Column7Width + m_Column8Width
    Private m_Column07Width As Integer = m_Column0Width + m_Column1Width + m_Column2Width + _
                                         m_Column3Width + m_Column4Width + m_Column5Width + _
                                         m_Column6Width + m_Column7Width
    ''' <summary>
    ''' Columns 0-7 total 1100 and all nine total 1300; SetLayOut compares the usable list width
    ''' against these sums.
    ''' </summary>
    Private m_ColumnTWidth As Integer = m_Column0Width + m_Column1Width + m_Column2Width + _
                                        m_Column3Width + m_Column4Width + m_Column5Width + _
                                        m_Column6Width + m_Column7Width + m_Column8Width
#End Region

#Region "   Constructors"
    ''' <summary>
    ''' Every item in Items must be a FormVspMedir.AnalisisItem, because LV_Analisis_DrawSubItem
    ''' casts each drawn item to that type.
    ''' </summary>
    Public Sub New(ByVal Items As List(Of ListViewItem), ByVal Vsp1Medir As Boolean, ByVal Vsp2Medir As Boolean)
        ' Esta llamada es exigida por el diseñador.
        InitializeComponent()

        ' Cargar Iconos
        IL_Iconos.Images.Add(My.Resources.Ruta_24x24_256c.ToBitmap)
        ' Icons are added in EIcon order, starting with Ruta at index 0 just above.
        IL_Iconos.Images.Add(My.Resources.Maquina_24x24_256c.ToBitmap)
        IL_Iconos.Images.Add(My.Resources.Punto_Vertical_24x24_256c.ToBitmap)
        IL_Iconos.Images.Add(My.Resources.Punto_Horizontal_24x24_256c.ToBitmap)
        IL_Iconos.Images.Add(My.Resources.Punto_Axial_24x24_256c.ToBitmap)
        IL_Iconos.Images.Add(My.Resources.Punto_Corriente_24x24_256c.ToBitmap)

        ' Cargar Iconos de Estados
        IL_SensorStatus.Images.Add(My.Resources.Gris_24x24_XP.ToBitmap)
        ' Gray is added first at index 0, so the additions follow EState.
        IL_SensorStatus.Images.Add(My.Resources.Verde_24x24_XP.ToBitmap)
        IL_SensorStatus.Images.Add(My.Resources.Amarillo_24x24_XP.ToBitmap)
        IL_SensorStatus.Images.Add(My.Resources.Rojo_24x24_XP.ToBitmap)

        ' Cargar Iconos de CheckBox
        IL_CheckBox.Images.Add(My.Resources.CheckBox_UnChecked.ToBitmap)
        ' The unchecked image sits at index 0 and the checked one at index 1.
        IL_CheckBox.Images.Add(My.Resources.CheckBox_Checked.ToBitmap)

        ' 
        ' Valores de los controles de los melrerixs
        '
        m_Vsp1Enable = My.Settings.Vsp1Enable
        ' The tooltip for each unit shows its name and IP as read from settings.
        m_Vsp1Ip = My.Settings.Vsp1Ip
        m_Vsp1Equipo = My.Settings.Vsp1Equipo
        L_Vsp1Text.ToolTipText = _
            String.Format( _
                "Nombre: {0}" & vbCrLf & "IP: {1}", My.Settings.Vsp1Nombre, m_Vsp1Ip)
        m_Vsp2Enable = My.Settings.Vsp2Enable
        m_Vsp2Ip = My.Settings.Vsp2Ip
        m_Vsp2Equipo = My.Settings.Vsp2Equipo
        L_Vsp2Text.ToolTipText = _
            String.Format( _
                "Nombre: {0}" & vbCrLf & "IP: {1}", My.Settings.Vsp2Nombre, m_Vsp2Ip)
        '
        ' Si solo existe un melrerix entonces solo se muestran y considera en la medición
        ' El otro 
        '
        If Vsp1Medir AndAlso m_Vsp1Enable Then
            ' A unit is shown only when the caller asks to measure it and settings enable it;
            ' otherwise its label, bar and status are hidden.
            m_Vsp1Visible = True
        Else
            m_Vsp1Visible = False
            L_Vsp1Text.Visible = False
            PB_Vsp1Progress.Visible = False
            L_Vsp1Status.Visible = False
            ' The separator sits between the two unit panels, so hiding either unit hides it and
            ' it stays visible only when both are shown.
            L_VspSeparador.Visible = False
        End If
        If Vsp2Medir AndAlso m_Vsp2Enable Then
            m_Vsp2Visible = True
        Else
            m_Vsp2Visible = False
            L_Vsp2Text.Visible = False
            PB_Vsp2Progress.Visible = False
            L_Vsp2Status.Visible = False
            L_VspSeparador.Visible = False
        End If
        '
        ' Cargar el deck de analisis
        '
        LV_Analisis.BeginUpdate()
        ' BeginUpdate and EndUpdate bracket the reload so the list repaints once rather than once
        ' per item; existing rows are removed first, and an empty Items leaves the list empty.
        LV_Analisis.SelectedItems.Clear()
        LV_Analisis.Items.Clear()
        ' Each item is added as the same instance, so changes the caller later makes to these
        ' objects appear in this list; an item that already belongs to another ListView makes Add
        ' throw.
        For Each Item As ListViewItem In Items
            LV_Analisis.Items.Add(Item)
        Next
        LV_Analisis.EndUpdate()
        '
        ' Ajustar Layout
        '
        SetLayOut()
    End Sub
#End Region

#Region "   Event Management"
    Private Sub FormVspProgress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Show()
    End Sub
    Private Sub FormVspProgress_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' A close with DialogResult OK passes without asking; any other close asks first, and
        ' answering No cancels it.
        If Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            ' B_Aceptar is enabled only by Terminar, so this branch asks about discarding a
            ' finished measurement and the Else branch asks about stopping one still running.
            If B_Aceptar.Enabled Then
                If (MsgBox("¿Desea salir y descartar la medición realizada?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, AppService.Name) = MsgBoxResult.No) Then
                    e.Cancel = True
                End If
            Else
                If (MsgBox("¿Desea salir y detener la medición en progreso?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, AppService.Name) = MsgBoxResult.No) Then
                    e.Cancel = True
                End If
            End If
        End If
    End Sub
    Private Sub FormVspProgress_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Stopping the timer here ends the ticks that update the elapsed-time label once the form
        ' is closed.
        Timer.Stop()
    End Sub
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer.Tick
        ' Example: after 125 ticks, 125 Mod 60 = 5 and 125 \ 60 = 2, shown as "02:05"; minutes are
        ' not wrapped, so 6000 ticks show "100:00".
        m_Tiempo += 1
        Dim Segundos As Integer = m_Tiempo Mod 60
        Dim Minutos As Integer = m_Tiempo \ 60
        L_TiempoValue.Text = _
            Minutos.ToString("00") + ":" + Segundos.ToString("00")
    End Sub
    ''' <summary>
    ''' Each cell's background is chosen first: the selection color for selected rows, otherwise
    ''' Window or Control depending on the item's BackColorIndex.
    ''' </summary>
    Private Sub LV_Analisis_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles LV_Analisis.DrawSubItem
        Dim Column As ColumnHeader = LV_Analisis.Columns(e.ColumnIndex)
        Dim ForeColorBrush As Brush
        Dim Item As FormVspMedir.AnalisisItem = CType(e.Item, FormVspMedir.AnalisisItem)
        If LV_Analisis.SelectedItems.Contains(Item) Then
            e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, e.Bounds)
            ForeColorBrush = SystemBrushes.ActiveCaptionText
        ElseIf Item.BackColorIndex And &H1 Then
            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            ForeColorBrush = SystemBrushes.WindowText
        Else
            e.Graphics.FillRectangle(SystemBrushes.Control, e.Bounds)
            ForeColorBrush = SystemBrushes.ControlText
        End If
        ' Clipping to the cell keeps icons and long text from drawing into the neighboring
        ' columns.
        e.Graphics.SetClip(e.Bounds)

        ' The machine column always shows the Maquina icon, whatever the item holds.
        If (Column Is CH_Maquina) Then
            Dim Image As Image = IL_Iconos.Images(EIcon.Maquina)
            ' The icon sits 2 px from the left edge and is centered vertically: a 30 px cell with
            ' a 24 px icon puts it 3 px down; the text starts 2 px past the icon.
            Dim ImageRectangle As Rectangle = New Rectangle(e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - Image.Height) / 2, Image.Size.Width, Image.Size.Height)
            Dim TextRectangle As RectangleF = New RectangleF(e.Bounds.X + 4 + Image.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - Image.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(Image, ImageRectangle, New Rectangle(0, 0, Image.Width, Image.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Analisis.Font, ForeColorBrush, TextRectangle, m_ItemSFL)
            Return
        ElseIf (Column Is CH_Punto) Then
            ' The point column uses the item's own ImageIndex, which must be a valid IL_Iconos
            ' index from 0 to 5, or the lookup throws.
            Dim Image As Image = IL_Iconos.Images(e.Item.ImageIndex)
            Dim ImageRectangle As Rectangle = New Rectangle(e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - Image.Height) / 2, Image.Size.Width, Image.Size.Height)
            Dim TextRectangle As RectangleF = New RectangleF(e.Bounds.X + 4 + Image.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - Image.Size.Width, e.Bounds.Height)
            e.Graphics.DrawImage(Image, ImageRectangle, New Rectangle(0, 0, Image.Width, Image.Height), GraphicsUnit.Pixel)
            e.Graphics.DrawString(e.SubItem.Text, LV_Analisis.Font, ForeColorBrush, TextRectangle, m_ItemSFL)
            Return
        ElseIf (Column Is CH_Progreso) Then
            ' Black counts as the default and keeps the brush chosen above; any other color
            ' replaces it even on a selected row, and only that new brush is disposed below, since
            ' system brushes must not be disposed.
            If Item.ProgressForeColor <> Drawing.Color.Black Then
                ForeColorBrush = New SolidBrush(Item.ProgressForeColor)
            End If
            If Item.ProgressBoldFont Then
                ' The bold font is created for each draw and freed by Using once the text is
                ' drawn.
                Using NewFont As Font = New Font(LV_Analisis.Font, FontStyle.Bold)
                    e.Graphics.DrawString(e.SubItem.Text, NewFont, ForeColorBrush, e.Bounds, m_ItemSFL)
                End Using
            Else
                e.Graphics.DrawString(e.SubItem.Text, LV_Analisis.Font, ForeColorBrush, e.Bounds, m_ItemSFL)
            End If
            If Item.ProgressForeColor <> Drawing.Color.Black Then ForeColorBrush.Dispose()
            Return
        End If
        ' All other columns are drawn centered with the row's text brush.
        e.Graphics.DrawString(e.SubItem.Text, LV_Analisis.Font, ForeColorBrush, e.Bounds, m_ItemSFC)
    End Sub
    Private Sub LV_Analisis_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles LV_Analisis.DrawColumnHeader
        ' The default header background is drawn first; the Using block disposes the brush on the
        ' early Return as well.
        e.DrawBackground()
        Dim Column As ColumnHeader = LV_Analisis.Columns(e.ColumnIndex)
        Using ForeColorBrush As Brush = New SolidBrush(e.ForeColor)

            ' These headers are centered; all others are left-aligned.
            If (Column Is CH_Paso) _
                    OrElse (Column Is CH_Melrerix) _
                    OrElse (Column Is CH_Canal) _
                    OrElse (Column Is CH_Variable) _
                    OrElse (Column Is CH_Espectro) _
                    OrElse (Column Is CH_FormaDeOnda) _
                    Then
                e.Graphics.DrawString(Column.Text, e.Font, ForeColorBrush, e.Bounds, m_ItemSFC)
                Return
            End If
            e.Graphics.DrawString(Column.Text, e.Font, ForeColorBrush, e.Bounds, m_ItemSFL)
        End Using
    End Sub
    Private Sub L_Vsp1Text_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles L_Vsp1Text.Click
        Try
            ' Opens the unit's web page at the IP from settings through the system's default
            ' handler; a failure shows a message instead of raising.
            Process.Start(String.Format("http://{0}/", m_Vsp1Ip))
        Catch ex As Exception
            MsgBox(String.Format("No se pudo abrir el link http://{0}/ correspondiente al Melrerix 1", m_Vsp1Ip), MsgBoxStyle.Critical, AppService.Name)
        End Try
    End Sub
    Private Sub L_Vsp2Text_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles L_Vsp2Text.Click
        Try
            Process.Start(String.Format("http://{0}/", m_Vsp2Ip))
        Catch ex As Exception
            MsgBox(String.Format("No se pudo abrir el link http://{0}/ correspondiente al Melrerix 2", m_Vsp2Ip), MsgBoxStyle.Critical, AppService.Name)
        End Try
    End Sub
    ''' <summary>
    ''' Rerunning the layout on each resize keeps the status strips and column widths in step with
    ''' the form size.
    ''' </summary>
    Private Sub FormVspMedir_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetLayOut()
    End Sub

    ''' <summary>
    ''' Called from the constructor and on every resize; it sizes the unit bars, the time and count
    ''' labels, and the nine list columns, so LV_Analisis needs at least nine columns.
    ''' </summary>
    Private Sub SetLayOut()
        '
        ' Ajustar Layout
        '
        Dim PW As Integer

        '
        ' barra de progreso del Melrerix
        '
        If m_Vsp1Visible AndAlso m_Vsp2Visible Then
            ' Two visible units share what the labels leave over: a 600 px strip with labels of
            ' 100, 100, 40, 40 and 10 gives 600 - 290 - 8 = 302, or 151 per bar.
            PW = SB_Melrerixs.Width - L_Vsp1Text.Width - L_Vsp2Text.Width - L_Vsp1Status.Width - L_Vsp2Status.Width - L_VspSeparador.Width - 8
            ' "/" yields a Double, and assigning it back to Integer rounds half to even, so 301 /
            ' 2 = 150.5 becomes 150; a result of 15 or less leaves the bars at their previous
            ' width.
            PW = PW / 2
            If PW > 15 Then
                PB_Vsp1Progress.Width = PW
                PB_Vsp2Progress.Width = PW
            End If

        ElseIf m_Vsp1Visible Then
            PW = SB_Melrerixs.Width - L_Vsp1Status.Width - L_Vsp1Text.Width - 8
            If PW > 15 Then
                PB_Vsp1Progress.Width = PW
            End If

        ElseIf m_Vsp2Visible Then
            PW = SB_Melrerixs.Width - L_Vsp2Status.Width - L_Vsp2Text.Width - 8
            If PW > 15 Then
                PB_Vsp2Progress.Width = PW
            End If
        End If

        '
        ' Barra de progreso de los Analisis
        '
        PW = SB_Progreso.Width - L_TiempoText.Width - L_PrgSeparador.Width - L_AnalisisText.Width - 5
        ' The time and analysis count labels split the rest of the progress strip equally, again
        ' only when each half exceeds 15 px.
        PW = PW / 2
        If PW > 15 Then
            L_TiempoValue.Width = PW
            L_AnalisisValue.Width = PW
        End If

        '
        ' Ajustar Anchos del Listview
        '
        If m_ColumnTWidth > 0 Then
            ' Calcular Ancho del listview
            Dim ptW As Single = LV_Analisis.Width - 24
            ' A list wider than the 1300 px total, after a 24 px margin, gets the reference
            ' widths, and the last column takes the rest: a usable width of 1500 gives column 8
            ' 1500 - 1100 = 400.
            If ptW > m_ColumnTWidth Then
                LV_Analisis.BeginUpdate()
                LV_Analisis.Columns(0).Width = m_Column0Width
                LV_Analisis.Columns(1).Width = m_Column1Width
                LV_Analisis.Columns(2).Width = m_Column2Width
                LV_Analisis.Columns(3).Width = m_Column3Width
                LV_Analisis.Columns(4).Width = m_Column4Width
                LV_Analisis.Columns(5).Width = m_Column5Width
                LV_Analisis.Columns(6).Width = m_Column6Width
                LV_Analisis.Columns(7).Width = m_Column7Width
                LV_Analisis.Columns(8).Width = ptW - m_Column07Width
                LV_Analisis.EndUpdate()
                LV_Analisis.Refresh()
            ElseIf ptW > m_Column02Width Then
                ptW -= m_Column02Width
                LV_Analisis.BeginUpdate()
                LV_Analisis.Columns(0).Width = m_Column0Width
                LV_Analisis.Columns(1).Width = m_Column1Width
                LV_Analisis.Columns(2).Width = m_Column2Width
                LV_Analisis.Columns(3).Width = m_Column3Width * ptW / m_Column38Width
                LV_Analisis.Columns(4).Width = m_Column4Width * ptW / m_Column38Width
                LV_Analisis.Columns(5).Width = m_Column5Width * ptW / m_Column38Width
                LV_Analisis.Columns(6).Width = m_Column6Width * ptW / m_Column38Width
                LV_Analisis.Columns(7).Width = m_Column7Width * ptW / m_Column38Width
                LV_Analisis.Columns(8).Width = m_Column8Width * ptW / m_Column38Width
                LV_Analisis.EndUpdate()
                LV_Analisis.Refresh()
            End If
        End If
    End Sub
#End Region

#Region "   Properties"
    ''' <summary>
    ''' Returns the list control itself, so a caller that changes rows or items through it changes
    ''' what this form shows.
    ''' </summary>
    Public ReadOnly Property ListaDeAnalisis() As ListView
        Get
            Return LV_Analisis
        End Get
    End Property
#End Region

#Region "   Methods"
    Public Sub Vsp1SetProgreso(ByVal Value As Integer)
        ' The value is clamped to 0-100 before use: 120 shows 100% and -5 shows 0%.
        Value = Math.Max(0, Math.Min(100, Value))
        PB_Vsp1Progress.Value = Value
        L_Vsp1Status.Text = Value.ToString + "%"
    End Sub
    Public Sub Vsp2SetProgreso(ByVal Value As Integer)
        ' Same clamping for the second unit, so its bar and percentage label always agree.
        Value = Math.Max(0, Math.Min(100, Value))
        PB_Vsp2Progress.Value = Value
        L_Vsp2Status.Text = Value.ToString + "%"
    End Sub
    Public Sub SetAnalisis(ByVal Medidos As Integer, ByVal Total As Integer)
        ' Writes "Medidos de Total", for example "3 de 10", with no check of either value.
        L_AnalisisValue.Text = Medidos.ToString + " de " + Total.ToString
    End Sub

    Public Sub Iniciar()
        ' m_Tiempo is not reset here, so calling Iniciar after Terminar continues from the
        ' previous total.
        Timer.Start()
    End Sub

    Public Sub Terminar()
        ' Enabling B_Aceptar switches the Closing prompt from stopping a running measurement to
        ' discarding a finished one.
        Timer.Stop()
        B_Aceptar.Enabled = True
    End Sub
#End Region

End Class
