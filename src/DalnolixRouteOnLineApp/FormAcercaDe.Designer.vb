<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAcercaDe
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
        Me.L_SitioWeb = New System.Windows.Forms.LinkLabel()
        Me.L_Header = New System.Windows.Forms.Label()
        Me.L_Software = New System.Windows.Forms.Label()
        Me.L_Version = New System.Windows.Forms.Label()
        Me.B_Cerrar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'L_SitioWeb
        '
        Me.L_SitioWeb.BackColor = System.Drawing.Color.Transparent
        Me.L_SitioWeb.Location = New System.Drawing.Point(345, 237)
        Me.L_SitioWeb.Name = "L_SitioWeb"
        Me.L_SitioWeb.Size = New System.Drawing.Size(120, 16)
        Me.L_SitioWeb.TabIndex = 4
        Me.L_SitioWeb.TabStop = True
        Me.L_SitioWeb.Text = "sitio.example"
        Me.L_SitioWeb.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'L_Header
        '
        Me.L_Header.BackColor = System.Drawing.Color.Transparent
        Me.L_Header.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Header.ForeColor = System.Drawing.Color.DimGray
        Me.L_Header.Location = New System.Drawing.Point(305, 7)
        Me.L_Header.Name = "L_Header"
        Me.L_Header.Size = New System.Drawing.Size(160, 20)
        Me.L_Header.TabIndex = 0
        Me.L_Header.Text = "Route OnLine"
        Me.L_Header.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'L_Software
        '
        Me.L_Software.BackColor = System.Drawing.Color.Transparent
        Me.L_Software.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Software.ForeColor = System.Drawing.Color.DimGray
        Me.L_Software.Location = New System.Drawing.Point(65, 80)
        Me.L_Software.Name = "L_Software"
        Me.L_Software.Size = New System.Drawing.Size(120, 20)
        Me.L_Software.TabIndex = 1
        Me.L_Software.Text = "Route OnLine"
        Me.L_Software.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_Version
        '
        Me.L_Version.BackColor = System.Drawing.Color.Transparent
        Me.L_Version.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_Version.ForeColor = System.Drawing.Color.DimGray
        Me.L_Version.Location = New System.Drawing.Point(65, 100)
        Me.L_Version.Name = "L_Version"
        Me.L_Version.Size = New System.Drawing.Size(120, 20)
        Me.L_Version.TabIndex = 2
        Me.L_Version.Text = "Versión: 1.0"
        Me.L_Version.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'B_Cerrar
        '
        Me.B_Cerrar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.B_Cerrar.Location = New System.Drawing.Point(371, 197)
        Me.B_Cerrar.Name = "B_Cerrar"
        Me.B_Cerrar.Size = New System.Drawing.Size(80, 24)
        Me.B_Cerrar.TabIndex = 3
        Me.B_Cerrar.Text = "Cerrar"
        Me.B_Cerrar.UseVisualStyleBackColor = True
        '
        'FormAcercaDe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.AcercaDe
        Me.CancelButton = Me.B_Cerrar
        Me.ClientSize = New System.Drawing.Size(474, 256)
        Me.ControlBox = False
        Me.Controls.Add(Me.B_Cerrar)
        Me.Controls.Add(Me.L_Version)
        Me.Controls.Add(Me.L_Software)
        Me.Controls.Add(Me.L_Header)
        Me.Controls.Add(Me.L_SitioWeb)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormAcercaDe"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FormAcercaDe"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents L_SitioWeb As System.Windows.Forms.LinkLabel
    Private WithEvents L_Header As System.Windows.Forms.Label
    Private WithEvents L_Software As System.Windows.Forms.Label
    Private WithEvents L_Version As System.Windows.Forms.Label
    Private WithEvents B_Cerrar As System.Windows.Forms.Button
End Class
