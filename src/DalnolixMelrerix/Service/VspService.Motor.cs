/*
 * Connects to the analyser over TCP, keeps a live copy of its registers and runs sample captures.
 * Connect starts two threads. The motor thread loops on VspMotor: once per connection it reads the
 * channel count and the conversion register, then on each turn it reads the variables image. The
 * capture thread sleeps until PFdoStart releases it, then VspFdo checks each FdoConfig, writes the
 * capture setup, polls the status on a 100 ms timer within an overall time-out, and reads the
 * samples in chunks. Both threads share the socket in m_VspSocket, guarded by m_SckLock, and every
 * request goes through m_RwpLock, so requests from the two threads never mix on the wire. Init
 * must run before Connect.
 */
using System;

namespace Dalnolix.Melrerix.Service
{
    /// <summary>
    /// Construction, connection, the motor and capture threads and the wire protocol.
    ///
    /// Wire protocol: TCP to the analyser's IP on VSP_PORT. A request is one byte (RWP_READ or
    /// RWP_WRITE), the UInt32 address and the UInt16 byte count, little endian, and for a write the
    /// bytes themselves. The answer is one status byte (0 = done), followed for a read by the bytes.
    /// Addresses: ADDR_CHN_COUNT (UInt32 channel count), ADDR_FDO_K (StrVspFdoK), ADDR_VARIABLES
    /// (StrVspVariables), ADDR_FDO_CFG (write: Int32 count, then channel index from 0, Variable,
    /// Fs (float) and Cantidad for each capture; starts it), ADDR_FDO_CMD (write Int32 0: abort),
    /// ADDR_FDO_STATUS (read: Int32 state, 0 idle, 1 measuring, 2 done, 3 overflow; then Int32 samples measured for
    /// each capture) and ADDR_FDO_DATA + i * ADDR_FDO_DATA (capture i's samples, three bytes each
    /// from high to low).
    /// </summary>
    public partial class VspService
    {
        public const int VSP_PORT = 4500;

        private const byte RWP_READ = 1;
        private const byte RWP_WRITE = 2;
        private const uint ADDR_CHN_COUNT = 0x0000;
        private const uint ADDR_FDO_K = 0x0100;
        private const uint ADDR_VARIABLES = 0x0200;
        private const uint ADDR_FDO_CFG = 0x1000;
        private const uint ADDR_FDO_CMD = 0x1100;
        private const uint ADDR_FDO_STATUS = 0x1200;
        private const uint ADDR_FDO_DATA = 0x100000;

        /// <summary>
        /// These match the state word at ADDR_FDO_STATUS; any state other than done or overflow
        /// keeps VspFdo polling.
        /// </summary>
        private const int FDO_IDLE = 0, FDO_MEASURING = 1, FDO_DONE = 2, FDO_OVERFLOW = 3;
        private const int FDO_MAX_CAPTURES = 4;
        /// <summary>
        /// This is the total for all captures of one run: after a 30000-sample capture, a 20000 one
        /// is refused but a later 10000 one still fits.
        /// </summary>
        private const int FDO_MAX_SAMPLES = 40 * 1024;
        /// <summary>
        /// 8192 samples are 24576 bytes, which fits the UInt16 byte count of one request.
        /// </summary>
        private const int FDO_CHUNK_SAMPLES = 8192;
        private const int FDO_STATUS_PERIOD = 100;
        /// <summary>
        /// Given to SO_RCVTIMEO in milliseconds, so a silent analyser makes recv fail instead of
        /// blocking the thread forever.
        /// </summary>
        private const int RECV_TIMEOUT = 3000;

