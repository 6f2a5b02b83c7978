/*
 * Holds a fixed set of descriptive values (hardware and firmware identifiers and versions, an
 * address string, a name, a state string and a serial number) as plain get/set properties over
 * private fields, with no validation or conversion.
 */
namespace Dalnolix.Melrerix.Entities
{
	public class Equipo
	{
		/// <summary>
		/// All string fields stay null until their setters run, so readers must allow for null
		/// values.
		/// </summary>
		private string m_Hardware;

		private string m_Firmware;

		private string m_FirmwareVersion;

		private string m_Ip;

		private string m_Nombre;

		private string m_Estado;

		/// <summary>
		/// The serial number and hardware version are unsigned, so they default to 0 and cannot
		/// hold negative values.
		/// </summary>
		private uint m_NumSerie;

		private uint m_HardwareVersion;

		public string Hardware
		{
			get
			{
				return m_Hardware;
			}
			set
			{
				m_Hardware = value;
			}
		}

		public uint HardwareVersion
		{
			get
			{
				return m_HardwareVersion;
			}
			set
			{
				m_HardwareVersion = value;
			}
		}

		public string Firmware
		{
			get
			{
				return m_Firmware;
			}
			set
			{
				m_Firmware = value;
			}
		}

		public string FirmwareVersion
		{
			get
			{
				return m_FirmwareVersion;
			}
			set
			{
				m_FirmwareVersion = value;
			}
		}

		public string Ip
		{
			get
			{
				return m_Ip;
			}
			set
			{
				m_Ip = value;
			}
		}

		public string Nombre
		{
			get
			{
				return m_Nombre;
			}
			set
			{
				m_Nombre = value;
			}
		}

		public string Estado
		{
			get
			{
				return m_Estado;
			}
			set
			{
				m_Estado = value;
			}
		}

		public uint NumSerie
		{
			get
			{
				return m_NumSerie;
			}
			set
			{
				m_NumSerie = value;
			}
		}
	}
}
