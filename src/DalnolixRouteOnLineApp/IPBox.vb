' Provides an IPv4 entry control built from four IPFieldBox text boxes, each holding one byte
' clamped to its own Minimo..Maximo range (0 to 255 by default). Each field filters keys in
' KeyDown and KeyPress. Navigation keys, a full field or a typed period raise events that IPBox
' handles by moving focus to the neighbouring field; m_FocusFlag is cleared around these internal
' hops so they neither select all text nor raise the control's LostFocus. Focus runs TB_IP3,
' TB_IP2, TB_IP1, TB_IP0. IpAddr packs TB_IP3 into the low byte and TB_IP0 into the high byte, and
' its setter wraps the writes in BeginInit/EndInit so they don't trigger navigation.
Imports System.ComponentModel

''' <summary>
''' This control accepts valid IP and Masks values.
''' </summary>
Friend Class IPBox

    ''' <summary>
    ''' One byte field: it rejects non-digit keys, clamps its parsed value to Minimo..Maximo, and
    ''' tells the parent IPBox through events when focus should move or a value was rejected.
    ''' </summary>
    Private Class IPFieldBox
        Inherits TextBox
        Implements ISupportInitialize

#Region " valores de tipo válido para edición "

        ''' <summary>
        ''' Compared in TextChanged only after both range checks, so it matters only when set inside
        ''' Minimo..Maximo; the default -1 is below the default Minimo 0 and is reported as out of
        ''' range instead.
        ''' </summary>
        Private m_Invalido As Integer = -1
        Private m_Minimo As Integer = 0
        Private m_Maximo As Integer = 255
        ''' <summary>
        ''' Set in KeyDown and read in the KeyPress that follows, because KeyPress has the typed
        ''' character but not the key code and modifiers.
        ''' </summary>
        Private m_ValidKeyDown As Boolean
        ''' <summary>
        ''' Cleared around programmatic text changes so they raise no navigation events. The
        ''' TextChanged call that accepts the new text sets it back to True.
        ''' </summary>
        Private m_UsrChange As Boolean = True
#End Region

#Region " declaraciones de eventos "

        ''' <summary>
        ''' SelectAll selects the whole target field so typing replaces it, otherwise the caret is
        ''' placed. Delete asks the previous field to drop its last character, as Backspace does
        ''' across a field boundary.
        ''' </summary>
        Public Delegate Sub NextIPFieldBoxEventHandler(ByVal SelectAll As Boolean)
        Public Delegate Sub PreviousIPFieldBoxEventHandler(ByVal Delete As Boolean, ByVal SelectAll As Boolean)
        Public Delegate Sub GoHomeEventHandler()
        Public Delegate Sub GoEndEventHandler()
        Public Delegate Sub OnFieldOutOfRangeEventHandler(ByVal Minimo As Integer, ByVal Maximo As Integer)
        Public Delegate Sub OnFieldInvalidEventHandler(ByVal Value As Integer)

#End Region

#Region " evento de pase al siguiente campo "

        Public Event NextIPFieldBox As NextIPFieldBoxEventHandler
        Public Event PreviousIPFieldBox As PreviousIPFieldBoxEventHandler
        Public Event GoHome As GoHomeEventHandler
        Public Event GoEnd As GoEndEventHandler
        Public Event OnFieldOutOfRange As OnFieldOutOfRangeEventHandler
        Public Event OnFieldInvalid As OnFieldInvalidEventHandler

#End Region

#Region " validación de teclas pulsadas "

        ''' <summary>
        ''' Allows Back, Delete, digits from both key rows (the top row without Shift, which types
        ''' symbols), and Ctrl+C/V/X so clipboard shortcuts keep working. Pasted content is not
        ''' checked here; TextChanged's parse deals with it.
        ''' </summary>
        Private Function IsValidKey(ByVal Key As Keys, ByVal Modificador As Keys) As Boolean

            ' Back must pass here, or KeyPress would swallow its character and Backspace would not
            ' erase within the field.
            If Key = Windows.Forms.Keys.Back Then Return True
            If Key = Windows.Forms.Keys.Delete Then Return True

            ' The whole modifier set is compared, so Shift+digit, which types a symbol, is
            ' refused, while Ctrl+digit passes.
            If Key >= Windows.Forms.Keys.D0 AndAlso Key <= Windows.Forms.Keys.D9 AndAlso Modificador <> Windows.Forms.Keys.Shift Then Return True
            If Key >= Windows.Forms.Keys.NumPad0 AndAlso Key <= Windows.Forms.Keys.NumPad9 Then Return True

            ' Only Ctrl with no other modifier enables clipboard shortcuts; e.g. Ctrl+Shift+V is
            ' refused.
            If Modificador = Windows.Forms.Keys.Control Then
                If Key = Keys.C Then Return True
                If Key = Keys.V Then Return True
                If Key = Keys.X Then Return True
            End If

            Return False

        End Function

        Private Sub IPFieldBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
            ' The validity check runs before CederFoco; a period or space is invalid, so its
            ' character is suppressed in KeyPress while CederFoco may still advance focus.
            m_ValidKeyDown = Me.IsValidKey(e.KeyCode, e.Modifiers)
            Me.CederFoco(e.KeyCode, e.Modifiers)
        End Sub

        Private Sub IPFieldBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
            ' Arrow, Home and End produce no KeyPress, so this only affects character keys.
            e.Handled = Not m_ValidKeyDown
        End Sub

