<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEscala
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

    Private WithEvents L_Unidad As System.Windows.Forms.Label
    Private WithEvents NB_Escala As EscalaBox
    Private WithEvents P_Gris As System.Windows.Forms.Panel
    Private WithEvents P_Blanco As System.Windows.Forms.Panel
    Private WithEvents B_Aceptar As System.Windows.Forms.Button
    Private WithEvents B_Cancelar As System.Windows.Forms.Button
    Private WithEvents L_Escala As System.Windows.Forms.Label

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEscala))
        Me.L_Unidad = New System.Windows.Forms.Label()
        Me.NB_Escala = New Dalnolix.Route.OnLine.App.EscalaBox()
        Me.L_Escala = New System.Windows.Forms.Label()
        Me.P_Gris = New System.Windows.Forms.Panel()
        Me.P_Blanco = New System.Windows.Forms.Panel()
        Me.B_Aceptar = New System.Windows.Forms.Button()
        Me.B_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'L_Unidad
        '
        resources.ApplyResources(Me.L_Unidad, "L_Unidad")
        Me.L_Unidad.BackColor = System.Drawing.SystemColors.Control
        Me.L_Unidad.ForeColor = System.Drawing.Color.RoyalBlue
        Me.L_Unidad.Name = "L_Unidad"
        '
        'NB_Escala
        '
        resources.ApplyResources(Me.NB_Escala, "NB_Escala")
        Me.NB_Escala.DecadaInc = False
        Me.NB_Escala.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NB_Escala.Minimum = New Decimal(New Integer() {1, 0, 0, 393216})
        Me.NB_Escala.Name = "NB_Escala"
        Me.NB_Escala.Value = New Decimal(New Integer() {1, 0, 0, 393216})
        '
        'L_Escala
        '
        Me.L_Escala.ForeColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.L_Escala, "L_Escala")
        Me.L_Escala.Name = "L_Escala"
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
        'FormEscala
        '
        Me.AcceptButton = Me.B_Aceptar
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.B_Cancelar
        Me.Controls.Add(Me.L_Escala)
        Me.Controls.Add(Me.P_Gris)
        Me.Controls.Add(Me.NB_Escala)
        Me.Controls.Add(Me.L_Unidad)
        Me.Controls.Add(Me.P_Blanco)
        Me.Controls.Add(Me.B_Aceptar)
        Me.Controls.Add(Me.B_Cancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEscala"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
