Imports System.Drawing.Drawing2D

''' <summary>
''' Holds only Shared state, with defaults set by the field initializers. A change through any
''' property is seen by every diagram in the application domain, and nothing here locks
''' concurrent access.
''' </summary>
Public Class Preferencias

    'Colores generales
    Private Shared m_ColorSelector As Color = Color.Black
    ''' <summary>
    ''' Default background for the parameterless GetColorSelectorImpresion. Together with the
    ''' Black selector, it gives a print grid of (183, 183, 183).
    ''' </summary>
    Private Shared m_ColorFondo As Color = Color.WhiteSmoke
    Private Shared m_ColorGrafico As Color = Color.White

    '''' <summary>
    ''' Mesh color when displayed on screen
    ''' </summary>
    Public Shared Property ColorSelector() As Color
        Get
            Return m_ColorSelector
        End Get
        Set(value As Color)
            ' Changes both the on-screen grid colour and the blended print and translucent
            ' colours derived from it.
            m_ColorSelector = value
        End Set
    End Property

    ''' <summary>
    ''' Gets mesh color for the current background color
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetColorSelectorImpresion() As Color
        ' Reads the background through ColorFondo, so setting ColorFondo changes the print
        ' grid colour returned here. The selector alpha is ignored.
        Dim R, G, B As Integer

        ' The blend weights 192 and 64 sum to 256, so the shift right by 8 divides by 256 and
        ' the result is three quarters background plus one quarter selector. The shift
        ' truncates rather than rounds. With the defaults, WhiteSmoke (245) and Black (0) give
        ' 245 * 192 = 47040, and 47040 >> 8 = 183, so the print grid is (183, 183, 183).
        R = ColorFondo.R * 192 + m_ColorSelector.R * 64
        G = ColorFondo.G * 192 + m_ColorSelector.G * 64
        B = ColorFondo.B * 192 + m_ColorSelector.B * 64
        R = R >> 8
        G = G >> 8
        B = B >> 8
        ' The largest sum is 255 * 256 = 65280, which shifts down to 255, so the And &HFF mask
        ' never changes a value. The three-argument FromArgb makes the result fully opaque,
        ' whatever alpha either input colour had.
        Dim resultado As Color = Color.FromArgb(R And &HFF, G And &HFF, B And &HFF)

        Return resultado
    End Function

    ''' <summary>
    ''' Gets mesh color for a given background color
    ''' </summary>
    ''' <param name="Fondo"></param>
    ''' <returns></returns>
    Public Shared Function GetColorSelectorImpresion(Fondo As Color) As Color
        Dim R, G, B As Integer

        ' Same 3/4 background, 1/4 selector blend as the parameterless overload, but with the
        ' caller's background. The selector still comes from the shared field. For example,
        ' Fondo = White (255) with a Black selector gives 255 * 192 >> 8 = 191.
        R = Fondo.R * 192 + m_ColorSelector.R * 64
        G = Fondo.G * 192 + m_ColorSelector.G * 64
        B = Fondo.B * 192 + m_ColorSelector.B * 64
        R = R >> 8
        G = G >> 8
        B = B >> 8
        Dim resultado As Color = Color.FromArgb(R And &HFF, G And &HFF, B And &HFF)

        Return resultado
    End Function

    ''' <summary>
    ''' Gets mesh translucid color
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetColorSelectorTransparente() As Color
        ' Alpha 64 out of 255 gives roughly 25% opacity. The selector's RGB is kept and its
        ' own alpha is replaced.
        Return Color.FromArgb(64, m_ColorSelector.R, m_ColorSelector.G, m_ColorSelector.B)
    End Function


#Region "Preferencias de los cursores"
    'Preferencias de los cursores
    Private Shared m_ColorCursorPpal As Color = Color.Red
    Private Shared m_ColorCursorSecd As Color = Color.Blue
    Private Shared m_ColorCursorPerd As Color = Color.Green

    ''' <summary>
    ''' Gets or sets active cursor color
    ''' </summary>
    Public Shared Property ColorCursorPpal() As Color
        Get
            Return m_ColorCursorPpal
        End Get
        Set(value As Color)
            m_ColorCursorPpal = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets secondary cursor color
    ''' </summary>
    Public Shared Property ColorCursorSecd() As Color
        Get
            Return m_ColorCursorSecd
        End Get
        Set(value As Color)
            m_ColorCursorSecd = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets third cursor color
    ''' </summary>
    Public Shared Property ColorCursorPerd() As Color
        Get
            Return m_ColorCursorPerd
        End Get
        Set(value As Color)
            m_ColorCursorPerd = value
        End Set
    End Property