#End Region

#Region " ceder el foco "

        ''' <summary>
        ''' Turns navigation keys into events for the parent, all gated by m_UsrChange.
        ''' </summary>
        Private Sub CederFoco(ByVal Key As Keys, ByVal Modificador As Keys)

            ' A separator advances only when the field has text, nothing is selected and the caret
            ' is past the start. E.g. "19" with the caret at 2 advances with everything selected,
            ' while an empty field keeps focus.
            If Key = Windows.Forms.Keys.OemPeriod OrElse Key = Windows.Forms.Keys.Decimal OrElse Key = Windows.Forms.Keys.Space Then
                If Me.TextLength > 0 And Me.SelectionLength = 0 And Me.SelectionStart > 0 Then
                    If m_UsrChange Then RaiseEvent NextIPFieldBox(True)
                End If
            ElseIf Key = Windows.Forms.Keys.Left Or Key = Windows.Forms.Keys.Up Then
                If Modificador = Windows.Forms.Keys.Control Then
                    If m_UsrChange Then RaiseEvent PreviousIPFieldBox(False, True)
                ElseIf Me.SelectionLength = 0 AndAlso Me.SelectionStart = 0 Then
                    If m_UsrChange Then RaiseEvent PreviousIPFieldBox(False, False)
                End If
            ElseIf Key = Windows.Forms.Keys.Right Or Key = Windows.Forms.Keys.Down Then
                If Modificador = Windows.Forms.Keys.Control Then
                    If m_UsrChange Then RaiseEvent NextIPFieldBox(True)
                ElseIf Me.SelectionLength = 0 AndAlso Me.SelectionStart = Me.TextLength Then
                    If m_UsrChange Then RaiseEvent NextIPFieldBox(False)
                End If
            ElseIf Key = Windows.Forms.Keys.Back Then
                ' Backspace at position 0 with no selection cannot erase here, so it deletes from
                ' the end of the previous field instead.
                If Me.SelectionStart = 0 AndAlso Me.SelectionLength = 0 Then
                    If m_UsrChange Then RaiseEvent PreviousIPFieldBox(True, False)
                End If
            ElseIf Key = Windows.Forms.Keys.Home Then
                If m_UsrChange Then RaiseEvent GoHome()
            ElseIf Key = Windows.Forms.Keys.End Then
                If m_UsrChange Then RaiseEvent GoEnd()
            End If

        End Sub

        Private Sub IPFieldBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
            Try
                If Me.TextLength > 0 Then
                    ' Invariant culture keeps digit parsing independent of the user's locale. Text
                    ' that won't parse, such as pasted letters or too many digits for Integer,
                    ' lands in the Catch.
                    Dim val As Integer = Integer.Parse(Me.Text, Globalization.CultureInfo.InvariantCulture)

                    If val < m_Minimo Then
                        ' The flag is cleared before writing Text because the write re-enters this
                        ' handler. That inner call takes the valid branch, skips auto-advance, and
                        ' resets the flag.
                        m_UsrChange = False
                        Me.Text = m_Minimo.ToString(Globalization.CultureInfo.InvariantCulture)
                        Me.SelectionStart = 0
                        Me.SelectionLength = 0
                        ' Example with the defaults: pasting "300" becomes "255" with the caret at
                        ' the start, then the range message appears.
                        RaiseEvent OnFieldOutOfRange(m_Minimo, m_Maximo)
                    ElseIf val > m_Maximo Then
                        m_UsrChange = False
                        Me.Text = m_Maximo.ToString(Globalization.CultureInfo.InvariantCulture)
                        Me.SelectionStart = 0
                        Me.SelectionLength = 0
                        RaiseEvent OnFieldOutOfRange(m_Minimo, m_Maximo)
                    ElseIf val = m_Invalido Then
                        m_UsrChange = False
                        Me.Text = m_Minimo.ToString(Globalization.CultureInfo.InvariantCulture)
                        Me.SelectionStart = 0
                        Me.SelectionLength = 0
                        RaiseEvent OnFieldInvalid(m_Invalido)
                    Else
                        ' Auto-advance when the field is full. E.g. with MaxLength 3, typing the
                        ' third digit of "192" moves to the next field with its text selected.
                        If Me.Text.Length = Me.MaxLength Then
                            If m_UsrChange Then RaiseEvent NextIPFieldBox(True)
                        End If
                        m_UsrChange = True
                    End If

                End If
            Catch ex As Exception
                ' Unparseable text gets the range message but is left in the field unchanged.
                RaiseEvent OnFieldOutOfRange(m_Minimo, m_Maximo)
            End Try

        End Sub

#End Region

#Region " propiedades "

        ''' <summary>
        ''' Value no aceptable en este campo
        ''' </summary>
        Public Property Invalido() As Integer
            Get
                Return m_Invalido
            End Get
            Set(ByVal Value As Integer)
                m_Invalido = Value
            End Set
        End Property

        ''' <summary>
        '''  Valor mínimo
        ''' </summary>
        Public Property Minimo() As Integer
            Get
                Return m_Minimo
            End Get
            Set(ByVal Value As Integer)
                m_Minimo = Value
            End Set
        End Property

        ''' <summary>
        '''  Valor maximo
        ''' </summary>
        Public Property Maximo() As Integer
            Get
                Return m_Maximo
            End Get
            Set(ByVal Value As Integer)
                m_Maximo = Value
            End Set
        End Property

        ''' <summary>
        ''' Valor del campo válido
        ''' </summary>
        Public ReadOnly Property ValidValue() As Boolean
            Get
                ' Rejects empty text and any non-digit character before converting. Char.IsDigit
                ' also accepts non-ASCII digits, so those fall through to the Catch below.
                If Me.Text Is Nothing Then Return False
                If Me.Text.Length = 0 Then Return False

                For Each d As Char In Me.Text
                    If Char.IsDigit(d) = False Then Return False
                Next

                Try
                    ' Convert.ToInt32 throws on overflow, e.g. a pasted eleven-digit string, which
                    ' yields False. Invalido is not consulted here, only the range.
                    Dim val As Integer = Convert.ToInt32(Me.Text)
                    If val > m_Maximo Then Return False
                    If val < m_Minimo Then Return False
                    Return True
                Catch ex As Exception
                    Return False
                End Try

            End Get
        End Property

        ''' <summary>
        ''' valor del campo
        ''' </summary>
        Public ReadOnly Property Value() As UInt32
            Get
                ' Throws on empty or non-numeric text, so callers check ValidValue first, as
                ' IpAddr does.
                Return CUInt(Convert.ToInt32(Me.Text))
            End Get
        End Property