        unsafe public VspService()
        {
            // Auto-reset and unsignalled: each new thread signals it once, and that wait in
            // Connect consumes it.
            m_ThreadReadyEvent = Win32.CreateEventW(null, 0, 0, null);
            // Manual-reset, so once Disconnect sets it, every wait on it in both threads keeps
            // seeing it.
            m_ThreadEndEvent = Win32.CreateEventW(null, 1, 0, null);
            // Auto-reset, so one PFdoStart releases exactly one run.
            m_FdoInitEvent = Win32.CreateEventW(null, 0, 0, null);
            // Starts unsignalled, so PFdoStart fails until the capture thread has started.
            m_FdoReadyEvent = Win32.CreateEventW(null, 1, 0, null);
            m_FdoStopEvent = Win32.CreateEventW(null, 1, 0, null);
            // The overall time-out timer is manual-reset, so after it expires it stays signalled
            // for the non-waiting test between sample chunks.
            m_ReadTimer = Win32.CreateWaitableTimerW(null, 1, null);
            m_FdoStatusTimer = Win32.CreateWaitableTimerW(null, 0, null);

            // m_VspLock serialises Connect and Disconnect, m_SckLock guards m_VspSocket, and
            // m_RwpLock keeps each request and its answer together.
            m_VspLock = NewCriticalSection();
            m_SckLock = NewCriticalSection();
            m_RwpLock = NewCriticalSection();

            // Zeroed, so before the first successful read the getters return 0, false flags and
            // sensor type None.
            m_VspK = (StrVspFdoK*)Win32.@new((ulong)sizeof(StrVspFdoK));
            *m_VspK = default(StrVspFdoK);
            m_VspVars = (StrVspVariables*)Win32.@new((ulong)sizeof(StrVspVariables));
            *m_VspVars = default(StrVspVariables);

            // UInt32.MaxValue is the "no socket" mark that CloseSocket, Disconnect and the request
            // methods test.
            m_VspSocket = UInt32.MaxValue;
            m_ConnectionStatus = CxStatus.Desconectado;
            // An empty list lets PFdoStart and VspFdo iterate before PFdoCfg is ever set.
            m_PFdoCfg = new System.Collections.Generic.List<Entities.FdoConfig>();
        }

        // The service itself and each running thread; FreeResources runs when none is left.
        private int m_Users = 1;

        /// <summary>The service (on Dispose) or a thread (on its end) lets go of what they share.</summary>
        private void ReleaseUser()
        {
            // Dispose and both threads can release at the same moment, so the decrement is atomic
            // and only the caller that reaches 0 frees.
            if (System.Threading.Interlocked.Decrement(ref m_Users) == 0)
                FreeResources();
        }

        unsafe private static _RTL_CRITICAL_SECTION* NewCriticalSection()
        {
            var cs = (_RTL_CRITICAL_SECTION*)Win32.@new((ulong)sizeof(_RTL_CRITICAL_SECTION));
            Win32.InitializeCriticalSection(cs);
            return cs;
        }

        /// <summary>
        /// Starts the socket library and the lock that hands each new thread its service. Run once
        /// before any analyser connects.
        /// </summary>
        unsafe public static bool Init()
        {
            // The buffer receives the WSADATA result; 0x0202 asks for Winsock 2.2.
            byte* wsaData = stackalloc byte[512];
            if (Win32.WSAStartup(0x0202, wsaData) != 0)
                return false;
            // Created only on the first call, so a later Init never replaces a lock another thread
            // may hold.
            if (m_ThreadLock == null)
                m_ThreadLock = NewCriticalSection();
            return true;
        }