#End Region

#Region "Preferencias de los ejes"

    'Preferencias de los ejes
    Private Shared m_ColorEje As Color = Color.Black
    Private Shared m_ColorFuente As Color = Color.Black
    ''' <summary>
    ''' A single Font instance is shared by every caller.
    ''' </summary>
    Private Shared m_Fuente As New Font("Arial", 8)
    Private Shared m_ColorTrg As Color = Color.Black
    Private Shared m_ColorEjes As Color = Color.Black
    Private Shared m_EstiloDivisiones As DashStyle = DashStyle.Solid
    Private Shared m_EstiloCursorAux As DashStyle = DashStyle.Dot
    Private Shared m_EstiloCursor As DashStyle = DashStyle.Dash
    Private Shared m_ColorEjesDeMedicion As Color = Color.Gray
    Private Shared m_ColorDivisiones As Color = Color.Gray

    ''' <summary>
    ''' Gets or sets axes color
    ''' </summary>
    Public Shared Property ColorEjes() As Color
        Get
            Return m_ColorEjes
        End Get
        Set(value As Color)
            m_ColorEjes = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets axes scale lines color
    ''' </summary>
    Public Shared Property ColorEjesDeMedicion() As Color
        Get
            Return m_ColorEjesDeMedicion
        End Get
        Set(value As Color)
            m_ColorEjesDeMedicion = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets axes labels and tags color
    ''' </summary>
    Public Shared Property ColorTrg() As Color
        Get
            Return m_ColorTrg
        End Get
        Set(value As Color)
            m_ColorTrg = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets background color
    ''' </summary>
    Public Shared Property ColorFondo() As Color
        Get
            Return m_ColorFondo
        End Get
        Set(value As Color)
            m_ColorFondo = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets graph area color
    ''' </summary>
    Public Shared Property ColorGrafico() As Color
        Get
            Return m_ColorGrafico
        End Get
        Set(value As Color)
            m_ColorGrafico = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets axes color
    ''' </summary>
    Public Shared Property ColorEje() As Color
        Get
            Return m_ColorEje
        End Get
        Set(value As Color)
            m_ColorEje = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets font label color
    ''' </summary>
    Public Shared Property ColorFuente() As Color
        Get
            Return m_ColorFuente
        End Get
        Set(value As Color)
            m_ColorFuente = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets divisions color
    ''' </summary>
    Public Shared Property ColorDivisiones() As Color
        Get
            Return m_ColorDivisiones
        End Get
        Set(value As Color)
            m_ColorDivisiones = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets mesh line style
    ''' </summary>
    Public Shared Property EstiloDivisiones() As DashStyle
        Get
            Return m_EstiloDivisiones
        End Get
        Set(value As DashStyle)
            m_EstiloDivisiones = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets active cursor line style
    ''' </summary>
    Public Shared Property EstiloCursor() As DashStyle
        Get
            Return m_EstiloCursor
        End Get
        Set(value As DashStyle)
            m_EstiloCursor = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets auxiliary cursors line style
    ''' </summary>
    Public Shared Property EstiloCursorAux() As DashStyle
        Get
            Return m_EstiloCursorAux
        End Get
        Set(value As DashStyle)
            m_EstiloCursorAux = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets label font
    ''' </summary>
    Public Shared Property Fuente() As Font
        Get
            Return m_Fuente
        End Get
        Set(value As Font)
            ' Only the reference is replaced. The previous Font object is left as it was.
            m_Fuente = value
        End Set
    End Property

#End Region

#Region "Preferencias de diagrama"

    'Preferencias de los diagramas
    Private Shared m_ColorFdo As Color = Color.Blue
    Private Shared m_ColorFdoBold As Color = Color.DarkBlue
    Private Shared m_FdoDivisionesX As Integer = 8
    Private Shared m_FdoDivisionesY As Integer = 8


    ''' <summary>
    ''' Gets or sets fundamental diagram line color
    ''' </summary>
    Public Shared Property ColorFdo() As Color
        Get
            Return m_ColorFdo
        End Get
        Set(value As Color)
            m_ColorFdo = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets fundamental diagram bold line color
    ''' </summary>
    Public Shared Property ColorFdoBold() As Color
        Get
            Return m_ColorFdoBold
        End Get
        Set(value As Color)
            m_ColorFdoBold = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets maximum horizontal divisions
    ''' </summary>
    Public Shared Property FdoDivisionesX() As Integer
        Get
            Return m_FdoDivisionesX
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10. For example, 15 becomes 10, while 0 or any negative
            ' value becomes 2. The initial value 8 is set on the field directly, not through
            ' this setter.
            m_FdoDivisionesX = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets maximum vertical divisions 
    ''' </summary>
    Public Shared Property FdoDivisionesY() As Integer
        Get
            Return m_FdoDivisionesY
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10, the same as FdoDivisionesX.
            m_FdoDivisionesY = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

    Private Shared m_ColorEsp As Color = Color.Blue
    Private Shared m_ColorEspBold As Color = Color.DarkBlue
    ''' <summary>
    ''' The three-argument FromArgb gives an opaque colour.
    ''' </summary>
    Private Shared m_ColorRef As Color = Color.FromArgb(51, 182, 121)
    Private Shared m_ColorCursorArm As Color = Color.Green
    Private Shared m_ColorCursorBandas As Color = Color.Magenta
    Private Shared m_ColorCursorPicos As Color = Color.Red
    Private Shared m_ColorEtiquetas As Color = Color.Green
    Private Shared m_EspDivisionesX As Integer = 8
    Private Shared m_EspDivisionesY As Integer = 8

    ''' <summary>
    ''' Gets or sets spectrum line color
    ''' </summary>
    Public Shared Property ColorEsp() As Color
        Get
            Return m_ColorEsp
        End Get
        Set(value As Color)
            m_ColorEsp = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets spectrum line bold color
    ''' </summary>
    Public Shared Property ColorEspBold() As Color
        Get
            Return m_ColorEspBold
        End Get
        Set(value As Color)
            m_ColorEspBold = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets mean profile color
    ''' </summary>
    Public Shared Property ColorRef() As Color
        Get
            Return m_ColorRef
        End Get
        Set(value As Color)
            m_ColorRef = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets metric arms color
    ''' </summary>
    Public Shared Property ColorCursorArm() As Color
        Get
            Return m_ColorCursorArm
        End Get
        Set(value As Color)
            m_ColorCursorArm = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets band's cursor color
    ''' </summary>
    Public Shared Property ColorCursorBandas() As Color
        Get
            Return m_ColorCursorBandas
        End Get
        Set(value As Color)
            m_ColorCursorBandas = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets peak cursor color
    ''' </summary>
    Public Shared Property ColorCursorPicos() As Color
        Get
            Return m_ColorCursorPicos
        End Get
        Set(value As Color)
            m_ColorCursorPicos = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets labels color
    ''' </summary>
    Public Shared Property ColorEtiquetas() As Color
        Get
            Return m_ColorEtiquetas
        End Get
        Set(value As Color)
            m_ColorEtiquetas = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets maximum horizontal divisions on the spectra
    ''' </summary>
    Public Shared Property EspDivisionesX() As Integer
        Get
            Return m_EspDivisionesX
        End Get
        Set(value As Integer)
            ' Clamps the spectrum divisions to the range 2 to 10, the same way as the
            ' fundamental diagram.
            m_EspDivisionesX = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets maximum vertical divisions on the spectra
    ''' </summary>
    Public Shared Property EspDivisionesY() As Integer
        Get
            Return m_EspDivisionesY
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10, the same as EspDivisionesX.
            m_EspDivisionesY = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

#End Region

#Region "Preferencias de los trigramas"
    ''' <summary>
    ''' Each literal packs ARGB into one Integer with FF in the alpha byte, so all ten default
    ''' curve colours are opaque.
    ''' </summary>
    Private Shared m_ColorCurva As Color() = _
        { _
            Color.FromArgb(&HFF039BE5), _
            Color.FromArgb(&HFFD50000), _
            Color.FromArgb(&HFF33B679), _
            Color.FromArgb(&HFF3F51B5), _
            Color.FromArgb(&HFF8E24AA), _
            Color.FromArgb(&HFFF4511E), _
            Color.FromArgb(&HFF7986CB), _
            Color.FromArgb(&HFFE67C73), _
            Color.FromArgb(&HFF616161), _
            Color.FromArgb(&HFFF6BF26) _
        }

    Private Shared m_TrdDivisionesX As Integer = 10
    Private Shared m_TrdDivisionesY As Integer = 8

    ''' <summary>
    '''  Gets or sets curve colors on the trigrams
    ''' </summary>
    Public Shared Property ColorCurvas As Color()
        Get
            ' Returns the stored array itself, not a copy. Writing to an element therefore
            ' changes the shared curve colours for every caller.
            Return m_ColorCurva
        End Get
        Set(value As Color())
            ' Stores the given array reference as is. No length or Nothing check is made, so
            ' any code that indexes the colours by curve depends on what was assigned here.
            m_ColorCurva = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets maximum horizontal divisions on the trigrams
    ''' </summary>
    Public Shared Property TrdDivisionesX() As Integer
        Get
            Return m_TrdDivisionesX
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10. The default of 10 for the field sits at the upper
            ' limit.
            m_TrdDivisionesX = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets maximum vertical divisions on the trigrams
    ''' </summary>
    Public Shared Property TrdDivisionesY() As Integer
        Get
            Return m_TrdDivisionesY
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10, the same as TrdDivisionesX.
            m_TrdDivisionesY = Math.Max(2, Math.Min(10, value))
        End Set
    End Property