#End Region

#Region " ISupportInitialize "

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            ' Suppresses navigation events while the owner writes Text programmatically; EndInit
            ' re-enables them.
            m_UsrChange = False
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            m_UsrChange = True
        End Sub

#End Region

    End Class

#Region " Declaraciones "

    ''' <summary>
    ''' True except during the Focus calls that move between fields, so GotFocus and LostFocus can
    ''' tell user focus changes from internal hops.
    ''' </summary>
    Private m_FocusFlag As Boolean = True

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Constructor normal
    ''' </summary>
    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        MyBase.TabStop = False

        ' Painting happens in one buffered pass, which lets IPBox_Paint draw the dots without
        ' flicker.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)

    End Sub

#End Region

#Region " dibujar el control "

    Private Sub IPBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
    End Sub

#End Region

#Region " Propiedades  Eventos del TextBox padre "

    Private Sub IPBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Focus given to the control itself is forwarded to the first field.
        Me.TB_IP3.Focus()
    End Sub

    ''' <summary>
    ''' obtener la selección
    ''' </summary>
    Private Sub TB_IP3_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_IP3.GotFocus
        ' Selecting everything only on user-driven entry lets the internal navigation handlers set
        ' their own caret or selection instead.
        If m_FocusFlag Then
            Me.TB_IP3.SelectionStart = 0
            Me.TB_IP3.SelectionLength = Me.TB_IP3.TextLength
        End If
    End Sub

    ''' <summary>
    ''' Accept TAB key
    ''' </summary>
    Public Shadows Property TabStop() As Boolean
        Get
            Return Me.TB_IP3.TabStop
        End Get
        Set(ByVal Value As Boolean)
            Me.TB_IP3.TabStop = Value
        End Set
    End Property

    ''' <summary>
    ''' pérdida del foco ?
    ''' </summary>
    Private Sub TB_IP3210_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TB_IP3.LostFocus, TB_IP2.LostFocus, TB_IP1.LostFocus, TB_IP0.LostFocus
        ' Raises the control's LostFocus only when a field loses focus outside the internal hops,
        ' e.g. when the user tabs or clicks elsewhere.
        If m_FocusFlag Then
            MyBase.OnLostFocus(e)
        End If
    End Sub

    Private Sub TB_IP3_NextIPFieldBox(ByVal SelectAll As Boolean) Handles TB_IP3.NextIPFieldBox
        ' Order matters: the flag must be False during Focus, so the leaving field's LostFocus
        ' stays internal. It is True again before the selection is set.
        m_FocusFlag = False
        Me.TB_IP2.Focus()
        m_FocusFlag = True
        ' Without select-all, the caret goes to the start, matching a Right arrow pressed at the
        ' end of the previous field.
        Me.TB_IP2.SelectionStart = 0
        If SelectAll Then
            Me.TB_IP2.SelectionLength = Me.TB_IP2.TextLength
        Else
            Me.TB_IP2.SelectionLength = 0
        End If
    End Sub

    Private Sub TB_IP2_NextIPFieldBox(ByVal SelectAll As Boolean) Handles TB_IP2.NextIPFieldBox
        m_FocusFlag = False
        Me.TB_IP1.Focus()
        m_FocusFlag = True
        Me.TB_IP1.SelectionStart = 0
        If SelectAll Then
            Me.TB_IP1.SelectionLength = Me.TB_IP1.TextLength
        Else
            Me.TB_IP1.SelectionLength = 0
        End If
    End Sub

    Private Sub TB_IP1_NextIPFieldBox(ByVal SelectAll As Boolean) Handles TB_IP1.NextIPFieldBox
        m_FocusFlag = False
        Me.TB_IP0.Focus()
        m_FocusFlag = True
        Me.TB_IP0.SelectionStart = 0
        If SelectAll Then
            Me.TB_IP0.SelectionLength = Me.TB_IP0.TextLength
        Else
            Me.TB_IP0.SelectionLength = 0
        End If
    End Sub

    Private Sub TB_IP0_PreviousIPFieldBox(ByVal Delete As Boolean, ByVal SelectAll As Boolean) Handles TB_IP0.PreviousIPFieldBox
        m_FocusFlag = False
        Me.TB_IP1.Focus()
        m_FocusFlag = True
        ' Backspace case. E.g. TB_IP1 "16" becomes "1" with the caret after it; an empty field
        ' just gets the caret at 0.
        If Delete Then
            If Me.TB_IP1.TextLength > 0 Then
                Me.TB_IP1.Text = Me.TB_IP1.Text.Substring(0, Me.TB_IP1.TextLength - 1)
                Me.TB_IP1.SelectionStart = Me.TB_IP1.TextLength
                Me.TB_IP1.SelectionLength = 0
            Else
                Me.TB_IP1.SelectionStart = 0
                Me.TB_IP1.SelectionLength = 0
            End If
        Else
            ' Ctrl+Left selects the whole previous field; a plain Left at position 0 puts the
            ' caret at its end.
            If SelectAll Then
                Me.TB_IP1.SelectionStart = 0
                Me.TB_IP1.SelectionLength = Me.TB_IP1.TextLength
            Else
                Me.TB_IP1.SelectionStart = Me.TB_IP1.TextLength
                Me.TB_IP1.SelectionLength = 0
            End If
        End If
    End Sub

    Private Sub TB_IP1_PreviousIPFieldBox(ByVal Delete As Boolean, ByVal SelectAll As Boolean) Handles TB_IP1.PreviousIPFieldBox
        m_FocusFlag = False
        Me.TB_IP2.Focus()
        m_FocusFlag = True
        If Delete Then
            If Me.TB_IP2.TextLength > 0 Then
                Me.TB_IP2.Text = Me.TB_IP2.Text.Substring(0, Me.TB_IP2.TextLength - 1)
                Me.TB_IP2.SelectionStart = Me.TB_IP2.TextLength
                Me.TB_IP2.SelectionLength = 0
            Else
                Me.TB_IP2.SelectionStart = 0
                Me.TB_IP2.SelectionLength = 0
            End If
        Else
            If SelectAll Then
                Me.TB_IP2.SelectionStart = 0
                Me.TB_IP2.SelectionLength = Me.TB_IP2.TextLength
            Else
                Me.TB_IP2.SelectionStart = Me.TB_IP2.TextLength
                Me.TB_IP2.SelectionLength = 0
            End If
        End If

    End Sub

    Private Sub TB_IP2_PreviousIPFieldBox(ByVal Delete As Boolean, ByVal SelectAll As Boolean) Handles TB_IP2.PreviousIPFieldBox
        m_FocusFlag = False
        Me.TB_IP3.Focus()
        m_FocusFlag = True
        If Delete Then
            If Me.TB_IP3.TextLength > 0 Then
                Me.TB_IP3.Text = Me.TB_IP3.Text.Substring(0, Me.TB_IP3.TextLength - 1)
                Me.TB_IP3.SelectionStart = Me.TB_IP3.TextLength
                Me.TB_IP3.SelectionLength = 0
            Else
                Me.TB_IP3.SelectionStart = 0
                Me.TB_IP3.SelectionLength = 0
            End If
        Else
            If SelectAll Then
                Me.TB_IP3.SelectionStart = 0
                Me.TB_IP3.SelectionLength = Me.TB_IP3.TextLength
            Else
                Me.TB_IP3.SelectionStart = Me.TB_IP3.TextLength
                Me.TB_IP3.SelectionLength = 0
            End If
        End If
    End Sub

