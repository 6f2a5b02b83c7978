<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEscalaMaxMin
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Private WithEvents L_UndMax As System.Windows.Forms.Label
    Private WithEvents NB_EscMax As EscalaBox
    Private WithEvents NB_EscMin As EscalaBox
    Private WithEvents L_UndMin As System.Windows.Forms.Label
    Private WithEvents L_EscMax As System.Windows.Forms.Label
    Private WithEvents P_Gris As System.Windows.Forms.Panel
    Private WithEvents P_Blanco As System.Windows.Forms.Panel
    Private WithEvents B_Aceptar As System.Windows.Forms.Button
    Private WithEvents B_Cancelar As System.Windows.Forms.Button
    Private WithEvents L_EscMin As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEscalaMaxMin))
        Me.L_UndMax = New System.Windows.Forms.Label()
        Me.NB_EscMax = New EscalaBox()
        Me.NB_EscMin = New EscalaBox()
        Me.L_UndMin = New System.Windows.Forms.Label()
        Me.L_EscMax = New System.Windows.Forms.Label()
        Me.L_EscMin = New System.Windows.Forms.Label()
        Me.P_Gris = New System.Windows.Forms.Panel()
        Me.P_Blanco = New System.Windows.Forms.Panel()
        Me.B_Aceptar = New System.Windows.Forms.Button()
        Me.B_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'L_UndMax
        '
        resources.ApplyResources(Me.L_UndMax, "L_UndMax")
        Me.L_UndMax.BackColor = System.Drawing.SystemColors.Control
        Me.L_UndMax.ForeColor = System.Drawing.Color.RoyalBlue
        Me.L_UndMax.Name = "L_UndMax"
        '
        'NB_EscMax
        '
        resources.ApplyResources(Me.NB_EscMax, "NB_EscMax")
        Me.NB_EscMax.DecadaInc = False
        Me.NB_EscMax.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NB_EscMax.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.NB_EscMax.Name = "NB_EscMax"
        Me.NB_EscMax.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'NB_EscMin
        '
        resources.ApplyResources(Me.NB_EscMin, "NB_EscMin")
        Me.NB_EscMin.DecadaInc = False
        Me.NB_EscMin.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NB_EscMin.Minimum = New Decimal(New Integer() {1000000, 0, 0, -2147483648})
        Me.NB_EscMin.Name = "NB_EscMin"
        Me.NB_EscMin.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'L_UndMin
        '
        resources.ApplyResources(Me.L_UndMin, "L_UndMin")
        Me.L_UndMin.BackColor = System.Drawing.SystemColors.Control
        Me.L_UndMin.ForeColor = System.Drawing.Color.RoyalBlue
        Me.L_UndMin.Name = "L_UndMin"
        '
        'L_EscMax
        '
        Me.L_EscMax.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.L_EscMax, "L_EscMax")
        Me.L_EscMax.Name = "L_EscMax"
        '
        'L_EscMin
        '
        Me.L_EscMin.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.L_EscMin, "L_EscMin")
        Me.L_EscMin.Name = "L_EscMin"
        '
        'P_Gris
        '
        resources.ApplyResources(Me.P_Gris, "P_Gris")
        Me.P_Gris.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.P_Gris.Name = "P_Gris"
        '
        'P_Blanco
        '
        resources.ApplyResources(Me.P_Blanco, "P_Blanco")
        Me.P_Blanco.BackColor = System.Drawing.SystemColors.Window
        Me.P_Blanco.Name = "P_Blanco"
        '
        'B_Aceptar
        '
        resources.ApplyResources(Me.B_Aceptar, "B_Aceptar")
        Me.B_Aceptar.Name = "B_Aceptar"
        Me.B_Aceptar.UseVisualStyleBackColor = True
        '
        'B_Cancelar
        '
        resources.ApplyResources(Me.B_Cancelar, "B_Cancelar")
        Me.B_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cancelar.Name = "B_Cancelar"
        Me.B_Cancelar.UseVisualStyleBackColor = True
        '
        'FormEscalaMaxMin
        '
        Me.AcceptButton = Me.B_Aceptar
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancelar
        Me.Controls.Add(Me.P_Gris)
        Me.Controls.Add(Me.P_Blanco)
        Me.Controls.Add(Me.B_Aceptar)
        Me.Controls.Add(Me.B_Cancelar)
        Me.Controls.Add(Me.L_EscMin)
        Me.Controls.Add(Me.L_EscMax)
        Me.Controls.Add(Me.NB_EscMax)
        Me.Controls.Add(Me.L_UndMin)
        Me.Controls.Add(Me.L_UndMax)
        Me.Controls.Add(Me.NB_EscMin)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEscalaMaxMin"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