#End Region

#Region "Preferencias de cascada"
    Private Shared m_ColorCursor As Color = Color.Red
    ''' <summary>
    ''' The explicit alpha of 255 matches the first default entry of m_ColorCurva,
    ''' &amp;HFF039BE5.
    ''' </summary>
    Private Shared m_ColorEspectrosCascada As Color = Color.FromArgb(255, 3, 155, 229)
    ''' <summary>
    ''' The same RGB as the default m_ColorRef and as the third default curve colour. The
    ''' three-argument FromArgb makes it opaque.
    ''' </summary>
    Private Shared m_ColorEspectrosCascadaSeleccionado As Color = Color.FromArgb(51, 182, 121)
    Private Shared m_CasDivisionesX As Integer = 10
    Private Shared m_CasDivisionesY As Integer = 10

    ''' <summary>
    ''' Gets or sets active cursor color
    ''' </summary>
    Public Shared Property ColorCursor() As Color
        Get
            Return m_ColorCursor
        End Get
        Set(value As Color)
            m_ColorCursor = value
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets color of not selected spectra for display onto cascade diagrams
    ''' </summary>
    Public Shared Property ColorEspectrosCascada() As Color
        Get
            Return m_ColorEspectrosCascada
        End Get
        Set(value As Color)
            m_ColorEspectrosCascada = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets color of selected spectra for display onto cascade diagrams
    ''' </summary>
    Public Shared Property ColorEspectrosCascadaSeleccionado() As Color
        Get
            Return m_ColorEspectrosCascadaSeleccionado
        End Get
        Set(value As Color)
            m_ColorEspectrosCascadaSeleccionado = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets maximum horizontal divisions on the cascade diagrams
    ''' </summary>
    Public Shared Property CasDivisionesX() As Integer
        Get
            Return m_CasDivisionesX
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10. Both cascade defaults are already at the upper
            ' limit of 10.
            m_CasDivisionesX = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets maximum vertical divisions on the cascade diagrams
    ''' </summary>
    Public Shared Property CasDivisionesY() As Integer
        Get
            Return m_CasDivisionesY
        End Get
        Set(value As Integer)
            ' Clamps to the range 2 to 10, the same as CasDivisionesX.
            m_CasDivisionesY = Math.Max(2, Math.Min(10, value))
        End Set
    End Property

#End Region


End Class
