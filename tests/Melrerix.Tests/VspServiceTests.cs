/*
 * Runs VspService against the simulated analyser in VspDevice, with each test on its own loopback
 * address. Start connects a service and waits for its first variables update, and Run starts a
 * capture and waits for OnPFdoFinished. Decode turns a 24-bit sample back into units. The tests
 * assert live variables, how a capture decodes, the result each capture gets, cancelling a capture
 * and losing the connection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading;
using Dalnolix.Melrerix.Entities;
using Dalnolix.Melrerix.Service;
using Xunit;

public class VspServiceTests
{
    // Each test has its own loopback address, so no test waits for another's port.
    private static (VspDevice, VspService) Start(string ip, params string[] channels)
    {
        Assert.True(VspService.Init());
        var dev = new VspDevice(IPAddress.Parse(ip), 4, channels);
        dev.Start();
        var vsp = new VspService();
        var connected = new ManualResetEventSlim();
        vsp.OnVariablesUpdated += () => connected.Set();
        vsp.Connect(BitConverter.ToUInt32(IPAddress.Parse(ip).GetAddressBytes(), 0));
        // The first OnVariablesUpdated is taken as proof that the connection is up and the
        // variables were read; the wait gives up after 10 s.
        Assert.True(connected.Wait(10000), "no variables from the analyser");
        return (dev, vsp);
    }

    private static bool Run(VspService vsp, List<FdoConfig> cfg, Action started = null)
    {
        bool? cancel = null;
        var done = new ManualResetEventSlim();
        // The flag that OnPFdoFinished passes is what Run returns, so true means the capture was
        // cancelled. The wait below asserts first, so cancel.Value is never read while it is still
        // null.
        VspService.PFdoFinishedHandler h = c => { cancel = c; done.Set(); };
        vsp.OnPFdoFinished += h;
        vsp.PFdoCfg = cfg;
        Assert.True(vsp.PFdoStart());
        // started runs after PFdoStart has returned, while the capture is still going, so a test
        // can act in the middle of a capture.
        started?.Invoke();
        Assert.True(done.Wait(30000), "the capture did not finish");
        vsp.OnPFdoFinished -= h;
        return cancel.Value;
    }

    private static double Decode(FdoConfig.Word24 w, float k)
    {
        // The three bytes go into the top 24 bits of an int, and the arithmetic shift right by 8
        // sign-extends them. For example, FF FF FF gives 0xFFFFFF00 >> 8 = -1, and 7F FF FF gives
        // 8388607.
        int raw = (w.h << 24 | w.m << 16 | w.l << 8) >> 8;
        return raw * k;
    }

    [Fact]
    public void ConnectsAndReadsTheLiveVariables()
    {
        var statuses = new List<VspService.CxStatus>();
        // Channel 0 is an accelerometer with 2 g peak at 100 Hz; the other three channels carry
        // the device's default of 1 g at 100 Hz.
        var (dev, vsp) = Start("127.0.0.11", "2:100");
        using (vsp)
        {
            Assert.Equal(VspService.CxStatus.Conectado, vsp.ConnectionStatus);
            Assert.Equal(400u, vsp.Modelo);
            Assert.Equal(24000f, vsp.GetFrecuenciaDeMuestreo());
            Assert.Equal(VspService.TipoDeSensor.Acelerometro, vsp.GetChnTipoDeSensor(0));
            Assert.True(vsp.GetChnReady(0));
            float v = 0;
            Assert.True(vsp.GetVariable(ref v, 0, VspService.TipoDeVariable.Acl));
            // The RMS of a 2 g peak sine is 2/√2 ≈ 1.414 g.
            Assert.Equal(2 / Math.Sqrt(2), v, 3);
            Assert.True(vsp.GetVariable(ref v, 0, VspService.TipoDeVariable.Vel));
            // The RMS velocity is A·G/ω/√2 with ω = 2π·100 ≈ 628.3, so 19613.3/628.3/1.414 ≈ 22.07
            // mm/s.
            Assert.Equal(2 * 9806.65 / (2 * Math.PI * 100) / Math.Sqrt(2), v, 2);
            Assert.False(vsp.GetVariable(ref v, 0, VspService.TipoDeVariable.VarRms));
        }
        dev.Stop();
    }

    [Fact]
    public void CaptureDecodedWithKConvIsTheSine()
    {
        var (dev, vsp) = Start("127.0.0.12", "2:100");
        using (vsp)
        {
            var states = new HashSet<FdoConfig.EstadoDeMedicion>();
            // 6000 samples at 6000 Hz cover 1 s, which is exactly 100 periods of 100 Hz, so the
            // RMS below is exact.
            var cfg = new FdoConfig { Canal = 1, Variable = FdoConfig.TipoDeVariable.Aceleracion, FrecuenciaDeMuestreo = 6000f, CantidadDeMuestras = 6000 };
            vsp.OnPFdoStatusUpdated += () => states.Add(cfg.Estado);
            Assert.False(Run(vsp, new List<FdoConfig> { cfg }));
            Assert.Equal(FdoConfig.ResultadoDeMedicion.Ok, cfg.Resultado);
            Assert.Equal(FdoConfig.EstadoDeMedicion.Terminado, cfg.Estado);
            Assert.Contains(FdoConfig.EstadoDeMedicion.Midiendo, states);
            Assert.Contains(FdoConfig.EstadoDeMedicion.Transmitiendo, states);
            Assert.Equal(6000, cfg.CantidadDeMuestrasTransmitidas);
            Assert.True(cfg.FechaDeMedicion > DateTime.Now.AddMinutes(-1));
            var x = cfg.Muestras.Select(w => Decode(w, cfg.KConv)).ToArray();
            Assert.Equal(2 / Math.Sqrt(2), Math.Sqrt(x.Average(s => s * s)), 3);
            Assert.Equal(2.0, x.Max(), 2);
        }
        dev.Stop();
    }

    [Fact]
    public void EachCaptureTheAnalyserCannotTakeGetsItsResult()
    {
        // Channel 1 is 10 g at 5 Hz, channel 2 is off, channel 3 is a velocity sensor at 1 and 50
        // Hz, and channel 4 has the default 1 g at 100 Hz.
        var (dev, vsp) = Start("127.0.0.13", "10:5", "off", "vel:1:50");
        using (vsp)
        {
            Func<int, FdoConfig.TipoDeVariable, float, int, FdoConfig> cap = (c, v, fs, n) =>
                new FdoConfig { Canal = c, Variable = v, FrecuenciaDeMuestreo = fs, CantidadDeMuestras = n };
            var cfg = new List<FdoConfig>
            {
                cap(1, FdoConfig.TipoDeVariable.Aceleracion, 24000f, 2400),
                cap(5, FdoConfig.TipoDeVariable.Aceleracion, 24000f, 1024),
                cap(2, FdoConfig.TipoDeVariable.Aceleracion, 24000f, 1024),
                cap(3, FdoConfig.TipoDeVariable.Aceleracion, 24000f, 1024),
                cap(4, FdoConfig.TipoDeVariable.Otra, 24000f, 1024),
                cap(4, FdoConfig.TipoDeVariable.Velocidad, 5000f, 1024),
                cap(4, FdoConfig.TipoDeVariable.Desplazamiento, 24000f, 40000),
                cap(1, FdoConfig.TipoDeVariable.Envolvente, 24000f, 1024),
                cap(4, FdoConfig.TipoDeVariable.Aceleracion, 24000f, 1024),
                cap(4, FdoConfig.TipoDeVariable.Velocidad, 24000f, 1024),
                cap(4, FdoConfig.TipoDeVariable.Envolvente, 24000f, 1024),
            };
            Assert.False(Run(vsp, cfg));
            var ok = FdoConfig.ResultadoDeMedicion.Ok;
            // The results are asserted in the order of cfg, one for each entry above.
            Assert.Equal(new[]
            {
                ok,
                FdoConfig.ResultadoDeMedicion.CfgChnError,
                FdoConfig.ResultadoDeMedicion.VspChnDisable,
                FdoConfig.ResultadoDeMedicion.VspSnsError,
                FdoConfig.ResultadoDeMedicion.CfgVarError,
                FdoConfig.ResultadoDeMedicion.CfgFsError,
                FdoConfig.ResultadoDeMedicion.CfgMemError,
                ok, ok, ok,
                FdoConfig.ResultadoDeMedicion.CfgChnNotAvailable,
            }, cfg.Select(c => c.Resultado).ToArray());
            Assert.All(cfg, c => Assert.Equal(FdoConfig.EstadoDeMedicion.Terminado, c.Estado));
            Assert.Null(cfg[1].Muestras);

            // A signal past the range overflows.
            var big = cap(1, FdoConfig.TipoDeVariable.Desplazamiento, 24000f, 2400);
            Assert.False(Run(vsp, new List<FdoConfig> { big }));
            Assert.Equal(FdoConfig.ResultadoDeMedicion.OverFlow, big.Resultado);
        }
        dev.Stop();
    }

    [Fact]
    public void PFdoStopCancelsAndABusyAnalyserRefuses()
    {
        var (dev, vsp) = Start("127.0.0.14", "2:100");
        using (vsp)
        {
            // 4096 samples at 93.75 Hz take about 43.7 s, longer than the 30 s Run waits, so only
            // PFdoStop can end this capture in time.
            var cfg = new FdoConfig { Canal = 1, Variable = FdoConfig.TipoDeVariable.Aceleracion, FrecuenciaDeMuestreo = 93.75f, CantidadDeMuestras = 4096 };
            var second = new FdoConfig { Canal = 2, Variable = FdoConfig.TipoDeVariable.Aceleracion, FrecuenciaDeMuestreo = 24000f, CantidadDeMuestras = 100 };
            Assert.True(Run(vsp, new List<FdoConfig> { cfg }, () =>
            {
                Thread.Sleep(300);
                vsp.PFdoCfg = new List<FdoConfig> { second };
                // A second start while the first capture runs is refused, and the refused list's
                // entry gets PFdoStartError.
                Assert.False(vsp.PFdoStart());
                vsp.PFdoCfg = new List<FdoConfig> { cfg };
                vsp.PFdoStop();
            }));
            Assert.Equal(FdoConfig.ResultadoDeMedicion.MeasureCancel, cfg.Resultado);
            Assert.Equal(FdoConfig.ResultadoDeMedicion.PFdoStartError, second.Resultado);
            // A cancelled capture keeps no samples.
            Assert.Null(cfg.Muestras);
        }
        dev.Stop();
    }

    [Fact]
    public void StoppingTheAnalyserDisconnects()
    {
        var (dev, vsp) = Start("127.0.0.15", "2:100");
        using (vsp)
        {
            var lost = new ManualResetEventSlim();
            var told = new ManualResetEventSlim();
            vsp.OnConnectionStatusChange += s => { if (s == VspService.CxStatus.Desconectado) lost.Set(); };
            // The readers of the variables hear of the loss too, and see it in ConnectionStatus.
            vsp.OnVariablesUpdated += () => { if (vsp.ConnectionStatus == VspService.CxStatus.Desconectado) told.Set(); };
            // Stopping the device closes its connections, as when an analyser is switched off.
            dev.Stop();
            Assert.True(lost.Wait(10000));
            Assert.True(told.Wait(10000));
            Assert.NotEqual(VspService.CxStatus.Conectado, vsp.ConnectionStatus);

            // A capture without a connection says so.
            var cfg = new FdoConfig { Canal = 1, Variable = FdoConfig.TipoDeVariable.Aceleracion, FrecuenciaDeMuestreo = 24000f, CantidadDeMuestras = 100 };
            // Run returns false, so the capture is not reported as cancelled; its result says the
            // analyser is disconnected.
            Assert.False(Run(vsp, new List<FdoConfig> { cfg }));
            Assert.Equal(FdoConfig.ResultadoDeMedicion.VspDesconectado, cfg.Resultado);
        }
    }
}
