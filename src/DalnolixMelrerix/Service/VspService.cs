/*
 * Wraps a connection to a device behind native Win32 events, timers, critical sections and two
 * unmanaged data blocks, and exposes readings by reading fixed byte offsets in those blocks. A
 * worker thread runs VspThreadMotor, repeating VspMotor until the end event is set. Disconnect
 * sets that event and closes the socket, taking m_VspLock and then m_SckLock. PFdoStart and
 * PFdoStop drive a separate procedure through the init and stop events and set the state of each
 * FdoConfig entry. Dispose disconnects and then releases the instance.
 */
using System;
using System.Collections.Generic;

namespace Dalnolix.Melrerix.Service
{
    public partial class VspService : IDisposable
    {
        public delegate void ConnectionStatusChangeHandler(CxStatus status);
        public event ConnectionStatusChangeHandler OnConnectionStatusChange;

        public delegate void VariablesUpdatedHandler();
        public event VariablesUpdatedHandler OnVariablesUpdated;

        public delegate void PFdoStatusUpdatedHandler();
        public event PFdoStatusUpdatedHandler OnPFdoStatusUpdated;

        public delegate void PFdoFinishedHandler(bool Cancel);
        public event PFdoFinishedHandler OnPFdoFinished;

        /// <summary>
        /// Desconectado is value 0, so it is the state of m_ConnectionStatus until something
        /// assigns it.
        /// </summary>
        public enum CxStatus
        {
            Desconectado,
            Conectado,
            Conectando,
            Desconectando,
        }




        /// <summary>
        /// GetChnTipoDeSensor casts a raw int to this type, so a stored value outside 0..4 comes
        /// back as an unnamed value.
        /// </summary>
        public enum TipoDeSensor
        {
            None,
            Acelerometro,
            Velocimetro,
            Proximidad,
            Otro,
        }

        /// <summary>
        /// The member order is the column index in GetVariable, which rejects values of 10 or more
        /// and strides by 10 per channel.
        /// </summary>
        public enum TipoDeVariable
        {
            Acl,
            Vel,
            Des,
            Env,
            DesAmp,
            DesFase,
            Pos,
            VarRms,
            VarPap,
            VarMed,
        }

        /// <summary>
        /// This is the Win32 THREAD_PRIORITY_TIME_CRITICAL level, passed to SetThreadPriority by
        /// the worker thread.
        /// </summary>
        private const int THREAD_PRIORITY_TIME_CRITICAL = 15;

        /// <summary>
        /// Disconnect treats a null m_VspThreadHnd as "no worker thread" and then does nothing.
        /// </summary>
        private unsafe void*
            m_ThreadReadyEvent,
            m_ThreadEndEvent,
            m_ReadTimer,
            m_FdoInitEvent,
            m_FdoReadyEvent,
            m_FdoStopEvent,
            m_FdoStatusTimer,
            m_VspThreadHnd,
            m_FdoThreadHnd;

        private uint m_IP;
        /// <summary>
        /// UInt32.MaxValue marks a closed socket, and Disconnect restores it after closing.
        /// </summary>
        private uint m_VspSocket;

        /// <summary>
        /// Disconnect takes m_VspLock before m_SckLock, and m_RwpLock keeps RWPRead and RWPWrite
        /// calls from overlapping.
        /// </summary>
        private unsafe _RTL_CRITICAL_SECTION* m_VspLock;
        private unsafe _RTL_CRITICAL_SECTION* m_SckLock;
        private unsafe _RTL_CRITICAL_SECTION* m_RwpLock;

        private CxStatus m_ConnectionStatus;

        private uint m_VspChnCount;

        private unsafe StrVspFdoK* m_VspK;
        /// <summary>
        /// Layout as the getters read it: Vin flag at 0 and float at 4, trigger rpm flag at 8 and
        /// float at 12, eight int sensor types at 16, ready bytes at 48, bias flags at 56, bias
        /// floats at 64, 80 variable flags at 96, 80 variable floats at 176.
        /// </summary>
        private unsafe StrVspVariables* m_VspVars;

        private List<Entities.FdoConfig> m_PFdoCfg;


        private void ReleaseResources()
        {
            Disconnect();
            // A thread still running uses what is freed below, and may be raising an event that
            // waits for this caller's thread: the last of them to end frees it.
            ReleaseUser();
        }

