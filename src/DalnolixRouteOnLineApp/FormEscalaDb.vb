''' <summary>
''' Dialog for choosing a scale's minimum and maximum, with the given unit shown beside both spin
''' boxes. The range limits apply to both boxes together. Accepting closes the dialog with OK only
''' when the maximum exceeds the minimum.
''' </summary>
Public Class FormEscalaDb

    Public Sub New(ByVal Unidad As String)
        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent()
        L_UndMin.Text = Unidad
        L_UndMax.Text = Unidad

    End Sub

    Public Property Maximum() As Single
        Get
            Return CType(NB_EscMax.Maximum, Single)
        End Get
        Set(ByVal value As Single)
            ' A NumericUpDown clamps its current value into a new range, so set Maximum and
            ' Minimum before EscMaximo and EscMinimo.
            NB_EscMax.Maximum = CType(value, Decimal)
            NB_EscMin.Maximum = CType(value, Decimal)
        End Set
    End Property

    Public Property Minimum() As Single
        Get
            ' The getter reads only the max box, which matches the min box as long as limits are
            ' changed only through these properties.
            Return CType(NB_EscMax.Minimum, Single)
        End Get
        Set(ByVal value As Single)
            NB_EscMax.Minimum = CType(value, Decimal)
            NB_EscMin.Minimum = CType(value, Decimal)
        End Set
    End Property

    Public Property EscMaximo() As Single
        Get
            Return CType(NB_EscMax.Value, Single)
        End Get
        Set(ByVal value As Single)
            NB_EscMax.Value = CType(value, Decimal)
        End Set
    End Property

    Public Property EscMinimo() As Single
        Get
            Return CType(NB_EscMin.Value, Single)
        End Get
        Set(ByVal value As Single)
            NB_EscMin.Value = CType(value, Decimal)
        End Set
    End Property

    Private Sub B_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Aceptar.Click

        ' Equal values are rejected too: min 10 and max 10 shows the warning and keeps the dialog
        ' open.
        If NB_EscMax.Value <= NB_EscMin.Value Then
            MsgBox("El valor máximo de la escala debe ser mayor al valor mínimo.", _
                   MsgBoxStyle.Exclamation, AppService.Name)
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
End Class