#End Region

#Region " Movimiento por campos "

    ''' <summary>
    ''' Home jumps to the start of the first field. TB_IP3 has no handler here, so Home there only
    ''' does the TextBox's own caret move.
    ''' </summary>
    Private Sub TB_IP012_GoHome() Handles TB_IP0.GoHome, TB_IP1.GoHome, TB_IP2.GoHome
        m_FocusFlag = False
        Me.TB_IP3.Focus()
        m_FocusFlag = True
        Me.TB_IP3.SelectionStart = 0
        Me.TB_IP3.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' End jumps to the end of the last field. TB_IP0 is not wired, so End there stays within the
    ''' field.
    ''' </summary>
    Private Sub TB_IP123_GoEnd() Handles TB_IP1.GoEnd, TB_IP2.GoEnd, TB_IP3.GoEnd
        m_FocusFlag = False
        Me.TB_IP0.Focus()
        m_FocusFlag = True
        Me.TB_IP0.SelectionStart = Me.TB_IP0.TextLength
        Me.TB_IP0.SelectionLength = 0
    End Sub

#End Region

#Region " Control usado como entrada o salida "

    ''' <summary>
    ''' error de validación, el valor debe estar comprendido entre el mínimo y el máximo
    ''' </summary>
    Private Sub TB_IP_OnFieldOutOfRange(ByVal Minimo As Integer, ByVal Maximo As Integer) Handles TB_IP3.OnFieldOutOfRange, TB_IP2.OnFieldOutOfRange, TB_IP1.OnFieldOutOfRange, TB_IP0.OnFieldOutOfRange
        ' The bounds come from the field that raised the event, so each field reports its own
        ' range, titled with AppService.Name.
        MsgBox("El valor del campo debe estar comprendido entre " & Minimo.ToString & " y " & Maximo.ToString, CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), AppService.Name)
    End Sub

    ''' <summary>
    ''' error de validación, dirección localhost
    ''' </summary>
    Private Sub TB_IP3_OnFieldInvalid(ByVal Value As Integer) Handles TB_IP3.OnFieldInvalid
        ' Only TB_IP3 has a handler for OnFieldInvalid; the other fields raise it without a
        ' message.
        MsgBox("Las direcciones IP no pueden comenzar con 127", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, MsgBoxStyle), AppService.Name)
    End Sub