        /// <summary>
        /// Starts the motor and capture threads for the analyser at Ip (network byte order, as
        /// inet_addr gives it). The motor connects, and reconnects after a loss, until Disconnect.
        /// </summary>
        unsafe public void Connect(UInt32 Ip)
        {
            // Held for the whole call so a Disconnect from another thread cannot run between
            // stopping the old threads and starting the new ones.
            Win32.EnterCriticalSection(m_VspLock);

            if (m_VspThreadHnd != null)
            {
                // Stops the threads of an earlier Connect and waits for both to end before their
                // handles are reused.
                Disconnect();
                Win32.WaitForSingleObject(m_VspThreadHnd, Win32.INFINITE);
                Win32.WaitForSingleObject(m_FdoThreadHnd, Win32.INFINITE);
                Win32.CloseHandle(m_VspThreadHnd);
                Win32.CloseHandle(m_FdoThreadHnd);
            }

            m_IP = Ip;
            // Left set by the earlier Disconnect, this event would make the new threads end at
            // once.
            Win32.ResetEvent(m_ThreadEndEvent);

            // m_ThreadParameter is static and shared by every service, so this lock keeps another
            // service's Connect from overwriting it before the new thread has read it.
            Win32.EnterCriticalSection(m_ThreadLock);
            // The two users are counted before the threads exist, so a thread that ends at once
            // cannot bring the count to zero early.
            System.Threading.Interlocked.Add(ref m_Users, 2);
            m_ThreadParameter = this;
            m_VspThreadHnd = Win32.CreateThread(null, 0, VspThreadStart, null, 0, null);
            // Each thread reads m_ThreadParameter before it signals ready, so after this wait the
            // parameter can be reused for the next thread.
            Win32.WaitForSingleObject(m_ThreadReadyEvent, Win32.INFINITE);
            m_ThreadParameter = this;
            m_FdoThreadHnd = Win32.CreateThread(null, 0, FdoThreadStart, null, 0, null);
            Win32.WaitForSingleObject(m_ThreadReadyEvent, Win32.INFINITE);
            m_ThreadParameter = null;
            Win32.LeaveCriticalSection(m_ThreadLock);

            Win32.LeaveCriticalSection(m_VspLock);
        }

        unsafe private static uint VspThreadStart(void* lpParameter)
        {
            // Connect is still blocked on m_ThreadReadyEvent here, so the static holds this
            // thread's service.
            VspService vsp = m_ThreadParameter;
            vsp.VspThreadMotor();
            vsp.ReleaseUser();
            return 0;
        }

        unsafe private static uint FdoThreadStart(void* lpParameter)
        {
            VspService vsp = m_ThreadParameter;
            vsp.VspThreadFdo();
            vsp.ReleaseUser();
            return 0;
        }

        /// <summary>
        /// Handlers run on the calling thread, which is the motor thread for every call in this
        /// file.
        /// </summary>
        private void SetConnectionStatus(CxStatus status)
        {
            m_ConnectionStatus = status;
            if (OnConnectionStatusChange != null)
                OnConnectionStatusChange(status);
            // A lost or refused connection is news for the readers of the variables too.
            if (status == CxStatus.Desconectado && OnVariablesUpdated != null)
                OnVariablesUpdated();
        }

        /// <summary>
        /// Disconnect closes the same handle under m_SckLock, so taking it here and testing the
        /// mark makes sure the socket is closed once.
        /// </summary>
        unsafe private void CloseSocket()
        {
            Win32.EnterCriticalSection(m_SckLock);
            if (m_VspSocket != UInt32.MaxValue)
            {
                Win32.closesocket(m_VspSocket);
                m_VspSocket = UInt32.MaxValue;
            }
            Win32.LeaveCriticalSection(m_SckLock);
        }

