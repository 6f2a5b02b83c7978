<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPunto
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GB_Punto = New System.Windows.Forms.GroupBox
        Me.L_Ruta = New System.Windows.Forms.Label
        Me.TB_Ruta = New System.Windows.Forms.TextBox
        Me.L_Maquina = New System.Windows.Forms.Label
        Me.TB_Maquina = New System.Windows.Forms.TextBox
        Me.L_Punto = New System.Windows.Forms.Label
        Me.TB_Punto = New System.Windows.Forms.TextBox
        Me.LV_Analisis = New System.Windows.Forms.ListView
        Me.CH_Tipo = New System.Windows.Forms.ColumnHeader
        Me.CH_Variable = New System.Windows.Forms.ColumnHeader
        Me.CH_Cantidad = New System.Windows.Forms.ColumnHeader
        Me.CH_Frecuencia = New System.Windows.Forms.ColumnHeader
        Me.CH_Medicion = New System.Windows.Forms.ColumnHeader
        Me.P_Botones = New System.Windows.Forms.Panel
        Me.B_Ver = New System.Windows.Forms.Button
        Me.B_Cerrar = New System.Windows.Forms.Button
        Me.GB_Punto.SuspendLayout()
        Me.P_Botones.SuspendLayout()
        Me.SuspendLayout()
        '
        'GB_Punto
        '
        Me.GB_Punto.Controls.Add(Me.L_Ruta)
        Me.GB_Punto.Controls.Add(Me.TB_Ruta)
        Me.GB_Punto.Controls.Add(Me.L_Maquina)
        Me.GB_Punto.Controls.Add(Me.TB_Maquina)
        Me.GB_Punto.Controls.Add(Me.L_Punto)
        Me.GB_Punto.Controls.Add(Me.TB_Punto)
        Me.GB_Punto.Dock = System.Windows.Forms.DockStyle.Top
        Me.GB_Punto.Name = "GB_Punto"
        Me.GB_Punto.Size = New System.Drawing.Size(584, 104)
        Me.GB_Punto.TabIndex = 0
        Me.GB_Punto.TabStop = False
        Me.GB_Punto.Text = "Punto"
        '
        'L_Ruta
        '
        Me.L_Ruta.Location = New System.Drawing.Point(12, 22)
        Me.L_Ruta.Name = "L_Ruta"
        Me.L_Ruta.Size = New System.Drawing.Size(70, 20)
        Me.L_Ruta.Text = "Ruta:"
        '
        'TB_Ruta
        '
        Me.TB_Ruta.Location = New System.Drawing.Point(88, 19)
        Me.TB_Ruta.Name = "TB_Ruta"
        Me.TB_Ruta.ReadOnly = True
        Me.TB_Ruta.Size = New System.Drawing.Size(480, 20)
        Me.TB_Ruta.TabIndex = 0
        '
        'L_Maquina
        '
        Me.L_Maquina.Location = New System.Drawing.Point(12, 48)
        Me.L_Maquina.Name = "L_Maquina"
        Me.L_Maquina.Size = New System.Drawing.Size(70, 20)
        Me.L_Maquina.Text = "Máquina:"
        '
        'TB_Maquina
        '
        Me.TB_Maquina.Location = New System.Drawing.Point(88, 45)
        Me.TB_Maquina.Name = "TB_Maquina"
        Me.TB_Maquina.ReadOnly = True
        Me.TB_Maquina.Size = New System.Drawing.Size(480, 20)
        Me.TB_Maquina.TabIndex = 1
        '
        'L_Punto
        '
        Me.L_Punto.Location = New System.Drawing.Point(12, 74)
        Me.L_Punto.Name = "L_Punto"
        Me.L_Punto.Size = New System.Drawing.Size(70, 20)
        Me.L_Punto.Text = "Punto:"
        '
        'TB_Punto
        '
        Me.TB_Punto.Location = New System.Drawing.Point(88, 71)
        Me.TB_Punto.Name = "TB_Punto"
        Me.TB_Punto.ReadOnly = True
        Me.TB_Punto.Size = New System.Drawing.Size(480, 20)
        Me.TB_Punto.TabIndex = 2
        '
        'LV_Analisis
        '
        Me.LV_Analisis.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CH_Tipo, Me.CH_Variable, Me.CH_Cantidad, Me.CH_Frecuencia, Me.CH_Medicion})
        Me.LV_Analisis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV_Analisis.FullRowSelect = True
        Me.LV_Analisis.HideSelection = False
        Me.LV_Analisis.MultiSelect = False
        Me.LV_Analisis.Name = "LV_Analisis"
        Me.LV_Analisis.TabIndex = 1
        Me.LV_Analisis.View = System.Windows.Forms.View.Details
        '
        'CH_Tipo
        '
        Me.CH_Tipo.Text = "Análisis"
        Me.CH_Tipo.Width = 110
        '
        'CH_Variable
        '
        Me.CH_Variable.Text = "Variable"
        Me.CH_Variable.Width = 110
        '
        'CH_Cantidad
        '
        Me.CH_Cantidad.Text = "Líneas / Muestras"
        Me.CH_Cantidad.Width = 120
        '
        'CH_Frecuencia
        '
        Me.CH_Frecuencia.Text = "Frecuencia"
        Me.CH_Frecuencia.Width = 90
        '
        'CH_Medicion
        '
        Me.CH_Medicion.Text = "Medición"
        Me.CH_Medicion.Width = 140
        '
        'P_Botones
        '
        Me.P_Botones.Controls.Add(Me.B_Ver)
        Me.P_Botones.Controls.Add(Me.B_Cerrar)
        Me.P_Botones.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.P_Botones.Name = "P_Botones"
        Me.P_Botones.Size = New System.Drawing.Size(584, 48)
        Me.P_Botones.TabIndex = 2
        '
        'B_Ver
        '
        Me.B_Ver.Enabled = False
        Me.B_Ver.Location = New System.Drawing.Point(386, 12)
        Me.B_Ver.Name = "B_Ver"
        Me.B_Ver.Size = New System.Drawing.Size(88, 26)
        Me.B_Ver.TabIndex = 0
        Me.B_Ver.Text = "Ver"
        Me.B_Ver.UseVisualStyleBackColor = True
        '
        'B_Cerrar
        '
        Me.B_Cerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cerrar.Location = New System.Drawing.Point(484, 12)
        Me.B_Cerrar.Name = "B_Cerrar"
        Me.B_Cerrar.Size = New System.Drawing.Size(88, 26)
        Me.B_Cerrar.TabIndex = 1
        Me.B_Cerrar.Text = "Cerrar"
        Me.B_Cerrar.UseVisualStyleBackColor = True
        '
        'FormPunto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cerrar
        Me.ClientSize = New System.Drawing.Size(584, 320)
        Me.Controls.Add(Me.LV_Analisis)
        Me.Controls.Add(Me.GB_Punto)
        Me.Controls.Add(Me.P_Botones)
        Me.MinimizeBox = False
        Me.Name = "FormPunto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Punto"
        Me.GB_Punto.ResumeLayout(False)
        Me.GB_Punto.PerformLayout()
        Me.P_Botones.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents GB_Punto As System.Windows.Forms.GroupBox
    Private WithEvents L_Ruta As System.Windows.Forms.Label
    Private WithEvents TB_Ruta As System.Windows.Forms.TextBox
    Private WithEvents L_Maquina As System.Windows.Forms.Label
    Private WithEvents TB_Maquina As System.Windows.Forms.TextBox
    Private WithEvents L_Punto As System.Windows.Forms.Label
    Private WithEvents TB_Punto As System.Windows.Forms.TextBox
    Private WithEvents LV_Analisis As System.Windows.Forms.ListView
    Private WithEvents CH_Tipo As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Variable As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Cantidad As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Frecuencia As System.Windows.Forms.ColumnHeader
    Private WithEvents CH_Medicion As System.Windows.Forms.ColumnHeader
    Private WithEvents P_Botones As System.Windows.Forms.Panel
    Private WithEvents B_Ver As System.Windows.Forms.Button
    Private WithEvents B_Cerrar As System.Windows.Forms.Button
End Class
