<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVspConfig
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVspConfig))
        Me.P_Botones = New System.Windows.Forms.Panel
        Me.B_Aceptar = New System.Windows.Forms.Button
        Me.B_Cancelar = New System.Windows.Forms.Button
        Me.P_Separador2 = New System.Windows.Forms.Panel
        Me.P_Separador1 = New System.Windows.Forms.Panel
        Me.GB_Vsp1 = New System.Windows.Forms.GroupBox
        Me.L_Equipo1 = New System.Windows.Forms.Label
        Me.CB_Equipo1 = New System.Windows.Forms.ComboBox
        Me.TB_Ip1 = New Dalnolix.Route.OnLine.App.IPBox
        Me.TB_Nombre1 = New System.Windows.Forms.TextBox
        Me.L_Ip1 = New System.Windows.Forms.Label
        Me.L_Nombre1 = New System.Windows.Forms.Label
        Me.GB_Vsp2 = New System.Windows.Forms.GroupBox
        Me.L_Equipo2 = New System.Windows.Forms.Label
        Me.CB_Equipo2 = New System.Windows.Forms.ComboBox
        Me.L_Ip2 = New System.Windows.Forms.Label
        Me.L_Nombre2 = New System.Windows.Forms.Label
        Me.TB_Nombre2 = New System.Windows.Forms.TextBox
        Me.TB_Ip2 = New Dalnolix.Route.OnLine.App.IPBox
        Me.ChB_Vsp1 = New System.Windows.Forms.CheckBox
        Me.ChB_Vsp2 = New System.Windows.Forms.CheckBox
        Me.P_Botones.SuspendLayout()
        Me.GB_Vsp1.SuspendLayout()
        Me.GB_Vsp2.SuspendLayout()
        Me.SuspendLayout()
        '
        'P_Botones
        '
        Me.P_Botones.Controls.Add(Me.B_Aceptar)
        Me.P_Botones.Controls.Add(Me.B_Cancelar)
        Me.P_Botones.Controls.Add(Me.P_Separador2)
        Me.P_Botones.Controls.Add(Me.P_Separador1)
        Me.P_Botones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Botones.Location = New System.Drawing.Point(0, 302)
        Me.P_Botones.Name = "P_Botones"
        Me.P_Botones.Size = New System.Drawing.Size(385, 53)
        Me.P_Botones.TabIndex = 4
        '
        'B_Aceptar
        '
        Me.B_Aceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Aceptar.Location = New System.Drawing.Point(207, 17)
        Me.B_Aceptar.Name = "B_Aceptar"
        Me.B_Aceptar.Size = New System.Drawing.Size(80, 24)
        Me.B_Aceptar.TabIndex = 0
        Me.B_Aceptar.Text = "Aceptar"
        Me.B_Aceptar.UseVisualStyleBackColor = True
        '
        'B_Cancelar
        '
        Me.B_Cancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancelar.Location = New System.Drawing.Point(293, 17)
        Me.B_Cancelar.Name = "B_Cancelar"
        Me.B_Cancelar.Size = New System.Drawing.Size(80, 24)
        Me.B_Cancelar.TabIndex = 1
        Me.B_Cancelar.Text = "Cancelar"
        Me.B_Cancelar.UseVisualStyleBackColor = True
        '
        'P_Separador2
        '
        Me.P_Separador2.BackColor = System.Drawing.SystemColors.Window
        Me.P_Separador2.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Separador2.Location = New System.Drawing.Point(0, 1)
        Me.P_Separador2.Name = "P_Separador2"
        Me.P_Separador2.Size = New System.Drawing.Size(385, 1)
        Me.P_Separador2.TabIndex = 3
        '
        'P_Separador1
        '
        Me.P_Separador1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.P_Separador1.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Separador1.Location = New System.Drawing.Point(0, 0)
        Me.P_Separador1.Name = "P_Separador1"
        Me.P_Separador1.Size = New System.Drawing.Size(385, 1)
        Me.P_Separador1.TabIndex = 2
        '
        'GB_Vsp1
        '
        Me.GB_Vsp1.Controls.Add(Me.L_Equipo1)
        Me.GB_Vsp1.Controls.Add(Me.CB_Equipo1)
        Me.GB_Vsp1.Controls.Add(Me.TB_Ip1)
        Me.GB_Vsp1.Controls.Add(Me.TB_Nombre1)
        Me.GB_Vsp1.Controls.Add(Me.L_Ip1)
        Me.GB_Vsp1.Controls.Add(Me.L_Nombre1)
        Me.GB_Vsp1.Enabled = False
        Me.GB_Vsp1.Location = New System.Drawing.Point(12, 12)
        Me.GB_Vsp1.Name = "GB_Vsp1"
        Me.GB_Vsp1.Size = New System.Drawing.Size(360, 128)
        Me.GB_Vsp1.TabIndex = 1
        Me.GB_Vsp1.TabStop = False
        '
        'L_Equipo1
        '
        Me.L_Equipo1.Location = New System.Drawing.Point(18, 23)
        Me.L_Equipo1.Name = "L_Equipo1"
        Me.L_Equipo1.Size = New System.Drawing.Size(64, 20)
        Me.L_Equipo1.TabIndex = 0
        Me.L_Equipo1.Text = "Equipo:"
        Me.L_Equipo1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CB_Equipo1
        '
        Me.CB_Equipo1.FormattingEnabled = True
        Me.CB_Equipo1.Items.AddRange(New Object() {"Melrerix 200", "Melrerix 400", "Melrerix 800"})
        Me.CB_Equipo1.Location = New System.Drawing.Point(88, 24)
        Me.CB_Equipo1.Name = "CB_Equipo1"
        Me.CB_Equipo1.Size = New System.Drawing.Size(256, 21)
        Me.CB_Equipo1.TabIndex = 1
        '
        'TB_Ip1
        '
        Me.TB_Ip1.IP0_Maximo = 255
        Me.TB_Ip1.IP0_Minimo = 0
        Me.TB_Ip1.IP1_Maximo = 255
        Me.TB_Ip1.IP1_Minimo = 0
        Me.TB_Ip1.IP2_Maximo = 255
        Me.TB_Ip1.IP2_Minimo = 0
        Me.TB_Ip1.IP3_Maximo = 253
        Me.TB_Ip1.IP3_Minimo = 1
        Me.TB_Ip1.IpAddr = CType(0, UInteger)
        Me.TB_Ip1.Location = New System.Drawing.Point(88, 88)
        Me.TB_Ip1.Name = "TB_Ip1"
        Me.TB_Ip1.Size = New System.Drawing.Size(256, 20)
        Me.TB_Ip1.TabIndex = 5
        '
        'TB_Nombre1
        '
        Me.TB_Nombre1.Location = New System.Drawing.Point(88, 56)
        Me.TB_Nombre1.Name = "TB_Nombre1"
        Me.TB_Nombre1.Size = New System.Drawing.Size(256, 20)
        Me.TB_Nombre1.TabIndex = 3
        '
        'L_Ip1
        '
        Me.L_Ip1.Location = New System.Drawing.Point(18, 87)
        Me.L_Ip1.Name = "L_Ip1"
        Me.L_Ip1.Size = New System.Drawing.Size(64, 20)
        Me.L_Ip1.TabIndex = 4
        Me.L_Ip1.Text = "IP:"
        Me.L_Ip1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Nombre1
        '
        Me.L_Nombre1.Location = New System.Drawing.Point(18, 55)
        Me.L_Nombre1.Name = "L_Nombre1"
        Me.L_Nombre1.Size = New System.Drawing.Size(64, 20)
        Me.L_Nombre1.TabIndex = 2
        Me.L_Nombre1.Text = "Nombre:"
        Me.L_Nombre1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GB_Vsp2
        '
        Me.GB_Vsp2.Controls.Add(Me.L_Equipo2)
        Me.GB_Vsp2.Controls.Add(Me.CB_Equipo2)
        Me.GB_Vsp2.Controls.Add(Me.L_Ip2)
        Me.GB_Vsp2.Controls.Add(Me.L_Nombre2)
        Me.GB_Vsp2.Controls.Add(Me.TB_Nombre2)
        Me.GB_Vsp2.Controls.Add(Me.TB_Ip2)
        Me.GB_Vsp2.Enabled = False
        Me.GB_Vsp2.Location = New System.Drawing.Point(12, 154)
        Me.GB_Vsp2.Name = "GB_Vsp2"
        Me.GB_Vsp2.Size = New System.Drawing.Size(360, 128)
        Me.GB_Vsp2.TabIndex = 3
        Me.GB_Vsp2.TabStop = False
        '
        'L_Equipo2
        '
        Me.L_Equipo2.Location = New System.Drawing.Point(18, 23)
        Me.L_Equipo2.Name = "L_Equipo2"
        Me.L_Equipo2.Size = New System.Drawing.Size(64, 20)
        Me.L_Equipo2.TabIndex = 0
        Me.L_Equipo2.Text = "Equipo:"
        Me.L_Equipo2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CB_Equipo2
        '
        Me.CB_Equipo2.FormattingEnabled = True
        Me.CB_Equipo2.Items.AddRange(New Object() {"Melrerix 200", "Melrerix 400", "Melrerix 800"})
        Me.CB_Equipo2.Location = New System.Drawing.Point(88, 24)
        Me.CB_Equipo2.Name = "CB_Equipo2"
        Me.CB_Equipo2.Size = New System.Drawing.Size(256, 21)
        Me.CB_Equipo2.TabIndex = 1
        '
        'L_Ip2
        '
        Me.L_Ip2.Location = New System.Drawing.Point(18, 87)
        Me.L_Ip2.Name = "L_Ip2"
        Me.L_Ip2.Size = New System.Drawing.Size(64, 20)
        Me.L_Ip2.TabIndex = 4
        Me.L_Ip2.Text = "IP:"
        Me.L_Ip2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Nombre2
        '
        Me.L_Nombre2.Location = New System.Drawing.Point(18, 55)
        Me.L_Nombre2.Name = "L_Nombre2"
        Me.L_Nombre2.Size = New System.Drawing.Size(64, 20)
        Me.L_Nombre2.TabIndex = 2
        Me.L_Nombre2.Text = "Nombre:"
        Me.L_Nombre2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB_Nombre2
        '
        Me.TB_Nombre2.Location = New System.Drawing.Point(88, 56)
        Me.TB_Nombre2.Name = "TB_Nombre2"
        Me.TB_Nombre2.Size = New System.Drawing.Size(256, 20)
        Me.TB_Nombre2.TabIndex = 3
        '
        'TB_Ip2
        '
        Me.TB_Ip2.IP0_Maximo = 255
        Me.TB_Ip2.IP0_Minimo = 0
        Me.TB_Ip2.IP1_Maximo = 255
        Me.TB_Ip2.IP1_Minimo = 0
        Me.TB_Ip2.IP2_Maximo = 255
        Me.TB_Ip2.IP2_Minimo = 0
        Me.TB_Ip2.IP3_Maximo = 253
        Me.TB_Ip2.IP3_Minimo = 1
        Me.TB_Ip2.IpAddr = CType(0, UInteger)
        Me.TB_Ip2.Location = New System.Drawing.Point(88, 88)
        Me.TB_Ip2.Name = "TB_Ip2"
        Me.TB_Ip2.Size = New System.Drawing.Size(256, 20)
        Me.TB_Ip2.TabIndex = 5
        '
        'ChB_Vsp1
        '
        Me.ChB_Vsp1.AutoSize = True
        Me.ChB_Vsp1.Location = New System.Drawing.Point(28, 10)
        Me.ChB_Vsp1.Name = "ChB_Vsp1"
        Me.ChB_Vsp1.Size = New System.Drawing.Size(82, 17)
        Me.ChB_Vsp1.TabIndex = 0
        Me.ChB_Vsp1.Text = "Melrerix 1"
        Me.ChB_Vsp1.UseVisualStyleBackColor = True
        '
        'ChB_Vsp2
        '
        Me.ChB_Vsp2.AutoSize = True
        Me.ChB_Vsp2.Location = New System.Drawing.Point(28, 153)
        Me.ChB_Vsp2.Name = "ChB_Vsp2"
        Me.ChB_Vsp2.Size = New System.Drawing.Size(82, 17)
        Me.ChB_Vsp2.TabIndex = 2
        Me.ChB_Vsp2.Text = "Melrerix 2"
        Me.ChB_Vsp2.UseVisualStyleBackColor = True
        '
        'FormVspConfig
        '
        Me.AcceptButton = Me.B_Aceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancelar
        Me.ClientSize = New System.Drawing.Size(385, 355)
        Me.Controls.Add(Me.ChB_Vsp2)
        Me.Controls.Add(Me.ChB_Vsp1)
        Me.Controls.Add(Me.GB_Vsp2)
        Me.Controls.Add(Me.GB_Vsp1)
        Me.Controls.Add(Me.P_Botones)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormVspConfig"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Instrumentos"
        Me.P_Botones.ResumeLayout(False)
        Me.GB_Vsp1.ResumeLayout(False)
        Me.GB_Vsp1.PerformLayout()
        Me.GB_Vsp2.ResumeLayout(False)
        Me.GB_Vsp2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents P_Botones As System.Windows.Forms.Panel
    Private WithEvents P_Separador2 As System.Windows.Forms.Panel
    Private WithEvents P_Separador1 As System.Windows.Forms.Panel
    Private WithEvents B_Aceptar As System.Windows.Forms.Button
    Private WithEvents B_Cancelar As System.Windows.Forms.Button
    Private WithEvents GB_Vsp1 As System.Windows.Forms.GroupBox
    Private WithEvents TB_Nombre1 As System.Windows.Forms.TextBox
    Private WithEvents L_Ip1 As System.Windows.Forms.Label
    Private WithEvents L_Nombre1 As System.Windows.Forms.Label
    Private WithEvents TB_Ip1 As Dalnolix.Route.OnLine.App.IPBox
    Private WithEvents GB_Vsp2 As System.Windows.Forms.GroupBox
    Private WithEvents TB_Ip2 As Dalnolix.Route.OnLine.App.IPBox
    Private WithEvents TB_Nombre2 As System.Windows.Forms.TextBox
    Private WithEvents L_Ip2 As System.Windows.Forms.Label
    Private WithEvents L_Nombre2 As System.Windows.Forms.Label
    Private WithEvents L_Equipo1 As System.Windows.Forms.Label
    Private WithEvents CB_Equipo1 As System.Windows.Forms.ComboBox
    Private WithEvents L_Equipo2 As System.Windows.Forms.Label
    Private WithEvents CB_Equipo2 As System.Windows.Forms.ComboBox
    Private WithEvents ChB_Vsp1 As System.Windows.Forms.CheckBox
    Private WithEvents ChB_Vsp2 As System.Windows.Forms.CheckBox
End Class
