Imports System.Runtime.InteropServices

''' <summary>
''' The records of a route file. Ruta, Maquina, Punto and Analisis are written and read as fixed
''' sequential layouts (Marshal.SizeOf), so names are fixed-length strings and dates are kept as
''' ticks. Links between records are indexes into the lists of VcrFile.
''' </summary>
Namespace Global.Dalnolix.VCR.Entities

    Public Class VcrFile
        Public Enum ETipoDeArchivo
            VCR
            VCD
        End Enum

        Public Rutas As New List(Of Ruta)
        Public Maquinas As New List(Of Maquina)
        Public Puntos As New List(Of Punto)
        Public Analisis As New List(Of AnalisisData)
        Public TipoDeArchivo As ETipoDeArchivo
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Pack:=1)>
    Public Class Ruta
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public Nombre As String = ""
        ''' <summary>Index of the route's first machine.</summary>
        Public Maquinas As Integer
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Pack:=1)>
    Public Class Maquina
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public Nombre As String = ""
        ''' <summary>Index of the machine's route.</summary>
        Public Ruta As Integer
        ''' <summary>Index of the machine's first point.</summary>
        Public Punto As Integer
    End Class

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Pack:=1)>
    Public Class Punto
        Public Enum ESensor
            Acelerometro
            Corriente
            Velocidad
        End Enum

        Public Enum EDireccion
            Vertical
            Horizontal
            Axial
        End Enum

        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public Nombre As String = ""
        Public Numero As Integer
        Public Sensor As ESensor
        Public Direccion As EDireccion
        ''' <summary>Index of the point's machine.</summary>
        Public Maquina As Integer
        ''' <summary>Index of the point's first analysis.</summary>
        Public Analisis As Integer
        ''' <summary>Readings; a negative value means none.</summary>
        Public MedicionAceleracion As Single = -1.0F
        Public MedicionVelocidad As Single = -1.0F
        Public MedicionDesplazamiento As Single = -1.0F
        Public MedicionEnvolvente As Single = -1.0F
        Private m_Fecha As Long
        <MarshalAs(UnmanagedType.U1)> Private m_MedicionRealizada As Boolean

        ''' <summary>Setting the date records the point as measured.</summary>
        Public Property Fecha As Date
            Get
                Return New Date(m_Fecha)
            End Get
            Set(ByVal value As Date)
                m_Fecha = value.Ticks
                m_MedicionRealizada = True
            End Set
        End Property

        Public ReadOnly Property MedicionRealizada As Boolean
            Get
                Return m_MedicionRealizada
            End Get
        End Property

        Public Sub SetMedicionNoRealizada()
            m_Fecha = 0
            m_MedicionRealizada = False
            MedicionAceleracion = -1.0F
            MedicionVelocidad = -1.0F
            MedicionDesplazamiento = -1.0F
            MedicionEnvolvente = -1.0F
        End Sub
    End Class

    <StructLayout(LayoutKind.Sequential, Pack:=1)>
    Public Class Analisis
        Public Enum ETipoDeAnalisis
            Espectro
            FormaDeOnda
        End Enum

        Public Enum EVariable
            Aceleracion
            Velocidad
            Desplazamiento
            Envolvente
        End Enum

        Public Tipo As ETipoDeAnalisis
        ''' <summary>Index of the analysis' point.</summary>
        Public Punto As Integer
        Public Variable As EVariable
        Public Frecuencia As Integer
        ''' <summary>Lines of a spectrum, samples of a waveform.</summary>
        Public Cantidad As Integer
        Public Promedios As Integer
        Public KC As Single
        Private m_Fecha As Long
        <MarshalAs(UnmanagedType.U1)> Private m_MedicionRealizada As Boolean

        ''' <summary>Setting the date records the analysis as measured.</summary>
        Public Property Fecha As Date
            Get
                Return New Date(m_Fecha)
            End Get
            Set(ByVal value As Date)
                m_Fecha = value.Ticks
                m_MedicionRealizada = True
            End Set
        End Property

        Public ReadOnly Property MedicionRealizada As Boolean
            Get
                Return m_MedicionRealizada
            End Get
        End Property
    End Class

    ''' <summary>An analysis with its samples (Nothing while not measured).</summary>
    Public Class AnalisisData
        Public Anl As Analisis
        Public Datos As ClsWord24.Word24()

        Public Sub New(ByVal Anl As Analisis)
            Me.Anl = Anl
        End Sub
    End Class

End Namespace

Namespace Global.Dalnolix.VCR

    Public Class ClsWord24
        ''' <summary>A 24-bit sample as three bytes, from high to low.</summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)>
        Public Structure Word24
            Public h As Byte
            Public m As Byte
            Public l As Byte
        End Structure
    End Class

End Namespace