        /// <summary>
        /// One turn of the motor: connects when not connected (channel count and conversion
        /// register read once), then reads the live variables.
        /// </summary>
        unsafe private void VspMotor()
        {
            if (m_ConnectionStatus != CxStatus.Conectado)
            {
                // Once Disconnect has asked the threads to end, no new connection is attempted.
                if (Win32.WaitForSingleObject(m_ThreadEndEvent, 0) == Win32.WAIT_OBJECT_0)
                    return;

                SetConnectionStatus(CxStatus.Conectando);

                uint sock = Win32.socket(Win32.AF_INET, Win32.SOCK_STREAM, Win32.IPPROTO_TCP);
                sockaddr_in addr = default(sockaddr_in);
                addr.sin_family = Win32.AF_INET;
                addr.sin_port = Win32.htons(VSP_PORT);
                addr.sin_addr = m_IP;
                int timeout = RECV_TIMEOUT;
                // The checks short-circuit, so on any failure only a socket that was created gets
                // closed.
                if (sock == Win32.INVALID_SOCKET ||
                    Win32.setsockopt(sock, Win32.SOL_SOCKET, Win32.SO_RCVTIMEO, (byte*)&timeout, sizeof(int)) != 0 ||
                    Win32.connect(sock, &addr, sizeof(sockaddr_in)) != 0)
                {
                    if (sock != Win32.INVALID_SOCKET)
                        Win32.closesocket(sock);
                    SetConnectionStatus(CxStatus.Desconectado);
                    return;
                }

                // Disconnect sets the end event and closes m_VspSocket under this same lock.
                // Either it sees and closes this socket, or this code sees the event and closes
                // the socket itself, so a socket opened during Disconnect is never left open.
                Win32.EnterCriticalSection(m_SckLock);
                bool ending = Win32.WaitForSingleObject(m_ThreadEndEvent, 0) == Win32.WAIT_OBJECT_0;
                if (ending)
                    Win32.closesocket(sock);
                else
                    m_VspSocket = sock;
                Win32.LeaveCriticalSection(m_SckLock);
                if (ending)
                {
                    SetConnectionStatus(CxStatus.Desconectado);
                    return;
                }

                // Both reads happen once per connection; if either fails the socket is dropped and
                // the next turn, about a second later, tries again.
                uint chnCount = 0;
                if (!RWPRead(ADDR_CHN_COUNT, sizeof(uint), &chnCount) ||
                    !RWPRead(ADDR_FDO_K, (UInt16)sizeof(StrVspFdoK), m_VspK))
                {
                    CloseSocket();
                    SetConnectionStatus(CxStatus.Desconectado);
                    return;
                }
                // The channel count changes only after both reads succeed.
                m_VspChnCount = chnCount;
                SetConnectionStatus(CxStatus.Conectado);
            }

            // A failed read drops the connection, so the next turn reconnects.
            if (RWPRead(ADDR_VARIABLES, (UInt16)sizeof(StrVspVariables), m_VspVars))
            {
                if (OnVariablesUpdated != null)
                    OnVariablesUpdated();
            }
            else
            {
                CloseSocket();
                SetConnectionStatus(CxStatus.Desconectado);
            }
        }

        /// <summary>
        /// send may take fewer bytes than asked, so the loop resends the rest; 0 or less means the
        /// socket is closed or failed.
        /// </summary>
        unsafe private bool SendAll(uint sock, byte* data, int count)
        {
            while (count > 0)
            {
                int n = Win32.send(sock, data, count, 0);
                if (n <= 0)
                    return false;
                data += n;
                count -= n;
            }
            return true;
        }

        /// <summary>
        /// recv returns 0 when the peer closes and a negative value on error, including the
        /// SO_RCVTIMEO time-out.
        /// </summary>
        unsafe private bool RecvAll(uint sock, byte* data, int count)
        {
            while (count > 0)
            {
                int n = Win32.recv(sock, data, count, 0);
                if (n <= 0)
                    return false;
                data += n;
                count -= n;
            }
            return true;
        }

        /// <summary>Reads cantidad bytes at direccion into datos. m_RwpLock is held.</summary>
        unsafe private bool RWPReadLock(UInt32 direccion, UInt16 cantidad, void* datos)
        {
            // The handle is read once; if Disconnect closes it meanwhile, the send or recv fails
            // and false comes back.
            uint sock = m_VspSocket;
            if (sock == UInt32.MaxValue)
                return false;
            // The address and count are stored in host order, which is the protocol's
            // little-endian order on little-endian hosts.
            byte* req = stackalloc byte[7];
            req[0] = RWP_READ;
            *(uint*)(req + 1) = direccion;
            *(ushort*)(req + 5) = cantidad;
            byte status;
            // The data bytes are read only after a status of 0.
            return SendAll(sock, req, 7) && RecvAll(sock, &status, 1) && status == 0 && RecvAll(sock, (byte*)datos, cantidad);
        }

        /// <summary>Writes cantidad bytes of datos at direccion. m_RwpLock is held.</summary>
        unsafe private bool RWPWriteLock(UInt32 direccion, UInt16 cantidad, void* datos)
        {
            uint sock = m_VspSocket;
            if (sock == UInt32.MaxValue)
                return false;
            byte* req = stackalloc byte[7];
            req[0] = RWP_WRITE;
            *(uint*)(req + 1) = direccion;
            *(ushort*)(req + 5) = cantidad;
            byte status;
            // The data goes out right after the header, and only then is the status byte read.
            return SendAll(sock, req, 7) && SendAll(sock, (byte*)datos, cantidad) && RecvAll(sock, &status, 1) && status == 0;
        }

