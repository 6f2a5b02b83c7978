Imports System.IO
Imports Xunit

Public Class ProgramTests

    <Fact>
    Public Sub StartsWithItsMenusToolbarAndAboutBox()
        Dim Seen As New List(Of String)
        ' FormMain.Main runs its own message loop and returns only after its window closes, so a
        ' timer on this thread drives the test from inside that loop.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               Dim Main = Application.OpenForms.OfType(Of FormMain).FirstOrDefault()
                               ' Waits, tick by tick, until the main form exists and is shown.
                               If Main Is Nothing OrElse Not Main.Visible Then Return
                               ' Stopped first so the handler runs only once, even while the about
                               ' box below is open.
                               T.Stop()
                               ' Collects the top-level menu texts with the & accelerator markers
                               ' removed.
                               Seen.AddRange(CType(Member(Main, "MainMenu"), MenuStrip).Items.Cast(Of ToolStripItem).Select(Function(i) i.Text.Replace("&", "")))
                               ' The about box is closed with OK, and its title, FormAcercaDe,
                               ' joins the list.
                               Seen.AddRange(Answering(Sub() CType(Member(Main, "MI_Ayd_AcercaDe"), ToolStripItem).PerformClick(), Function(f) DialogResult.OK))
                               ' Closing the main form lets Main return.
                               Main.Close()
                           End Sub
        T.Start()
        ' Main must exit with code 0.
        Assert.Equal(0, FormMain.Main(New String() {}))
        T.Dispose()
        Assert.Equal({"Rutas", "Instrumentos", "Ayuda", "FormAcercaDe"}, Seen)
    End Sub

    <Fact>
    Public Sub InstallLeavesTheFirewallRule()
        ' A fresh folder under the temp directory, made unique by a GUID.
        Dim Profile = Path.Combine(Path.GetTempPath(), "rol-" & Guid.NewGuid().ToString("N"))
        ' XDG_CONFIG_HOME points at that folder for the duration of the test.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Profile)
        Try
            Assert.Equal(0, FormMain.Main({"/Install"}))
            ' Exactly one rule must exist after both /Install and /AdmInstall have run, so the
            ' pair adds no duplicate.
            Assert.Equal(0, FormMain.Main({"/AdmInstall"}))
            Dim Rules = New WindowsFirewall.FwPolicy2().Rules.Cast(Of WindowsFirewall.FwRule).ToList()
            Dim Rule = Assert.Single(Rules)
            Assert.Equal("Route.OnLine", Rule.Name)
            ' The rule must name this test process's executable.
            Assert.Equal(Application.ExecutablePath, Rule.ApplicationName)
            Assert.True(Rule.Enabled)
        Finally
            ' Cleared and deleted in Finally, so later tests see nothing of the profile.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Nothing)
            If Directory.Exists(Profile) Then Directory.Delete(Profile, True)
        End Try
    End Sub

    <Fact>
    Public Sub InstrumentSetUpChecksItsFieldsAndSavesTheSettings()
        Dim Settings = Global.Dalnolix.Route.OnLine.App.My.MySettings.Default
        ' Another test may have left a loopback analyser here, which the IP box refuses on load.
        Settings.Reset()
        Dim Messages = Answering(
            Sub()
                Using Cfg As New FormVspConfig
                    Cfg.ShowDialog()
                End Using
            End Sub,
            Function(f)
                If Not TypeOf f Is FormVspConfig Then Return DialogResult.OK
                Dim Aceptar = Find(Of Button)(f, "B_Aceptar")
                Find(Of CheckBox)(f, "ChB_Vsp1").Checked = True
                Find(Of CheckBox)(f, "ChB_Vsp2").Checked = True
                ' Having no equipment selected is the first thing accept refuses.
                Find(Of ComboBox)(f, "CB_Equipo1").SelectedIndex = -1
                Aceptar.PerformClick()
                Find(Of ComboBox)(f, "CB_Equipo1").SelectedIndex = 1
                ' A name of only spaces counts as missing.
                Find(Of TextBox)(f, "TB_Nombre1").Text = "   "
                Aceptar.PerformClick()
                Find(Of TextBox)(f, "TB_Nombre1").Text = "Sala de bombas"
                ' An IP of 0 counts as missing.
                Find(Of IPBox)(f, "TB_Ip1").IpAddr = 0
                Aceptar.PerformClick()
                Find(Of IPBox)(f, "TB_Ip1").IpAddr = IPService.IPtoInt("10.231.0.2")
                Find(Of ComboBox)(f, "CB_Equipo2").SelectedIndex = 2
                Find(Of TextBox)(f, "TB_Nombre2").Text = "Compresores"
                ' With the second analyser enabled on the same IP as the first, accept gives the
                ' last refusal.
                Find(Of IPBox)(f, "TB_Ip2").IpAddr = IPService.IPtoInt("10.231.0.2")
                Aceptar.PerformClick()
                ' Once the second analyser is disabled, the duplicate IP no longer matters and
                ' accept succeeds.
                Find(Of CheckBox)(f, "ChB_Vsp2").Checked = False
                Aceptar.PerformClick()
                Return f.DialogResult
            End Function)
        ' The dialog's own title comes first, then one message box per refused accept, in order.
        Assert.Equal({"Instrumentos",
                      "Falta seleccionar el equipo para el Melrerix 1.",
                      "Falta proporcionar el nombre para el Melrerix 1.",
                      "Falta proporcionar la IP para el Melrerix 1.",
                      "La IP de ambos Melrerixs deben ser distintas."}, Messages)
        ' Reload reads the stored values back, so the assertions check what was saved and not just
        ' the in-memory object.
        Settings.Reload()
        Assert.True(Settings.Vsp1Enable)
        ' Index 1 of CB_Equipo1 is VSP400.
        Assert.Equal({"VSP400", "Sala de bombas", "10.231.0.2"}, {Settings.Vsp1Equipo, Settings.Vsp1Nombre, Settings.Vsp1Ip})
        Assert.False(Settings.Vsp2Enable)
        Assert.Equal("VSP800", Settings.Vsp2Equipo)
    End Sub

End Class
