' Lets the user pick one route from a VcrFile's Rutas in an owner-drawn combo box that shows an
' icon beside each route's Nombre. The constructor fills the list and preselects its first entry.
' The accept button closes the dialog with OK only when a route is selected, and the caller then
' reads SelectedRutaIndex to find that route in the file's own list.
Imports Dalnolix.VCR.Entities
Public Class FormRuta

#Region " Campos Privados "
    Private m_VcdFile As VcrFile
#End Region

#Region " Constructor "
    Public Sub New(ByVal Vf As VcrFile)

        InitializeComponent()

        ' The icon is loaded before items are added because the DrawItem handler uses it without a
        ' null check.
        m_RutaImage = My.Resources.Ruta_24x24_256c.ToBitmap

        m_VcdFile = Vf

        For Each rutaItem As Ruta In m_VcdFile.Rutas
            CB_Rutas.Items.Add(rutaItem)
        Next

        If CB_Rutas.Items.Count > 0 Then
            CB_Rutas.SelectedItem = CB_Rutas.Items(0)
        End If

    End Sub
#End Region

#Region " Propiedades "
    Public ReadOnly Property SelectedRutaIndex As Integer
        Get
            ' This returns -1 when nothing is selected.
            Return m_VcdFile.Rutas.IndexOf(CB_Rutas.SelectedItem)
        End Get
    End Property
#End Region

#Region " Private "
    Private Sub B_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Aceptar.Click
        If CB_Rutas.SelectedItem Is Nothing Then
            MsgBox("Seleccione una ruta", MsgBoxStyle.Exclamation, AppService.Name)
        Else
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub
#End Region

    Private m_RutaImage As Image
    Private ItemSFL As StringFormat = New StringFormat() With {
      .Alignment = StringAlignment.Near,
      .LineAlignment = StringAlignment.Center,
      .FormatFlags = StringFormatFlags.LineLimit}


    Private Sub CB_Rutas_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CB_Rutas.DrawItem
        Dim fcolor As Color

        ' Highlight colors apply only to the open list's selected row, not to the edit portion: a
        ' state of Selected plus ComboBoxEdit masks to both flags, so it fails this test.
        If (e.State And (DrawItemState.Selected Or DrawItemState.ComboBoxEdit)) = DrawItemState.Selected Then
            e.Graphics.FillRectangle(SystemBrushes.ActiveCaption, e.Bounds)
            fcolor = SystemColors.ActiveCaptionText
        Else
            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
            fcolor = SystemColors.WindowText
        End If

        Dim img As Image = Me.m_RutaImage

        ' This centers the icon vertically: with bounds 30 high and a 24-pixel icon, it sits 3
        ' pixels down.
        Dim ri As Rectangle = New Rectangle(e.Bounds.X + 2, e.Bounds.Y + (e.Bounds.Height - img.Height) / 2, img.Size.Width, img.Size.Height)
        Dim rf As RectangleF = New RectangleF(e.Bounds.X + 4 + img.Size.Width, e.Bounds.Y, e.Bounds.Width - 4 - img.Size.Width, e.Bounds.Height)

        e.Graphics.DrawImage(img, ri, New Rectangle(0, 0, img.Width, img.Height), GraphicsUnit.Pixel)

        ' A negative index means there is no item to draw, so only the background and icon are
        ' drawn.
        If e.Index >= 0 Then
            e.Graphics.DrawString(CB_Rutas.Items(e.Index).Nombre, e.Font, SystemBrushes.FromSystemColor(fcolor), rf, ItemSFL)
        End If
        e.DrawFocusRectangle()
    End Sub

End Class
