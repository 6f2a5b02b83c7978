''' <summary>
''' A dialog for choosing a scale's lower and upper bounds, each box labelled with the unit given to
''' the constructor. Callers set Minimum and Maximum first, which give both boxes the same allowed
''' range, and then set EscMinimo and EscMaximo. Accept closes the dialog with OK only when the
''' maximum is strictly greater than the minimum.
''' </summary>
Public Class FormEscalaMaxMin

    Public Sub New(ByVal Unidad As String)
        InitializeComponent()
        Me.L_UndMin.Text = Unidad
        Me.L_UndMax.Text = Unidad
    End Sub

#Region "Propiedades"

    Public Property Maximum() As Single
        Get
            ' Only the max box is read, since the setter keeps both boxes' limits equal.
            Return CType(Me.NB_EscMax.Maximum, Single)
        End Get
        Set(ByVal value As Single)
            Me.NB_EscMax.Maximum = CType(value, Decimal)
            Me.NB_EscMin.Maximum = CType(value, Decimal)
        End Set
    End Property

    Public Property Minimum() As Single
        Get
            Return CType(Me.NB_EscMax.Minimum, Single)
        End Get
        Set(ByVal value As Single)
            Me.NB_EscMax.Minimum = CType(value, Decimal)
            Me.NB_EscMin.Minimum = CType(value, Decimal)
        End Set
    End Property

    Public Property EscMaximo() As Single
        Get
            Return CType(Me.NB_EscMax.Value, Single)
        End Get
        Set(ByVal value As Single)
            ' Set the range first, because a value outside the box's limits throws.
            Me.NB_EscMax.Value = CType(value, Decimal)
        End Set
    End Property

    Public Property EscMinimo() As Single
        Get
            Return CType(Me.NB_EscMin.Value, Single)
        End Get
        Set(ByVal value As Single)
            Me.NB_EscMin.Value = CType(value, Decimal)
        End Set
    End Property

#End Region

#Region "Eventos"

    Private Sub B_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Aceptar.Click

        ' Equal values are rejected too, so max 10 with min 10 keeps the dialog open.
        If Me.NB_EscMax.Value <= Me.NB_EscMin.Value Then
            MsgBox("El valor máximo de la escala debe ser mayor al valor mínimo.", MsgBoxStyle.Exclamation, AppService.Name)
            Exit Sub
        End If

        ' Setting this closes a modal form and returns OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

#End Region

End Class
