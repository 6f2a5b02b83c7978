// Stand-in for the Windows API (kernel32 events, waits, waitable timers, critical sections,
// threads; ws2_32 sockets; the C++ new/delete) that VspService calls through this class. Windows
// DLLs are not to be had here, so each call is done for real with .NET primitives; handles are
// GCHandles to the .NET objects. Only the members VspService calls are here.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Threading;

[StructLayout(LayoutKind.Sequential)]
public struct _RTL_CRITICAL_SECTION
{
    /// <summary>
    /// Only LockSemaphore is declared here, holding a GCHandle to the monitor object. The Windows
    /// structure also has lock count, recursion count and owner fields.
    /// </summary>
    public IntPtr LockSemaphore;
}

[StructLayout(LayoutKind.Sequential)]
public unsafe struct sockaddr_in
{
    public short sin_family;
    public ushort sin_port;
    /// <summary>The address in network byte order, as inet_addr gives it.</summary>
    public uint sin_addr;
    public fixed byte sin_zero[8];
}

public unsafe delegate uint LPTHREAD_START_ROUTINE(void* lpParameter);

public static unsafe class Win32
{
    public const uint INFINITE = 0xFFFFFFFF;
    public const uint WAIT_OBJECT_0 = 0;
    public const uint WAIT_TIMEOUT = 0x102;
    public const uint WAIT_FAILED = 0xFFFFFFFF;
    public const int AF_INET = 2;
    public const int SOCK_STREAM = 1;
    public const int IPPROTO_TCP = 6;
    public const int SOL_SOCKET = 0xFFFF;
    public const int SO_RCVTIMEO = 0x1006;
    public const int SOCKET_ERROR = -1;
    public const uint INVALID_SOCKET = 0xFFFFFFFF;

    private static readonly void* CurrentThreadPseudoHandle = (void*)-2;

    /// <summary>A waitable timer: an event that a .NET timer signals.</summary>
    private sealed class WaitableTimer
    {
        public EventWaitHandle Event;
        public Timer Timer;
    }

    private static void* ToHandle(object o)
    {
        return (void*)GCHandle.ToIntPtr(GCHandle.Alloc(o));
    }

    private static object FromHandle(void* h)
    {
        return GCHandle.FromIntPtr((IntPtr)h).Target;
    }

    private static WaitHandle WaitHandleOf(void* h)
    {
        object o = FromHandle(h);
        WaitableTimer t = o as WaitableTimer;
        return t != null ? t.Event : (WaitHandle)o;
    }

    private static int Ms(uint ms)
    {
        return ms == INFINITE ? Timeout.Infinite : (int)ms;
    }

    // Events and waits

    public static void* CreateEventW(void* lpEventAttributes, int bManualReset, int bInitialState, char* lpName)
    {
        // lpEventAttributes and lpName are ignored, so two calls with the same name give two
        // separate events. On Windows the second call opens the first event.
        return ToHandle(new EventWaitHandle(bInitialState != 0, bManualReset != 0 ? EventResetMode.ManualReset : EventResetMode.AutoReset));
    }

    public static int SetEvent(void* hEvent)
    {
        return ((EventWaitHandle)FromHandle(hEvent)).Set() ? 1 : 0;
    }

    public static int ResetEvent(void* hEvent)
    {
        return ((EventWaitHandle)FromHandle(hEvent)).Reset() ? 1 : 0;
    }

    public static uint WaitForSingleObject(void* hHandle, uint dwMilliseconds)
    {
        if (hHandle == null)
            return WAIT_FAILED;
        Thread th = FromHandle(hHandle) as Thread;
        bool signalled = th != null ? th.Join(Ms(dwMilliseconds)) : WaitHandleOf(hHandle).WaitOne(Ms(dwMilliseconds));
        return signalled ? WAIT_OBJECT_0 : WAIT_TIMEOUT;
    }

    public static uint WaitForMultipleObjects(uint nCount, void** lpHandles, int bWaitAll, uint dwMilliseconds)
    {
        var handles = new WaitHandle[nCount];
        for (int i = 0; i < nCount; i++)
            handles[i] = WaitHandleOf(lpHandles[i]);
        if (bWaitAll != 0)
            return WaitHandle.WaitAll(handles, Ms(dwMilliseconds)) ? WAIT_OBJECT_0 : WAIT_TIMEOUT;
        int idx = WaitHandle.WaitAny(handles, Ms(dwMilliseconds));
        return idx == WaitHandle.WaitTimeout ? WAIT_TIMEOUT : (uint)idx;
    }