        /// <summary>
        /// The capture thread: idle with m_FdoReadyEvent set, runs one capture for each
        /// PFdoStart, and ends with Disconnect.
        /// </summary>
        unsafe private void VspThreadFdo()
        {
            // WaitForMultipleObjects returns the lowest signalled index, so an end request wins
            // over a pending start.
            void** wait = stackalloc void*[2];
            wait[0] = m_ThreadEndEvent;
            wait[1] = m_FdoInitEvent;

            // Ready for PFdoStart before Connect returns.
            Win32.SetEvent(m_FdoReadyEvent);
            // Connect waits for this signal before it clears m_ThreadParameter.
            Win32.SetEvent(m_ThreadReadyEvent);
            while (Win32.WaitForMultipleObjects(2, wait, 0, Win32.INFINITE) == 1)
            {
                bool cancel = VspFdo();
                // The ready event is set again before OnPFdoFinished runs, so its handler can call
                // PFdoStart for a new run.
                Win32.SetEvent(m_FdoReadyEvent);
                if (OnPFdoFinished != null)
                    OnPFdoFinished(cancel);
            }
            // After the thread ends, PFdoStart finds the event unsignalled and fails with
            // PFdoStartError.
            Win32.ResetEvent(m_FdoReadyEvent);
        }

        private static bool FsValida(float fs)
        {
            // Accepts the nine values 24000, 12000, 6000, 3000, 1500, 750, 375, 187.5 and 93.75.
            // Halving keeps each one exact in float, so the equality test works.
            for (float f = 24000.0f; f >= 93.75f; f /= 2)
                if (fs == f)
                    return true;
            return false;
        }

        /// <summary>
        /// Checks each capture of PFdoCfg against the analyser, runs the valid ones and reads
        /// their samples. Returns true when it was cancelled.
        /// </summary>
        unsafe private bool VspFdo()
        {
            // Unsignalled for the whole run, so PFdoStart calls made meanwhile fail.
            Win32.ResetEvent(m_FdoReadyEvent);
            var cfg = m_PFdoCfg;
            var runs = new System.Collections.Generic.List<Entities.FdoConfig>();
            int samples = 0;

            // FdoConfig.Canal numbers the channels from 1, as the program's items do.
            foreach (var it in cfg)
            {
                // The first failing check decides the result: with two channels, Canal 3 gives
                // CfgChnError even when its rate is also invalid.
                int chn = it.Canal - 1;
                Entities.FdoConfig.ResultadoDeMedicion res = Entities.FdoConfig.ResultadoDeMedicion.Ok;
                if (m_ConnectionStatus != CxStatus.Conectado)
                    res = Entities.FdoConfig.ResultadoDeMedicion.VspDesconectado;
                else if (GetFrecuenciaDeMuestreo() != 24000.0f)
                    res = Entities.FdoConfig.ResultadoDeMedicion.VspFsAdError;
                else if (chn < 0 || chn >= GetChnCount())
                    res = Entities.FdoConfig.ResultadoDeMedicion.CfgChnError;
                else if (GetChnTipoDeSensor(chn) == TipoDeSensor.None)
                    res = Entities.FdoConfig.ResultadoDeMedicion.VspChnDisable;
                else if (GetChnTipoDeSensor(chn) != TipoDeSensor.Acelerometro)
                    res = Entities.FdoConfig.ResultadoDeMedicion.VspSnsError;
                else if (!GetChnReady(chn))
                    res = Entities.FdoConfig.ResultadoDeMedicion.ChnNotReady;
                else if (it.Variable < Entities.FdoConfig.TipoDeVariable.Aceleracion || it.Variable > Entities.FdoConfig.TipoDeVariable.Envolvente)
                    res = Entities.FdoConfig.ResultadoDeMedicion.CfgVarError;
                else if (!FsValida(it.FrecuenciaDeMuestreo))
                    res = Entities.FdoConfig.ResultadoDeMedicion.CfgFsError;
                else if (runs.Count >= FDO_MAX_CAPTURES)
                    res = Entities.FdoConfig.ResultadoDeMedicion.CfgChnNotAvailable;
                else if (it.CantidadDeMuestras <= 0 || samples + it.CantidadDeMuestras > FDO_MAX_SAMPLES)
                    res = Entities.FdoConfig.ResultadoDeMedicion.CfgMemError;

                // Only accepted captures count toward the four-capture and sample limits.
                if (res == Entities.FdoConfig.ResultadoDeMedicion.Ok)
                {
                    samples += it.CantidadDeMuestras;
                    runs.Add(it);
                }
                else
                {
                    // Rejected entries are finished now; VspFdoSetResultado skips them later, so
                    // they keep this result.
                    it.m_Resultado = (int)res;
                    it.m_Estado = (int)Entities.FdoConfig.EstadoDeMedicion.Terminado;
                }
            }
            if (OnPFdoStatusUpdated != null)
                OnPFdoStatusUpdated();
            // With nothing accepted, no request is sent and the run counts as not cancelled.
            if (runs.Count == 0)
                return false;

            // The setup block is an Int32 count, then four 4-byte slots for each capture, with the
            // rate stored as float bits in the third slot. Three captures make 52 bytes.
            int* set = stackalloc int[1 + FDO_MAX_CAPTURES * 4];
            set[0] = runs.Count;
            for (int i = 0; i < runs.Count; i++)
            {
                set[1 + i * 4] = runs[i].Canal - 1;
                set[2 + i * 4] = (int)runs[i].Variable;
                *(float*)&set[3 + i * 4] = runs[i].FrecuenciaDeMuestreo;
                set[4 + i * 4] = runs[i].CantidadDeMuestras;
            }
            // If the setup write fails, every entry still pending gets CommunicationError.
            if (!RWPWrite(ADDR_FDO_CFG, (UInt16)(4 + runs.Count * 16), set))
            {
                VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.CommunicationError);
                return false;
            }

