Partial Class IPBox
    Inherits System.Windows.Forms.TextBox

    'TextBox overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TB_IP3 = New IPFieldBox
        Me.TB_IP2 = New IPFieldBox
        Me.TB_IP1 = New IPFieldBox
        Me.TB_IP0 = New IPFieldBox
        CType(Me.TB_IP3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TB_IP2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TB_IP1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TB_IP0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TB_IP3
        '
        Me.TB_IP3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_IP3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_IP3.Invalido = 127
        Me.TB_IP3.Location = New System.Drawing.Point(4, 1)
        Me.TB_IP3.Maximo = 253
        Me.TB_IP3.MaxLength = 3
        Me.TB_IP3.Minimo = 1
        Me.TB_IP3.Name = "TB_IP3"
        Me.TB_IP3.Size = New System.Drawing.Size(24, 14)
        Me.TB_IP3.TabIndex = 0
        Me.TB_IP3.TabStop = True
        Me.TB_IP3.Text = ""
        Me.TB_IP3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_IP2
        '
        Me.TB_IP2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_IP2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_IP2.Invalido = -1
        Me.TB_IP2.Location = New System.Drawing.Point(36, 1)
        Me.TB_IP2.Maximo = 255
        Me.TB_IP2.MaxLength = 3
        Me.TB_IP2.Minimo = 0
        Me.TB_IP2.Name = "TB_IP2"
        Me.TB_IP2.Size = New System.Drawing.Size(24, 14)
        Me.TB_IP2.TabIndex = 1
        Me.TB_IP2.TabStop = False
        Me.TB_IP2.Text = ""
        Me.TB_IP2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_IP1
        '
        Me.TB_IP1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_IP1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_IP1.Invalido = -1
        Me.TB_IP1.Location = New System.Drawing.Point(68, 1)
        Me.TB_IP1.Maximo = 255
        Me.TB_IP1.MaxLength = 3
        Me.TB_IP1.Minimo = 0
        Me.TB_IP1.Name = "TB_IP1"
        Me.TB_IP1.Size = New System.Drawing.Size(24, 14)
        Me.TB_IP1.TabIndex = 2
        Me.TB_IP1.TabStop = False
        Me.TB_IP1.Text = ""
        Me.TB_IP1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TB_IP0
        '
        Me.TB_IP0.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TB_IP0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB_IP0.Invalido = -1
        Me.TB_IP0.Location = New System.Drawing.Point(100, 1)
        Me.TB_IP0.Maximo = 255
        Me.TB_IP0.MaxLength = 3
        Me.TB_IP0.Minimo = 0
        Me.TB_IP0.Name = "TB_IP0"
        Me.TB_IP0.Size = New System.Drawing.Size(24, 14)
        Me.TB_IP0.TabIndex = 3
        Me.TB_IP0.TabStop = False
        Me.TB_IP0.Text = ""
        Me.TB_IP0.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'IPBox
        '
        Me.Controls.Add(Me.TB_IP0)
        Me.Controls.Add(Me.TB_IP1)
        Me.Controls.Add(Me.TB_IP2)
        Me.Controls.Add(Me.TB_IP3)
        Me.Name = "IPBox"
        Me.Size = New System.Drawing.Size(131, 24)
        CType(Me.TB_IP3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TB_IP2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TB_IP1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TB_IP0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents TB_IP3 As IPFieldBox
    Private WithEvents TB_IP2 As IPFieldBox
    Private WithEvents TB_IP1 As IPFieldBox
    Private WithEvents TB_IP0 As IPFieldBox

End Class
