/*
 * Holds the settings for one sampled measurement (channel, variable kind, sample rate and sample
 * count) along with its progress, result and sample data. State, counts, result, samples,
 * conversion factor and date have only public getters, so they can be set only through the
 * internal fields from within the same assembly. Init resets that progress and result side and
 * leaves the settings untouched. Enum-typed values are stored as ints and cast on each read or
 * write.
 */
using System;

namespace Dalnolix.Melrerix.Entities
{
	public class FdoConfig
	{
		public enum TipoDeVariable
		{
			Aceleracion,
			Velocidad,
			Desplazamiento,
			Envolvente,
			Otra
		}

		public enum EstadoDeMedicion
		{
			None,
			Midiendo,
			Transmitiendo,
			Terminado
		}

		public enum ResultadoDeMedicion
		{
			Ok,
			PFdoStartError,
			VspDesconectado,
			VspChnDisable,
			VspSnsError,
			VspFsAdError,
			CfgChnError,
			CfgChnNotAvailable,
			CfgVarError,
			CfgFsError,
			CfgMemError,
			ChnNotReady,
			CommunicationError,
			MeasureTimeOut,
			OverFlow,
			MeasureCancel
		}

		internal int m_Canal;

		internal int m_Variable;

		internal float m_FrecuenciaDeMuestreo;

		internal int m_CantidadDeMuestras;

		/// <summary>
		/// Read through casts with no range check, so an int outside the enum's members yields an
		/// unnamed enum value rather than an error.
		/// </summary>
		internal int m_Estado;

		internal int m_CantidadDeMuestrasMedidas;

		internal int m_CantidadDeMuestrasTransmitidas;

		internal int m_Resultado;

		internal float m_KConv;

		internal Word24[] m_Muestras;

		internal DateTime m_FechaDeMedicion;

		/// <summary>
		/// Three raw bytes per sample, named h, m and l; the struct does no combining of them into
		/// a number.
		/// </summary>
		public struct Word24
		{
			public byte h;

			public byte m;

			public byte l;
		}

		public int Canal
		{
			get
			{
				return m_Canal;
			}
			set
			{
				m_Canal = value;
			}
		}

		public TipoDeVariable Variable
		{
			get
			{
				return (TipoDeVariable)m_Variable;
			}
			set
			{
				m_Variable = (int)value;
			}
		}

		public float FrecuenciaDeMuestreo
		{
			get
			{
				return m_FrecuenciaDeMuestreo;
			}
			set
			{
				m_FrecuenciaDeMuestreo = value;
			}
		}

		public int CantidadDeMuestras
		{
			get
			{
				return m_CantidadDeMuestras;
			}
			set
			{
				m_CantidadDeMuestras = value;
			}
		}

		public int DuracionDeMedicion
		{
			get
			{
				// At 1000 samples and 2000 Hz this gives 500 ms; a zero rate gives infinity, and the
				// int cast of that is unspecified.
				return (int)((float)((long)m_CantidadDeMuestras * 1000) / (double)m_FrecuenciaDeMuestreo);
			}
		}

		public int DuracionDeTransmision
		{
			get
			{
				// Integer arithmetic truncates: 400000 samples give 2650, while fewer than about
				// 151 samples give 0.
				return (int)((long)m_CantidadDeMuestras * 2650 / 400000);
			}
		}

		public EstadoDeMedicion Estado
		{
			get
			{
				return (EstadoDeMedicion)m_Estado;
			}
		}

		public int CantidadDeMuestrasMedidas
		{
			get
			{
				return m_CantidadDeMuestrasMedidas;
			}
		}

		public int CantidadDeMuestrasTransmitidas
		{
			get
			{
				return m_CantidadDeMuestrasTransmitidas;
			}
		}

		public ResultadoDeMedicion Resultado
		{
			get
			{
				return (ResultadoDeMedicion)m_Resultado;
			}
		}

		/// <summary>
		/// Returns the stored array itself, so callers that change its elements change this
		/// object's samples.
		/// </summary>
		public Word24[] Muestras
		{
			get
			{
				return m_Muestras;
			}
		}

		public float KConv
		{
			get
			{
				return m_KConv;
			}
		}

		public DateTime FechaDeMedicion
		{
			get
			{
				return m_FechaDeMedicion;
			}
		}

		/// <summary>
		/// Resets only the measurement progress and result, so channel, variable, rate, count and
		/// KConv carry over to the next run.
		/// </summary>
		public void Init()
		{
			m_CantidadDeMuestrasMedidas = 0;
			m_CantidadDeMuestrasTransmitidas = 0;
			m_Estado = 0;
			m_Resultado = 0;
			m_Muestras = null;
			// Tick 0 is DateTime.MinValue.
			m_FechaDeMedicion = new DateTime(0L);
		}
	}
}
