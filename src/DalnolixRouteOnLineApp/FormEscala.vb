Public Class FormEscala

    Public Sub New(ByVal Unidad As String)
        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent()
        L_Unidad.Text = Unidad

    End Sub

    Public Property Escala() As Single
        Get
            Return CType(NB_Escala.Value, Single)
        End Get
        Set(ByVal value As Single)
            ' Converting NaN or infinity to Decimal throws an OverflowException.
            NB_Escala.Value = CType(value, Decimal)
        End Set
    End Property

    Private Sub B_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Aceptar.Click

        ' B_Aceptar has no DialogResult set in the designer, so OK is assigned here.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
End Class
