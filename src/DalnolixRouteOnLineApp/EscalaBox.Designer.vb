Partial Class EscalaBox
    Inherits System.Windows.Forms.TextBox

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'EscalaBox
        '
        Me.Size = New System.Drawing.Size(208, 20)
        Me.ResumeLayout(False)
    End Sub

End Class
