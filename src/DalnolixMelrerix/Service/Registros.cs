using System.Runtime.InteropServices;

namespace Dalnolix.Melrerix.Service
{
    /// <summary>
    /// The analyser's conversion register: the sampling rate, then the factor that turns a 24-bit
    /// sample into units, for each channel and each of the variables Aceleracion, Velocidad,
    /// Desplazamiento and Envolvente (index Canal * 4 + Variable).
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = 132)]
    public unsafe struct StrVspFdoK
    {
        [FieldOffset(0)] public float FrecuenciaDeMuestreo;
        [FieldOffset(4)] public fixed float KConv[32];
    }

    /// <summary>
    /// The analyser's live register image, laid out at the byte offsets VspService reads.
    /// </summary>
    [StructLayout(LayoutKind.Explicit, Size = 496)]
    public unsafe struct StrVspVariables
    {
        [FieldOffset(0)] public byte VinValido;
        [FieldOffset(4)] public float Vin;
        [FieldOffset(8)] public byte TrgRpmValido;
        [FieldOffset(12)] public float TrgRpm;
        [FieldOffset(16)] public fixed int TipoDeSensor[8];
        [FieldOffset(48)] public fixed byte Ready[8];
        [FieldOffset(56)] public fixed byte BiasValido[8];
        [FieldOffset(64)] public fixed float Bias[8];
        [FieldOffset(96)] public fixed byte VariableValida[80];
        [FieldOffset(176)] public fixed float Variable[80];
    }
}