        /// <summary>
        /// Each critical section is deleted before its memory is freed. Once both data blocks are
        /// freed, no getter may be called.
        /// </summary>
        unsafe private void FreeResources()
        {
            Win32.DeleteCriticalSection(m_RwpLock);
            Win32.DeleteCriticalSection(m_SckLock);
            Win32.DeleteCriticalSection(m_VspLock);

            Win32.delete(m_RwpLock);
            Win32.delete(m_SckLock);
            Win32.delete(m_VspLock);

            Win32.CloseHandle(m_FdoStatusTimer);
            Win32.CloseHandle(m_FdoStopEvent);
            Win32.CloseHandle(m_FdoReadyEvent);
            Win32.CloseHandle(m_FdoInitEvent);
            Win32.CloseHandle(m_ReadTimer);
            Win32.CloseHandle(m_ThreadReadyEvent);
            Win32.CloseHandle(m_ThreadEndEvent);

            Win32.delete(m_VspVars);
            Win32.delete(m_VspK);
        }

        /// <summary>
        /// Returns without waiting for the worker thread to end. Closing the socket can make a
        /// blocking socket call on that thread return.
        /// </summary>
        unsafe public void Disconnect()
        {
            Win32.EnterCriticalSection(m_VspLock);

            if (m_VspThreadHnd != null)
            {
                Win32.EnterCriticalSection(m_SckLock);

                Win32.SetEvent(m_ThreadEndEvent);

                UInt32 sock = m_VspSocket;
                if (sock != UInt32.MaxValue)
                {
                    Win32.closesocket(sock);
                    m_VspSocket = UInt32.MaxValue;
                }

                Win32.LeaveCriticalSection(m_SckLock);
            }
            Win32.LeaveCriticalSection(m_VspLock);
        }

        public CxStatus ConnectionStatus
        {
            get { return m_ConnectionStatus; }
        }

        public UInt32 Modelo
        {
            get
            {
                // For example, 4 channels give 400.
                return m_VspChnCount * 100;
            }
        }

        unsafe public float GetFrecuenciaDeMuestreo()
        {
            return *(float*)m_VspK;
        }

        unsafe public bool GetVin(ref float Value)
        {
            byte* pData = (byte*)m_VspVars;
            // Value is written even when the flag byte is zero.
            Value = *(float*)(pData + 4);
            return *pData != 0;
        }

        unsafe public bool GetTrgRpm(ref float Value)
        {
            byte* pData = (byte*)m_VspVars;
            Value = *(float*)(pData + 12);
            return *(pData + 8) != 0;
        }

        public int GetChnCount()
        {
            return (int)m_VspChnCount;
        }

        unsafe public TipoDeSensor GetChnTipoDeSensor(int ChnIdx)
        {
            // The uint cast also rejects negative indexes: -1 becomes 4294967295.
            if ((uint)ChnIdx >= 8)
            {
                return TipoDeSensor.None;
            }

            byte* pData = (byte*)m_VspVars;
            return (TipoDeSensor)(*(int*)(pData + 16 + ChnIdx * 4));
        }

        unsafe public bool GetChnReady(int ChnIdx)
        {
            if ((uint)ChnIdx >= 8)
            {
                return false;
            }

            byte* pData = (byte*)m_VspVars;
            return *(pData + 48 + ChnIdx) != 0;
        }

        unsafe public bool GetChnBias(ref float Value, int ChnIdx)
        {
            if ((uint)ChnIdx >= 8)
            {
                return false;
            }

            byte* pData = (byte*)m_VspVars;
            Value = *(float*)(pData + 64 + ChnIdx * 4);
            return *(pData + 56 + ChnIdx) != 0;
        }

        unsafe public bool GetVariable(ref float Value, int ChnIdx, TipoDeVariable VarIdx)
        {
            if ((uint)ChnIdx >= 8 || (uint)VarIdx >= 10)
            {
                return false;
            }

            byte* pData = (byte*)m_VspVars;
            // For example, channel 2 with Pos (6) gives idx 26, so the value is at 176+104=280 and
            // its flag at 96+26=122.
            int idx = ChnIdx * 10 + (int)VarIdx;
            Value = *(float*)(pData + 176 + idx * 4);
            return *(pData + 96 + idx) != 0;
        }