            // Time-out: twice the longest measurement and transmission, and two seconds more.
            long timeOut = 0;
            foreach (var it in runs)
                timeOut = Math.Max(timeOut, it.DuracionDeMedicion);
            foreach (var it in runs)
                timeOut += it.DuracionDeTransmision;
            // Negative means relative time in 100 ns units. For 3000 samples at 1500 Hz (2000 ms,
            // 19 ms to send) plus 1000 at 24000 Hz (41 ms, 6 ms to send), it gives -(2025 * 2 +
            // 2000) * 10000, which is 6.05 s.
            timeOut = -(timeOut * 2 + 2000) * 10000;
            long period = -FDO_STATUS_PERIOD * 10000;
            Win32.SetWaitableTimer(m_ReadTimer, &timeOut, 0, null, null, 0);
            // The first tick comes after 100 ms, then every 100 ms.
            Win32.SetWaitableTimer(m_FdoStatusTimer, &period, FDO_STATUS_PERIOD, null, null, 0);

            try
            {
                // The stop and end events come before the timers, so a cancel wins when several
                // objects are signalled together.
                void** wait = stackalloc void*[4];
                wait[0] = m_FdoStopEvent;
                wait[1] = m_ThreadEndEvent;
                wait[2] = m_ReadTimer;
                wait[3] = m_FdoStatusTimer;
                // Room for the state word and one measured count for each of up to four captures.
                int* status = stackalloc int[1 + FDO_MAX_CAPTURES];
                while (true)
                {
                    uint w = Win32.WaitForMultipleObjects(4, wait, 0, Win32.INFINITE);
                    if (w == 0 || w == 1)
                    {
                        int abort = 0;
                        // The abort command's result is ignored; the run is reported as cancelled
                        // either way.
                        RWPWrite(ADDR_FDO_CMD, sizeof(int), &abort);
                        VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.MeasureCancel);
                        return true;
                    }
                    if (w == 2)
                    {
                        VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.MeasureTimeOut);
                        return false;
                    }
                    if (!RWPRead(ADDR_FDO_STATUS, (UInt16)(4 + runs.Count * 4), status))
                    {
                        VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.CommunicationError);
                        return false;
                    }
                    for (int i = 0; i < runs.Count; i++)
                        runs[i].m_CantidadDeMuestrasMedidas = Math.Min(status[1 + i], runs[i].CantidadDeMuestras);
                    // The measured counts are updated first, so they show how far the run got
                    // before the overflow.
                    if (status[0] == FDO_OVERFLOW)
                    {
                        VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.OverFlow);
                        return false;
                    }
                    if (status[0] == FDO_DONE)
                        break;
                    if (OnPFdoStatusUpdated != null)
                        OnPFdoStatusUpdated();
                }
                // Only the polling stops; the time-out timer keeps running through the
                // transmission.
                Win32.CancelWaitableTimer(m_FdoStatusTimer);

                // Every capture of the run gets the same time, taken when the analyser reported
                // done.
                DateTime fecha = DateTime.Now;
                for (int i = 0; i < runs.Count; i++)
                {
                    var it = runs[i];
                    // Captures are sent one after another, so the later ones are still Midiendo
                    // while this one is read.
                    it.m_Estado = (int)Entities.FdoConfig.EstadoDeMedicion.Transmitiendo;
                    var muestras = new Entities.FdoConfig.Word24[it.CantidadDeMuestras];
                    // The array is pinned so pm stays valid across the socket reads.
                    fixed (Entities.FdoConfig.Word24* pm = muestras)
                    {
                        // 20000 samples are read in chunks of 8192, 8192 and 3616, starting at
                        // samples 0, 8192 and 16384.
                        for (int n = 0; n < muestras.Length; n += FDO_CHUNK_SAMPLES)
                        {
                            // Stop and end are checked only between chunks, so a cancel takes
                            // effect after the chunk in progress. No abort command is sent at this
                            // stage.
                            if (Win32.WaitForSingleObject(m_FdoStopEvent, 0) == Win32.WAIT_OBJECT_0 ||
                                Win32.WaitForSingleObject(m_ThreadEndEvent, 0) == Win32.WAIT_OBJECT_0)
                            {
                                VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.MeasureCancel);
                                return true;
                            }
                            if (Win32.WaitForSingleObject(m_ReadTimer, 0) == Win32.WAIT_OBJECT_0)
                            {
                                VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.MeasureTimeOut);
                                return false;
                            }
                            int count = Math.Min(FDO_CHUNK_SAMPLES, muestras.Length - n);
                            // Capture i's data starts at ADDR_FDO_DATA * (i + 1). The second chunk
                            // of capture 1 is at 0x200000 + 24576 = 0x206000.
                            if (!RWPRead(ADDR_FDO_DATA * (uint)(i + 1) + (uint)(n * 3), (UInt16)(count * 3), pm + n))
                            {
                                VspFdoSetResultado((int)Entities.FdoConfig.ResultadoDeMedicion.CommunicationError);
                                return false;
                            }
                            it.m_CantidadDeMuestrasTransmitidas = n + count;
                            if (OnPFdoStatusUpdated != null)
                                OnPFdoStatusUpdated();
                        }
                    }
                    // Samples are published only when the whole capture has arrived, and an entry
                    // finished here keeps Ok if a later capture fails.
                    it.m_Muestras = muestras;
                    // The index follows StrVspFdoK's layout: Canal 2 with Velocidad gives 1 * 4 +
                    // 1 = 5.
                    it.m_KConv = m_VspK->KConv[(it.Canal - 1) * 4 + (int)it.Variable];
                    it.m_FechaDeMedicion = fecha;
                    it.m_Resultado = (int)Entities.FdoConfig.ResultadoDeMedicion.Ok;
                    it.m_Estado = (int)Entities.FdoConfig.EstadoDeMedicion.Terminado;
                }
                if (OnPFdoStatusUpdated != null)
                    OnPFdoStatusUpdated();
                return false;
            }
            finally
            {
                // On every return, early ones included, both timers are stopped so the periodic
                // one does not keep firing while the thread is idle.
                Win32.CancelWaitableTimer(m_FdoStatusTimer);
                Win32.CancelWaitableTimer(m_ReadTimer);
            }
        }
    }
}