    public static void* CreateWaitableTimerW(void* lpTimerAttributes, int bManualReset, char* lpTimerName)
    {
        var t = new WaitableTimer { Event = new EventWaitHandle(false, bManualReset != 0 ? EventResetMode.ManualReset : EventResetMode.AutoReset) };
        // A tick already on its way when the handle is closed signals nothing.
        t.Timer = new Timer(_ => { try { t.Event.Set(); } catch (ObjectDisposedException) { } });
        return ToHandle(t);
    }

    /// <summary>A negative due time is relative, in 100 ns units; a positive one is a FILETIME.</summary>
    public static int SetWaitableTimer(void* hTimer, long* lpDueTime, int lPeriod, void* pfnCompletionRoutine, void* lpArgToCompletionRoutine, int fResume)
    {
        var t = (WaitableTimer)FromHandle(hTimer);
        long due = *lpDueTime < 0 ? -*lpDueTime / 10000 : Math.Max(0, (*lpDueTime - DateTime.Now.ToFileTime()) / 10000);
        t.Event.Reset();
        // pfnCompletionRoutine and fResume are ignored, so no completion routine is ever queued,
        // unlike Windows.
        t.Timer.Change(due, lPeriod > 0 ? lPeriod : Timeout.Infinite);
        return 1;
    }

    public static int CancelWaitableTimer(void* hTimer)
    {
        ((WaitableTimer)FromHandle(hTimer)).Timer.Change(Timeout.Infinite, Timeout.Infinite);
        return 1;
    }

    public static int CloseHandle(void* hObject)
    {
        if (hObject == null)
            return 0;
        GCHandle h = GCHandle.FromIntPtr((IntPtr)hObject);
        object o = h.Target;
        WaitableTimer t = o as WaitableTimer;
        if (t != null)
        {
            t.Timer.Dispose();
            t.Event.Dispose();
        }
        else if (o is WaitHandle)
            ((WaitHandle)o).Dispose();
        h.Free();
        return 1;
    }

    // Critical sections

    public static void InitializeCriticalSection(_RTL_CRITICAL_SECTION* lpCriticalSection)
    {
        lpCriticalSection->LockSemaphore = GCHandle.ToIntPtr(GCHandle.Alloc(new object()));
    }

    public static void EnterCriticalSection(_RTL_CRITICAL_SECTION* lpCriticalSection)
    {
        Monitor.Enter(GCHandle.FromIntPtr(lpCriticalSection->LockSemaphore).Target);
    }

    public static void LeaveCriticalSection(_RTL_CRITICAL_SECTION* lpCriticalSection)
    {
        Monitor.Exit(GCHandle.FromIntPtr(lpCriticalSection->LockSemaphore).Target);
    }

    public static void DeleteCriticalSection(_RTL_CRITICAL_SECTION* lpCriticalSection)
    {
        GCHandle.FromIntPtr(lpCriticalSection->LockSemaphore).Free();
        lpCriticalSection->LockSemaphore = IntPtr.Zero;
    }

    // Threads

    public static void* CreateThread(void* lpThreadAttributes, uint dwStackSize, LPTHREAD_START_ROUTINE lpStartAddress, void* lpParameter, uint dwCreationFlags, uint* lpThreadId)
    {
        IntPtr param = (IntPtr)lpParameter;
        // dwStackSize and dwCreationFlags are ignored, so CREATE_SUSPENDED does not suspend the
        // thread. The id written back is the managed thread id, not a Windows thread id.
        var th = new Thread(() => lpStartAddress((void*)param)) { IsBackground = true };
        th.Start();
        if (lpThreadId != null)
            *lpThreadId = (uint)th.ManagedThreadId;
        return ToHandle(th);
    }

    public static void* GetCurrentThread()
    {
        return CurrentThreadPseudoHandle;
    }