        /// <summary>
        /// The list is held by reference, and PFdoStart and VspFdoSetResultado iterate it, so it
        /// must be set before either runs.
        /// </summary>
        public List<Entities.FdoConfig> PFdoCfg
        {
            get
            {
                return m_PFdoCfg;
            }

            set
            {
                m_PFdoCfg = value;
            }
        }


        /// <summary>
        /// The zero-timeout wait only polls the ready event. If the event is not signaled, every
        /// entry is marked with a start error, and the procedure does not start.
        /// </summary>
        unsafe public bool PFdoStart()
        {
            //Si el hilo de control progfdo no esta libre (listo), no se puede iniciar el progfdo.
            if (Win32.WaitForSingleObject(m_FdoReadyEvent, 0) != Win32.WAIT_OBJECT_0)
            {
                foreach (var it in m_PFdoCfg)
                {
                    it.m_Resultado = (int)Entities.FdoConfig.ResultadoDeMedicion.PFdoStartError;
                    it.m_Estado = (int)Entities.FdoConfig.EstadoDeMedicion.Terminado;
                }
                return false;
            }

            foreach (var it in m_PFdoCfg)
                it.m_Estado = (int)Entities.FdoConfig.EstadoDeMedicion.Midiendo;

            // The stop event is cleared before init is set, so a stop signaled earlier cannot
            // cancel the new run.
            Win32.ResetEvent(m_FdoStopEvent);
            Win32.SetEvent(m_FdoInitEvent);

            return true;
        }

        /// <summary>
        /// Only sets the stop event and returns at once.
        /// </summary>
        unsafe public void PFdoStop()
        {
            Win32.SetEvent(m_FdoStopEvent);
        }


        /// <summary>
        /// Holds m_RwpLock around the whole transfer, so reads and writes from different threads do
        /// not interleave.
        /// </summary>
        unsafe private bool RWPRead(UInt32 direccion, UInt16 cantidad, void* datos)
        {
            Win32.EnterCriticalSection(m_RwpLock);
            bool ret = RWPReadLock(direccion, cantidad, datos);
            Win32.LeaveCriticalSection(m_RwpLock);
            return ret;
        }

        unsafe private bool RWPWrite(UInt32 direccion, UInt16 cantidad, void* datos)
        {
            Win32.EnterCriticalSection(m_RwpLock);
            bool ret = RWPWriteLock(direccion, cantidad, datos);
            Win32.LeaveCriticalSection(m_RwpLock);
            return ret;
        }

        private void VspFdoSetResultado(int Value)
        {
            foreach (var it in m_PFdoCfg)
            {
                // Entries already Terminado keep their first result. The status event still fires
                // even when nothing changed.
                if (it.m_Estado != (int)Entities.FdoConfig.EstadoDeMedicion.Terminado)
                {
                    it.m_Resultado = Value;
                    it.m_Estado = (int)Entities.FdoConfig.EstadoDeMedicion.Terminado;
                }

            }

            if (OnPFdoStatusUpdated != null)
                OnPFdoStatusUpdated();
        }




        /// <summary>
        /// The ready event is set before the loop, so the thread that waits on it can continue.
        /// VspMotor runs at least once, and the loop exits after the pass during which
        /// m_ThreadEndEvent is set, or within 1000 ms after that.
        /// </summary>
        unsafe internal void VspThreadMotor()
        {
            Win32.SetThreadPriority(Win32.GetCurrentThread(), THREAD_PRIORITY_TIME_CRITICAL);

            Win32.SetEvent(m_ThreadReadyEvent);

            do
            {
                VspMotor();
            } while (Win32.WaitForSingleObject(m_ThreadEndEvent, 1000) != Win32.WAIT_OBJECT_0);
        }

        /// <summary>
        /// With disposing false nothing is released here.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
                ReleaseResources();
        }

        public void Dispose()
        {
            this.Dispose(true);
            // Dispose has already released everything, so finalization is skipped.
            GC.SuppressFinalize(this);
        }
        /// <summary>
        /// These fields are static, so every instance shares them.
        /// </summary>
        internal static VspService m_ThreadParameter = null;
        internal static unsafe _RTL_CRITICAL_SECTION* m_ThreadLock = null;
    }
}
