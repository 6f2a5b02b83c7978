' Edits the settings of two numbered slots (enabled flag, model, name and IP) kept in My.Settings.
' Load copies the stored values into the controls. Accept validates them with CfgCheck, writes
' them back and saves. Closing uses CfgChange to ask before discarding edits. VspToIndex and
' VspFromIndex translate model strings to combo box positions and back, and IPService converts the
' stored IP strings for the IP controls.
Imports System.ComponentModel

Public Class FormVspConfig

#Region "Eventos del formulario"
    ''' <summary>
    ''' A stored model string that VspToIndex does not recognise gives index -1, which leaves that
    ''' combo box with no selection.
    ''' </summary>
    Private Sub FormVspConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChB_Vsp1.Checked = My.Settings.Vsp1Enable
        CB_Equipo1.SelectedIndex = VspToIndex(My.Settings.Vsp1Equipo)
        TB_Nombre1.Text = My.Settings.Vsp1Nombre
        TB_Ip1.IpAddr = IPService.IPtoInt(My.Settings.Vsp1Ip)

        ChB_Vsp2.Checked = My.Settings.Vsp2Enable
        CB_Equipo2.SelectedIndex = VspToIndex(My.Settings.Vsp2Equipo)
        TB_Nombre2.Text = My.Settings.Vsp2Nombre
        TB_Ip2.IpAddr = IPService.IPtoInt(My.Settings.Vsp2Ip)
    End Sub

    Private Sub FormVspConfig_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles MyBase.Closing
        ' CfgChange is evaluated first, so the question only appears when some control differs
        ' from the stored settings; answering No sets Cancel and keeps the form open. After a
        ' successful save the controls equal the settings, so closing does not prompt.
        If CfgChange() AndAlso MsgBox("¿Desea salir sin guardar los cambios?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, AppService.Name) = MsgBoxResult.No Then
            e.Cancel = True
        End If
    End Sub

    Private Sub B_Aceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles B_Aceptar.Click
        ' Nothing is written unless CfgCheck passes. A disabled slot's fields are not validated
        ' but are still stored; for example, a slot with no model selected stores an empty string.
        If CfgCheck() Then
            My.Settings.Vsp1Enable = ChB_Vsp1.Checked
            My.Settings.Vsp1Equipo = VspFromIndex(CB_Equipo1.SelectedIndex)
            My.Settings.Vsp1Nombre = TB_Nombre1.Text
            My.Settings.Vsp1Ip = IPService.IPtoString(TB_Ip1.IpAddr)

            My.Settings.Vsp2Enable = ChB_Vsp2.Checked
            My.Settings.Vsp2Equipo = VspFromIndex(CB_Equipo2.SelectedIndex)
            My.Settings.Vsp2Nombre = TB_Nombre2.Text
            My.Settings.Vsp2Ip = IPService.IPtoString(TB_Ip2.IpAddr)
            ' On a successful save, setting DialogResult closes the dialog with OK. If saving
            ' throws, only the error message is shown and the form stays open.
            Try
                My.Settings.Save()
                DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As Exception
                MsgBox("Error al grabar la configuración de la instrumentación", _
                     MsgBoxStyle.Critical, AppService.Name)
            End Try

        End If
    End Sub

    Private Sub ChB_Vsp1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChB_Vsp1.CheckedChanged
        ' Disabling the group box greys out that slot's fields without clearing their values.
        GB_Vsp1.Enabled = ChB_Vsp1.Checked
    End Sub

    Private Sub ChB_Vsp2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChB_Vsp2.CheckedChanged
        GB_Vsp2.Enabled = ChB_Vsp2.Checked
    End Sub
#End Region

#Region "Subs y Functions"
    ''' <summary>
    ''' Both names lose trailing spaces before any check, even for disabled slots, so "Eje 1  " is
    ''' kept as "Eje 1" and a name made only of spaces becomes empty and fails. Each enabled slot is
    ''' checked in the order model, name, IP. The first failure shows a message, focuses the
    ''' offending control and returns False.
    ''' </summary>
    Private Function CfgCheck() As Boolean
        TB_Nombre1.Text = TB_Nombre1.Text.TrimEnd(" "c)
        TB_Nombre2.Text = TB_Nombre2.Text.TrimEnd(" "c)

        If ChB_Vsp1.Checked Then
            If CB_Equipo1.SelectedIndex < 0 Then
                MsgBox("Falta seleccionar el equipo para el Melrerix 1.", MsgBoxStyle.Exclamation, AppService.Name)
                CB_Equipo1.Focus()
                Return False
            ElseIf TB_Nombre1.Text Is Nothing OrElse TB_Nombre1.Text.Length = 0 Then
                MsgBox("Falta proporcionar el nombre para el Melrerix 1.", MsgBoxStyle.Exclamation, AppService.Name)
                TB_Nombre1.Focus()
                Return False
            ElseIf Not TB_Ip1.ValidIp() Then
                MsgBox("Falta proporcionar la IP para el Melrerix 1.", MsgBoxStyle.Exclamation, AppService.Name)
                TB_Ip1.Focus()
                Return False
            End If
        End If

        If ChB_Vsp2.Checked Then
            If CB_Equipo2.SelectedIndex < 0 Then
                MsgBox("Falta seleccionar el equipo para el Melrerix 2.", MsgBoxStyle.Exclamation, AppService.Name)
                CB_Equipo2.Focus()
                Return False
            ElseIf TB_Nombre2.Text Is Nothing OrElse TB_Nombre2.Text.Length = 0 Then
                MsgBox("Falta proporcionar el nombre para el Melrerix 2.", MsgBoxStyle.Exclamation, AppService.Name)
                TB_Nombre2.Focus()
                Return False
            ElseIf Not TB_Ip2.ValidIp() Then
                MsgBox("Falta proporcionar la IP para el Melrerix 2.", MsgBoxStyle.Exclamation, AppService.Name)
                TB_Ip2.Focus()
                Return False
            End If
        End If

        ' Duplicate IPs are rejected only when both slots are enabled; if either slot is off, they
        ' may share an address.
        If ChB_Vsp1.Checked AndAlso ChB_Vsp2.Checked AndAlso _
            TB_Ip1.IpAddr = TB_Ip2.IpAddr Then
            MsgBox("La IP de ambos Melrerixs deben ser distintas.", MsgBoxStyle.Exclamation, AppService.Name)
            TB_Ip2.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Each control is compared with its stored value, converted the same way Load converts it, and
    ''' the first difference returns True. A stored model that VspToIndex does not recognise (-1)
    ''' with no combo selection therefore counts as unchanged.
    ''' </summary>
    Private Function CfgChange() As Boolean
        If ChB_Vsp1.Checked <> My.Settings.Vsp1Enable Then
            Return True
        ElseIf CB_Equipo1.SelectedIndex <> VspToIndex(My.Settings.Vsp1Equipo) Then
            Return True
        ElseIf TB_Nombre1.Text <> My.Settings.Vsp1Nombre Then
            Return True
        ElseIf TB_Ip1.IpAddr <> IPService.IPtoInt(My.Settings.Vsp1Ip) Then
            Return True
        ElseIf ChB_Vsp2.Checked <> My.Settings.Vsp2Enable Then
            Return True
        ElseIf CB_Equipo2.SelectedIndex <> VspToIndex(My.Settings.Vsp2Equipo) Then
            Return True
        ElseIf TB_Nombre2.Text <> My.Settings.Vsp2Nombre Then
            Return True
        ElseIf TB_Ip2.IpAddr <> IPService.IPtoInt(My.Settings.Vsp2Ip) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The returned positions must match the order of the combo box items; for example, "VSP400"
    ''' gives 1 and selects the second item. Matching is exact and case-sensitive.
    ''' </summary>
    Private Function VspToIndex(ByVal Value As String) As Integer
        Select Case Value
            Case "VSP200"
                Return 0
            Case "VSP400"
                Return 1
            Case "VSP800"
                Return 2
            Case Else
                Return -1
        End Select

    End Function

    ''' <summary>
    ''' This is the inverse of VspToIndex. Index -1 (no selection) gives an empty string, which
    ''' VspToIndex maps back to -1.
    ''' </summary>
    Private Function VspFromIndex(ByVal Value As Integer) As String
        Select Case Value
            Case 0
                Return "VSP200"
            Case 1
                Return "VSP400"
            Case 2
                Return "VSP800"
            Case Else
                Return ""
        End Select
    End Function
#End Region

End Class