#End Region

#Region " dibujar los puntos "

    ''' <summary>
    ''' dibujar los puntos
    ''' </summary>
    Private Sub IPBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Fixed coordinates: three tiny rectangles at x 31, 63 and 95, 32 pixels apart, drawn as
        ' the separating dots.
        Dim y As Single = 12  'punto de inicio
        Dim ancho As Single = 0.5  'ancho del rectangulo
        Dim altura As Single = 0.5 'altura del rectangulo
        Dim pen As Pen  'pluma
        Dim x As Single

        If Me.Enabled Then
            pen = SystemPens.ControlText
        Else
            pen = SystemPens.GrayText
            ' When disabled, the clip area is filled with the control colour before the dots are
            ' drawn in gray text colour.
            e.Graphics.FillRectangle(SystemBrushes.Control, e.ClipRectangle)
        End If

        x = 31
        e.Graphics.DrawRectangle(pen, x, y, ancho, altura)
        x = 63
        e.Graphics.DrawRectangle(pen, x, y, ancho, altura)
        x = 95
        e.Graphics.DrawRectangle(pen, x, y, ancho, altura)
    End Sub

#End Region

#Region " Max / Min aceptables en cada campo "

    ''' <summary>
    ''' valor máximo permitido en el primer byte
    ''' </summary>
    Public Property IP0_Maximo() As Integer
        Get
            ' Each range property forwards to its field. The field clamps typed values to it in
            ' TextChanged, and ValidValue rejects values outside it.
            Return Me.TB_IP0.Maximo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP0.Maximo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor máximo permitido en el segundo byte
    ''' </summary>
    Public Property IP1_Maximo() As Integer
        Get
            Return Me.TB_IP1.Maximo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP1.Maximo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor máximo permitido en el tercer byte
    ''' </summary>
    Public Property IP2_Maximo() As Integer
        Get
            Return Me.TB_IP2.Maximo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP2.Maximo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor máximo permitido en el cuarto byte
    ''' </summary>
    Public Property IP3_Maximo() As Integer
        Get
            Return Me.TB_IP3.Maximo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP3.Maximo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor mínimo permitido en el primer byte
    ''' </summary>
    Public Property IP0_Minimo() As Integer
        Get
            Return Me.TB_IP0.Minimo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP0.Minimo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor mínimo permitido en el segundo byte
    ''' </summary>
    Public Property IP1_Minimo() As Integer
        Get
            Return Me.TB_IP1.Minimo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP1.Minimo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor mínimo permitido en el tercer byte
    ''' </summary>
    Public Property IP2_Minimo() As Integer
        Get
            Return Me.TB_IP2.Minimo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP2.Minimo = Value
        End Set
    End Property

    ''' <summary>
    ''' valor mínimo permitido en el cuarto byte
    ''' </summary>
    Public Property IP3_Minimo() As Integer
        Get
            Return Me.TB_IP3.Minimo
        End Get
        Set(ByVal Value As Integer)
            Me.TB_IP3.Minimo = Value
        End Set
    End Property

#End Region

#Region " Direcciones y Mascara "

    ''' <summary>
    ''' cargar y obtener una IP
    ''' </summary>
    Public Property IpAddr() As UInt32
        Get
            ' Any empty, non-numeric or out-of-range field makes the getter return 0, which the
            ' setter also treats as blank.
            If Me.TB_IP3.ValidValue = False Then Return 0
            If Me.TB_IP2.ValidValue = False Then Return 0
            If Me.TB_IP1.ValidValue = False Then Return 0
            If Me.TB_IP0.ValidValue = False Then Return 0

            Dim j0 As UInt32 = Me.TB_IP3.Value
            Dim j1 As UInt32 = Me.TB_IP2.Value
            Dim j2 As UInt32 = Me.TB_IP1.Value
            Dim j3 As UInt32 = Me.TB_IP0.Value

            ' TB_IP3 fills the low byte and TB_IP0 the high byte. E.g. fields 192, 168, 1, 10 in
            ' focus order give 0x0A01A8C0.
            Return (j0 And &HFFUI) Or ((j1 << 8) And &HFF00UI) Or ((j2 << 16) And &HFF0000UI) Or ((j3 << 24) And &HFF000000UI)
        End Get
        Set(ByVal Value As UInt32)
            ' Every field is put into init mode first, so the text writes below raise no
            ' auto-advance or focus events.
            Me.TB_IP0.BeginInit()
            Me.TB_IP1.BeginInit()
            Me.TB_IP2.BeginInit()
            Me.TB_IP3.BeginInit()
            If Value = UInt32.MaxValue OrElse Value = 0 Then
                Me.TB_IP0.Text = ""
                Me.TB_IP1.Text = ""
                Me.TB_IP2.Text = ""
                Me.TB_IP3.Text = ""
            Else
                ' Shift binds tighter than And, so each line extracts one byte. E.g. 0x0A01A8C0
                ' gives TB_IP0 "10" and TB_IP3 "192".
                Me.TB_IP0.Text = (Value >> 24 And &HFF).ToString
                Me.TB_IP1.Text = (Value >> 16 And &HFF).ToString
                Me.TB_IP2.Text = (Value >> 8 And &HFF).ToString
                Me.TB_IP3.Text = (Value And &HFF).ToString
            End If
            Me.TB_IP0.EndInit()
            Me.TB_IP1.EndInit()
            Me.TB_IP2.EndInit()
            Me.TB_IP3.EndInit()
        End Set
    End Property

    ''' <summary>
    ''' obtener si la IP es válida
    ''' </summary>
    Public Function ValidIp() As Boolean
        ' IpAddr is 0 whenever a field is invalid, so IPService receives 0 in that case.
        Return IPService.ValidIP(Me.IpAddr)
    End Function

    ''' <summary>
    ''' obtener si la máscara es válida
    ''' </summary>
    Public Function ValidSubNetMask() As Boolean
        Return IPService.ValidSubNetMask(Me.IpAddr)
    End Function

#End Region

End Class
