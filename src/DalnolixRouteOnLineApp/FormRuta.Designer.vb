<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRuta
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRuta))
        Me.P_Botones = New System.Windows.Forms.Panel
        Me.P_Divisor1 = New System.Windows.Forms.Panel
        Me.P_Divisor2 = New System.Windows.Forms.Panel
        Me.B_Cancelar = New System.Windows.Forms.Button
        Me.B_Aceptar = New System.Windows.Forms.Button
        Me.GB_Rutas = New System.Windows.Forms.GroupBox
        Me.CB_Rutas = New System.Windows.Forms.ComboBox
        Me.P_Botones.SuspendLayout()
        Me.GB_Rutas.SuspendLayout()
        Me.SuspendLayout()
        '
        'P_Botones
        '
        Me.P_Botones.Controls.Add(Me.P_Divisor1)
        Me.P_Botones.Controls.Add(Me.P_Divisor2)
        Me.P_Botones.Controls.Add(Me.B_Cancelar)
        Me.P_Botones.Controls.Add(Me.B_Aceptar)
        Me.P_Botones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Botones.Location = New System.Drawing.Point(0, 103)
        Me.P_Botones.Name = "P_Botones"
        Me.P_Botones.Size = New System.Drawing.Size(432, 64)
        Me.P_Botones.TabIndex = 1
        '
        'P_Divisor1
        '
        Me.P_Divisor1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.P_Divisor1.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Divisor1.Location = New System.Drawing.Point(0, 1)
        Me.P_Divisor1.Name = "P_Divisor1"
        Me.P_Divisor1.Size = New System.Drawing.Size(432, 1)
        Me.P_Divisor1.TabIndex = 3
        '
        'P_Divisor2
        '
        Me.P_Divisor2.BackColor = System.Drawing.SystemColors.ControlDark
        Me.P_Divisor2.Dock = System.Windows.Forms.DockStyle.Top
        Me.P_Divisor2.Location = New System.Drawing.Point(0, 0)
        Me.P_Divisor2.Name = "P_Divisor2"
        Me.P_Divisor2.Size = New System.Drawing.Size(432, 1)
        Me.P_Divisor2.TabIndex = 2
        '
        'B_Cancelar
        '
        Me.B_Cancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancelar.Location = New System.Drawing.Point(300, 20)
        Me.B_Cancelar.Name = "B_Cancelar"
        Me.B_Cancelar.Size = New System.Drawing.Size(120, 32)
        Me.B_Cancelar.TabIndex = 1
        Me.B_Cancelar.Text = "Cancelar"
        Me.B_Cancelar.UseVisualStyleBackColor = True
        '
        'B_Aceptar
        '
        Me.B_Aceptar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.B_Aceptar.Location = New System.Drawing.Point(174, 20)
        Me.B_Aceptar.Name = "B_Aceptar"
        Me.B_Aceptar.Size = New System.Drawing.Size(120, 32)
        Me.B_Aceptar.TabIndex = 0
        Me.B_Aceptar.Text = "Aceptar"
        Me.B_Aceptar.UseVisualStyleBackColor = True
        '
        'GB_Rutas
        '
        Me.GB_Rutas.Controls.Add(Me.CB_Rutas)
        Me.GB_Rutas.Location = New System.Drawing.Point(12, 13)
        Me.GB_Rutas.Name = "GB_Rutas"
        Me.GB_Rutas.Size = New System.Drawing.Size(408, 73)
        Me.GB_Rutas.TabIndex = 0
        Me.GB_Rutas.TabStop = False
        Me.GB_Rutas.Text = "Rutas"
        '
        'CB_Rutas
        '
        Me.CB_Rutas.BackColor = System.Drawing.SystemColors.Window
        Me.CB_Rutas.DisplayMember = "Nombre"
        Me.CB_Rutas.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Rutas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Rutas.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.CB_Rutas.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CB_Rutas.FormattingEnabled = True
        Me.CB_Rutas.ItemHeight = 28
        Me.CB_Rutas.Location = New System.Drawing.Point(9, 23)
        Me.CB_Rutas.Name = "CB_Rutas"
        Me.CB_Rutas.Size = New System.Drawing.Size(388, 34)
        Me.CB_Rutas.TabIndex = 0
        '
        'FormRuta
        '
        Me.AcceptButton = Me.B_Aceptar
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancelar
        Me.ClientSize = New System.Drawing.Size(432, 167)
        Me.Controls.Add(Me.GB_Rutas)
        Me.Controls.Add(Me.P_Botones)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormRuta"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Seleccionar Ruta"
        Me.P_Botones.ResumeLayout(False)
        Me.GB_Rutas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents P_Botones As System.Windows.Forms.Panel
    Private WithEvents P_Divisor2 As System.Windows.Forms.Panel
    Private WithEvents P_Divisor1 As System.Windows.Forms.Panel
    Private WithEvents B_Cancelar As System.Windows.Forms.Button
    Private WithEvents B_Aceptar As System.Windows.Forms.Button
    Private WithEvents GB_Rutas As System.Windows.Forms.GroupBox
    Private WithEvents CB_Rutas As System.Windows.Forms.ComboBox
End Class