    public static int SetThreadPriority(void* hThread, int nPriority)
    {
        Thread th = hThread == CurrentThreadPseudoHandle ? Thread.CurrentThread : (Thread)FromHandle(hThread);
        try
        {
            // Only three levels exist here: 1 (above normal) and -1 (below normal) both give
            // Normal, unlike Windows.
            th.Priority = nPriority >= 2 ? ThreadPriority.Highest : nPriority <= -2 ? ThreadPriority.Lowest : ThreadPriority.Normal;
            return 1;
        }
        catch (Exception)
        {
            return 0;
        }
    }

    // Sockets

    private static readonly Dictionary<uint, Socket> Sockets = new Dictionary<uint, Socket>();
    private static uint NextSocket = 1;

    private static Socket SocketOf(uint s)
    {
        lock (Sockets)
        {
            Socket sock;
            return Sockets.TryGetValue(s, out sock) ? sock : null;
        }
    }

    public static int WSAStartup(ushort wVersionRequested, void* lpWSAData)
    {
        // Returns success without filling lpWSAData, unlike Winsock, which fills the WSADATA
        // structure.
        return 0;
    }

    public static ushort htons(ushort hostshort)
    {
        return (ushort)((hostshort << 8) | (hostshort >> 8));
    }

    public static uint socket(int af, int type, int protocol)
    {
        if (af != AF_INET || type != SOCK_STREAM)
            return INVALID_SOCKET;
        lock (Sockets)
        {
            uint s = NextSocket++;
            Sockets[s] = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            return s;
        }
    }

    public static int setsockopt(uint s, int level, int optname, byte* optval, int optlen)
    {
        Socket sock = SocketOf(s);
        // Any option other than SO_RCVTIMEO fails here with SOCKET_ERROR, where Winsock accepts
        // it.
        if (sock == null || level != SOL_SOCKET || optname != SO_RCVTIMEO || optlen < 4)
            return SOCKET_ERROR;
        sock.ReceiveTimeout = *(int*)optval;
        return 0;
    }

    public static int connect(uint s, sockaddr_in* name, int namelen)
    {
        Socket sock = SocketOf(s);
        if (sock == null)
            return SOCKET_ERROR;
        try
        {
            sock.Connect(new IPAddress(name->sin_addr), htons(name->sin_port));
            return 0;
        }
        catch (Exception)
        {
            return SOCKET_ERROR;
        }
    }

    public static int send(uint s, byte* buf, int len, int flags)
    {
        Socket sock = SocketOf(s);
        if (sock == null)
            return SOCKET_ERROR;
        var data = new byte[len];
        Marshal.Copy((IntPtr)buf, data, 0, len);
        try
        {
            return sock.Send(data);
        }
        catch (Exception)
        {
            return SOCKET_ERROR;
        }
    }

    public static int recv(uint s, byte* buf, int len, int flags)
    {
        Socket sock = SocketOf(s);
        if (sock == null)
            return SOCKET_ERROR;
        var data = new byte[len];
        int start = Environment.TickCount, limit = 0;
        while (true)
        {
            try
            {
                // Read here: a socket closed meanwhile throws, and the receive fails below.
                limit = sock.ReceiveTimeout;
                int n = sock.Receive(data);
                Marshal.Copy(data, 0, (IntPtr)buf, n);
                return n;
            }
            catch (SocketException e)
            {
                // A signal to the thread (Mono's collector sends them) ends a receive that has a
                // time-out early; only a receive that waited its time out fails.
                bool early = e.SocketErrorCode == SocketError.WouldBlock || e.SocketErrorCode == SocketError.Interrupted || e.SocketErrorCode == SocketError.TimedOut;
                if (!early || (limit > 0 && Environment.TickCount - start >= limit))
                    return SOCKET_ERROR;
            }
            catch (Exception)
            {
                return SOCKET_ERROR;
            }
        }
    }

    public static int closesocket(uint s)
    {
        Socket sock;
        lock (Sockets)
        {
            if (!Sockets.TryGetValue(s, out sock))
                return SOCKET_ERROR;
            Sockets.Remove(s);
        }
        sock.Close();
        return 0;
    }

    // C++ new and delete

    public static void* @new(ulong size)
    {
        return (void*)Marshal.AllocHGlobal((IntPtr)(long)size);
    }

    public static void delete(void* p)
    {
        if (p != null)
            Marshal.FreeHGlobal((IntPtr)p);
    }
}
