// Stand-in for the Melrerix analyser, a device: it answers the wire protocol that VspService
// speaks (TCP port 4500; read or write a count of bytes at an address) with a simulated analyser
// of 2, 4 or 8 channels at 24000 Hz. Each channel carries a sine given on the command line; the
// live variables are computed from it and a capture is synthesised from it at the requested rate,
// variable and count, taking real time to measure and to send. It shares no code with VspService.
//
//   mono VspDevice.exe <listen address> <2|4|8> [channel ...]
//   channel: AMP:FREQ (accelerometer, peak g and Hz), vel:AMP:FREQ (a velocity sensor), off
//   (disabled). Channels not given carry 1 g at 100 Hz.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

public class VspDevice
{
    public const int Port = 4500;
    const float Fs = 24000f;
    const double G = 9806.65; // mm/s² in one g
    const int FullScale = 0x7FFFFF;
    // Full-scale range of each variable: acceleration (g), velocity (mm/s), displacement (µm),
    // envelope (g).
    static readonly double[] Range = { 50, 1000, 10000, 50 };
    // Samples sent per millisecond, the analyser's link speed.
    const double SamplesPerMs = 400000.0 / 2650.0;

    public class Channel
    {
        public int Sensor = 1; // 0 disabled, 1 accelerometer, 2 velocity sensor
        public double Amp = 1, Freq = 100;
    }

    readonly Channel[] channels;
    readonly TcpListener listener;
    readonly List<TcpClient> clients = new List<TcpClient>();

    public VspDevice(IPAddress address, int model, params string[] specs)
    {
        if (model != 2 && model != 4 && model != 8)
            throw new ArgumentException("model must be 2, 4 or 8");
        channels = new Channel[model];
        for (int i = 0; i < model; i++)
        {
            channels[i] = new Channel();
            if (i >= specs.Length)
                continue;
            string[] p = specs[i].Split(':');
            if (p[0] == "off")
                channels[i].Sensor = 0;
            else
            {
                int k = 0;
                if (p[0] == "vel") { channels[i].Sensor = 2; k = 1; }
                channels[i].Amp = double.Parse(p[k], System.Globalization.CultureInfo.InvariantCulture);
                channels[i].Freq = double.Parse(p[k + 1], System.Globalization.CultureInfo.InvariantCulture);
            }
        }
        listener = new TcpListener(address, Port);
    }

    public static void Main(string[] args)
    {
        if (args.Length < 2)
        {
            Console.Error.WriteLine("usage: VspDevice <listen address> <2|4|8> [AMP:FREQ | vel:AMP:FREQ | off ...]");
            Environment.Exit(2);
        }
        var specs = new string[args.Length - 2];
        Array.Copy(args, 2, specs, 0, specs.Length);
        var dev = new VspDevice(IPAddress.Parse(args[0]), int.Parse(args[1]), specs);
        dev.Start();
        Console.WriteLine("VSP{0}00 listening on {1}:{2}", args[1], args[0], Port);
        Thread.Sleep(Timeout.Infinite);
    }

    public void Start()
    {
        listener.Start();
        new Thread(() =>
        {
            try
            {
                while (true)
                {
                    TcpClient c = listener.AcceptTcpClient();
                    lock (clients) clients.Add(c);
                    new Thread(() => Serve(c)) { IsBackground = true }.Start();
                }
            }
            catch (Exception) { }
        }) { IsBackground = true }.Start();
    }

    /// <summary>Stops listening and drops every connection, as a device switched off.</summary>
    public void Stop()
    {
        listener.Stop();
        lock (clients)
        {
            foreach (var c in clients) c.Close();
            clients.Clear();
        }
    }

    // Signal of one channel for one variable at time t (s).
    double Value(Channel c, int variable, double t)
    {
        double w = 2 * Math.PI * c.Freq;
        switch (variable)
        {
            case 0: return c.Amp * Math.Sin(w * t);
            case 1: return -c.Amp * G / w * Math.Cos(w * t);
            case 2: return -c.Amp * G * 1000 / (w * w) * Math.Sin(w * t);
            default: return c.Amp;
        }
    }

    // Live value: RMS of acceleration and velocity, peak-to-peak displacement, peak envelope.
    double Live(Channel c, int variable)
    {
        double w = 2 * Math.PI * c.Freq;
        switch (variable)
        {
            case 0: return c.Amp / Math.Sqrt(2);
            case 1: return c.Amp * G / w / Math.Sqrt(2);
            case 2: return 2 * c.Amp * G * 1000 / (w * w);
            default: return c.Amp;
        }
    }

    class Capture
    {
        public int Canal, Variable, Count;
        public float Fs;
        public byte[] Data;
        public bool Overflow;
    }

    class Session
    {
        public List<Capture> Captures = new List<Capture>();
        public DateTime Start;
    }

    void Serve(TcpClient client)
    {
        var s = new Session();
        try
        {
            using (var st = client.GetStream())
            {
                var r = new BinaryReader(st);
                while (true)
                {
                    byte op = r.ReadByte();
                    uint addr = r.ReadUInt32();
                    int count = r.ReadUInt16();
                    if (op == 2)
                    {
                        byte[] data = r.ReadBytes(count);
                        st.WriteByte(Write(s, addr, data) ? (byte)0 : (byte)1);
                    }
                    else
                    {
                        byte[] data = Read(s, addr, count);
                        if (data == null)
                            st.WriteByte(1);
                        else
                        {
                            st.WriteByte(0);
                            st.Write(data, 0, count);
                        }
                    }
                }
            }
        }
        catch (Exception) { }
        finally
        {
            client.Close();
            lock (clients) clients.Remove(client);
        }
    }

    bool Write(Session s, uint addr, byte[] data)
    {
        var r = new BinaryReader(new MemoryStream(data));
        if (addr == 0x1000)
        {
            var caps = new List<Capture>();
            int n = r.ReadInt32();
            for (int i = 0; i < n; i++)
            {
                var c = new Capture { Canal = r.ReadInt32(), Variable = r.ReadInt32(), Fs = r.ReadSingle(), Count = r.ReadInt32() };
                if (c.Canal < 0 || c.Canal >= channels.Length || c.Variable < 0 || c.Variable > 3 || c.Count <= 0 || c.Fs <= 0)
                    return false;
                Synthesise(c);
                caps.Add(c);
            }
            s.Captures = caps;
            s.Start = DateTime.UtcNow;
            return true;
        }
        if (addr == 0x1100)
        {
            s.Captures = new List<Capture>();
            return true;
        }
        return false;
    }

    void Synthesise(Capture c)
    {
        double k = Range[c.Variable] / FullScale;
        c.Data = new byte[c.Count * 3];
        for (int i = 0; i < c.Count; i++)
        {
            double v = Value(channels[c.Canal], c.Variable, i / (double)c.Fs) / k;
            if (Math.Abs(v) > FullScale)
            {
                c.Overflow = true;
                v = Math.Sign(v) * FullScale;
            }
            int raw = (int)Math.Round(v);
            c.Data[i * 3] = (byte)(raw >> 16);
            c.Data[i * 3 + 1] = (byte)(raw >> 8);
            c.Data[i * 3 + 2] = (byte)raw;
        }
    }

    int Measured(Session s, Capture c)
    {
        return (int)Math.Min(c.Count, (DateTime.UtcNow - s.Start).TotalSeconds * c.Fs);
    }

    byte[] Read(Session s, uint addr, int count)
    {
        var ms = new MemoryStream();
        var w = new BinaryWriter(ms);
        if (addr == 0x0000)
            w.Write((uint)channels.Length);
        else if (addr == 0x0100)
        {
            w.Write(Fs);
            for (int ch = 0; ch < 8; ch++)
                for (int v = 0; v < 4; v++)
                    w.Write((float)(Range[v] / FullScale));
        }
        else if (addr == 0x0200)
        {
            var b = new byte[496];
            var bw = new BinaryWriter(new MemoryStream(b));
            b[0] = 1;
            bw.Seek(4, SeekOrigin.Begin); bw.Write(24.0f);
            for (int ch = 0; ch < channels.Length; ch++)
            {
                Channel c = channels[ch];
                bw.Seek(16 + ch * 4, SeekOrigin.Begin); bw.Write(c.Sensor);
                b[48 + ch] = (byte)(c.Sensor != 0 ? 1 : 0);
                b[56 + ch] = 1;
                bw.Seek(64 + ch * 4, SeekOrigin.Begin); bw.Write(c.Sensor != 0 ? 12.0f : 0.0f);
                if (c.Sensor == 0)
                    continue;
                for (int v = 0; v < 4; v++)
                {
                    b[96 + ch * 10 + v] = 1;
                    bw.Seek(176 + (ch * 10 + v) * 4, SeekOrigin.Begin); bw.Write((float)Live(c, v));
                }
            }
            w.Write(b);
        }
        else if (addr == 0x1200)
        {
            int state = 0;
            if (s.Captures.Count > 0)
            {
                state = 2;
                foreach (var c in s.Captures)
                    if (Measured(s, c) < c.Count) state = 1;
                if (state == 2 && s.Captures.Exists(c => c.Overflow)) state = 3;
            }
            w.Write(state);
            for (int i = 0; i < 8; i++)
                w.Write(i < s.Captures.Count ? Measured(s, s.Captures[i]) : 0);
        }
        else if (addr >= 0x100000)
        {
            int i = (int)(addr / 0x100000) - 1;
            int off = (int)(addr % 0x100000);
            if (i >= s.Captures.Count || off + count > s.Captures[i].Data.Length)
                return null;
            Thread.Sleep((int)(count / 3 / SamplesPerMs));
            w.Write(s.Captures[i].Data, off, count);
        }
        else
            return null;
        if (ms.Length < count)
            return null;
        var res = new byte[count];
        Array.Copy(ms.GetBuffer(), res, count);
        return res;
    }
}
