' Keeps a Decimal value clamped to Minimum..Maximum behind a text box. It filters typing to
' digits, one decimal separator and a leading sign, and steps the value with the arrow keys and
' mouse wheel. ValidKey edits Text, and EscalaBox_TextChanged parses Text back into m_Value,
' clamps it and raises ValueChange; the Value setter goes the other way. The step keys scan values
' built by GetEscala: 1, 1.2, 1.5, 2, 2.5, 3, 4, 5, 6, 8 per power of ten or, with DecadaInc, the
' powers of ten alone.
#Region " Clase EscalaBox "
Class EscalaBox

#Region " Declaraciones "

    ''' <summary>
    ''' These culture strings are read once, when the control is built, and every later parse and
    ''' edit uses them.
    ''' </summary>
    Private m_DecimalSeparator As String = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
    Private m_NegativeSign As String = Application.CurrentCulture.NumberFormat.NegativeSign
    Private m_Minimum As Decimal = -10000000
    Private m_Maximum As Decimal = 10000000
    Private m_Value As Decimal

    Private m_DecInc As Boolean = False

    ''' <summary>
    ''' The step sequence covers exponents −9 through 9, so it runs from ±1e-9 to ±8e9.
    ''' </summary>
    Const CANT_DECADAS As Integer = 9 ' hay 18 decadas [-9..9]

    Event ValueChange(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region " Constructor "

    Sub New()
        MyBase.New()

        ' This call is required by the Windows.Forms Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
        MaxLength = 12
    End Sub

#End Region

#Region " Properties "

    Public Property Minimum() As Decimal
        Get
            Return m_Minimum
        End Get
        Set(ByVal Value As Decimal)
            ' Reassigning the current value re-clamps it under the new bound and refreshes Text.
            m_Minimum = Value
            Me.Value = m_Value
        End Set
    End Property

    Public Property Maximum() As Decimal
        Get
            Return m_Maximum
        End Get
        Set(ByVal Value As Decimal)
            m_Maximum = Value
            Me.Value = m_Value
        End Set
    End Property

    Public Property Value() As Decimal
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Decimal)
            ' Out-of-range values are clamped, not rejected. When the text changes, writing it
            ' runs EscalaBox_TextChanged, which reparses it and raises ValueChange.
            If Value >= m_Minimum And Value <= m_Maximum Then
                m_Value = Value
                Me.Text = ValueToString(m_Value)
            ElseIf Value < m_Minimum Then
                m_Value = m_Minimum
                Me.Text = ValueToString(m_Value)
            ElseIf Value > m_Maximum Then
                m_Value = m_Maximum
                Me.Text = ValueToString(m_Value)
            End If
        End Set
    End Property

    Public Property DecadaInc() As Boolean
        Get
            Return m_DecInc
        End Get
        Set(ByVal Value As Boolean)
            m_DecInc = Value
        End Set
    End Property

#End Region

#Region " EventosBase "

    Private Sub EscalaBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' For the keypad decimal key, the culture separator is inserted at the caret, replacing
        ' any selection. Nothing happens if the rest of the text already has a separator.
        If e.KeyData = Keys.Decimal Then ' permite coger el separador de decimales del keypad
            e.Handled = True
            Dim s As String
            Dim p As Integer
            s = Me.Text.Remove(SelectionStart, SelectionLength)
            If s.IndexOf(m_DecimalSeparator) < 0 Then
                p = SelectionStart
                s = s.Insert(p, m_DecimalSeparator)
                Me.Text = s
                SelectionStart = p + 1
                SelectionLength = 0
            End If

        ElseIf e.KeyCode = Keys.Down Then
            e.Handled = True
            ' Steps go through the Value setter, so they respect the bounds.
            Value = GetPreviousEscala(Value)

        ElseIf e.KeyCode = Keys.Up Then
            e.Handled = True
            Value = GetNextEscala(Value)

        End If
    End Sub

    Private Sub EscalaBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If Not ValidKey(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub EscalaBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged

        ' actualiza el valor
        If ValidString(Me.Text, True) Then
            Dim d As Decimal
            Try
                d = Convert.ToDecimal(Me.Text)
                ' The trip through ValueToString drops trailing fraction zeros, so a typed 0.500
                ' is stored as 0.5. Parse errors keep the old value. Text is not rewritten here,
                ' so an out-of-range entry stays visible until LostFocus.
                d = Convert.ToDecimal(ValueToString(d))

                If d >= m_Minimum And d <= m_Maximum Then
                    m_Value = d
                ElseIf d < m_Minimum Then
                    m_Value = m_Minimum
                ElseIf d > m_Maximum Then
                    m_Value = m_Maximum
                End If

            Catch
            End Try
        End If

        ' genera el evento de cambio de valor
        RaiseEvent ValueChange(Me, New EventArgs)

    End Sub

    Private Sub EscalaBox_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        If e.Delta > 0 Then
            Value = GetNextEscala(Value)

        ElseIf e.Delta < 0 Then
            Value = GetPreviousEscala(Value)

        End If
    End Sub

    Private Sub EscalaBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Rewrites Text to the clamped value when focus leaves.
        Value = m_Value
    End Sub

#End Region

#Region " Metodos Privados "

    ''' <summary>
    ''' Returns True only for digits and control characters, which the box inserts itself. Separator
    ''' and sign keys edit Text directly and return False, so they are not inserted twice; every
    ''' other character is dropped.
    ''' </summary>
    Private Function ValidKey(ByVal Value As Char) As Boolean
        If Char.IsNumber(Value) Then
            Return True
        ElseIf Char.IsControl(Value) Then
            Return True
        Else

            Dim s As String = Me.Text
            If SelectionLength > 0 Then
                s = s.Substring(0, SelectionStart) + s.Substring(SelectionStart + SelectionLength)
            End If

            If m_DecimalSeparator.IndexOf(Value) >= 0 Then
                If s.IndexOf(m_DecimalSeparator) = -1 Then
                    Dim p As Integer
                    p = SelectionStart
                    s = s.Insert(p, m_DecimalSeparator)
                    If ValidString(s, False) Then
                        Me.Text = s
                        SelectionStart = p + m_DecimalSeparator.Length
                        SelectionLength = 0
                    End If
                End If
                Return False

            ElseIf m_Minimum < 0 AndAlso m_NegativeSign.IndexOf(Value) >= 0 Then
                If s.StartsWith(m_NegativeSign) Then
                    s = s.Substring(m_NegativeSign.Length)
                    If ValidString(s, False) Then
                        Dim p As Integer = SelectionStart - m_NegativeSign.Length
                        If p < 0 Then p = 0
                        If p >= s.Length Then p = s.Length
                        Me.Text = s
                        SelectionStart = p
                        SelectionLength = 0
                    End If
                Else
                    s = m_NegativeSign + s
                    If ValidString(s, False) Then
                        Dim p As Integer = SelectionStart + m_NegativeSign.Length
                        If p < 0 Then p = 0
                        If p >= s.Length Then p = s.Length
                        Me.Text = s
                        SelectionStart = p
                        SelectionLength = 0
                    End If
                End If
                Return False

            Else
                Return False
            End If

        End If
    End Function

    ''' <summary>
    ''' Accepts a leading sign (only when Minimum &lt; 0), at most one separator, and digits. With
    ''' ChkLen False, partial text such as empty or a lone sign passes; with True, at least one
    ''' digit is required.
    ''' </summary>
    Private Function ValidString(ByVal Str As String, ByVal ChkLen As Boolean) As Boolean
        If Str Is Nothing Then Return False
        If ChkLen AndAlso Str.Length = 0 Then Return False

        If m_Minimum < 0 AndAlso Str.StartsWith(m_NegativeSign) Then
            Str = Str.Substring(m_NegativeSign.Length)
        End If

        Dim p As Integer = Str.IndexOf(m_DecimalSeparator)
        If p >= 0 Then
            Str = Str.Substring(0, p) + Str.Substring(p + m_DecimalSeparator.Length)
        End If

        If ChkLen AndAlso Str.Length = 0 Then Return False

        For p = 0 To Str.Length - 1
            If Not Char.IsNumber(Str.Chars(p)) Then Return False
        Next
        Return True

    End Function

    Private Function ValueToString(ByVal Value As Decimal) As String
        Dim v As Decimal = Math.Abs(Value)
        ' Trimming is limited to 0 < |v| < 1: on zero it would turn 0.0 into "0.", and on larger
        ' values 10 would lose a digit. Example: 0.0500 gives 0.05.
        If v > 0 And v < 1 Then
            Return Value.ToString().TrimEnd(New Char() {"0"c})
        End If
        Return Value.ToString()
    End Function

#End Region

#Region " Metodos Publicos "

    ''' <summary>
    ''' Scans upward through the negatives from −8e9, then 0, then the positives from 1e-9, and
    ''' returns the first entry above ValorActual. Example: 2.1 gives 2.5 (10 with DecadaInc). If
    ''' nothing is larger, the last value scanned, 8e9 or 1e9, is returned.
    ''' </summary>
    Private Function GetNextEscala(ByVal ValorActual As Decimal) As Decimal

        Dim Escala As Decimal

        If m_DecInc Then
            For d = CANT_DECADAS To -CANT_DECADAS Step -1
                Escala = -GetEscala(d, 0)
                If Escala > ValorActual Then Return Escala
            Next
            Escala = 0
            If Escala > ValorActual Then Return Escala
            For d = -CANT_DECADAS To CANT_DECADAS
                Escala = GetEscala(d, 0)
                If Escala > ValorActual Then Return Escala
            Next

        Else
            For d = CANT_DECADAS To -CANT_DECADAS Step -1
                For e = 9 To 0 Step -1
                    Escala = -GetEscala(d, e)
                    If Escala > ValorActual Then Return Escala
                Next
            Next
            Escala = 0
            If Escala > ValorActual Then Return Escala
            For d = -CANT_DECADAS To CANT_DECADAS
                For e = 0 To 9
                    Escala = GetEscala(d, e)
                    If Escala > ValorActual Then Return Escala
                Next
            Next

        End If

        Return Escala
    End Function

    ''' <summary>
    ''' Mirrors GetNextEscala, scanning down from 8e9 through 0 to −8e9. Example: 1 gives 0.8. If
    ''' nothing is smaller, the last value scanned, −8e9 or −1e9, is returned.
    ''' </summary>
    Private Function GetPreviousEscala(ByVal ValorActual As Decimal) As Decimal

        Dim Escala As Decimal

        If m_DecInc Then
            For d = CANT_DECADAS To -CANT_DECADAS Step -1
                Escala = GetEscala(d, 0)
                If Escala < ValorActual Then Return Escala
            Next
            Escala = 0
            If Escala < ValorActual Then Return Escala
            For d = -CANT_DECADAS To CANT_DECADAS
                Escala = -GetEscala(d, 0)
                If Escala < ValorActual Then Return Escala
            Next

        Else
            For d = CANT_DECADAS To -CANT_DECADAS Step -1
                For e = 9 To 0 Step -1
                    Escala = GetEscala(d, e)
                    If Escala < ValorActual Then Return Escala
                Next
            Next
            Escala = 0
            If Escala < ValorActual Then Return Escala
            For d = -CANT_DECADAS To CANT_DECADAS
                For e = 0 To 9
                    Escala = -GetEscala(d, e)
                    If Escala < ValorActual Then Return Escala
                Next
            Next

        End If

        Return Escala
    End Function

    ''' <summary>
    ''' Returns step Idx of the 1–8 sequence times 10^Exp: Idx 4 with Exp −1 gives 0.25. An Idx
    ''' outside 0..9 leaves Sec1 at 0.
    ''' </summary>
    Private Function GetEscala(ByVal Exp As Integer, ByVal Idx As Integer) As Decimal

        Dim Sec1 As Decimal ' secuencia

        Select Case Idx
            Case 0 : Sec1 = 1
            Case 1 : Sec1 = 1.2
            Case 2 : Sec1 = 1.5
            Case 3 : Sec1 = 2
            Case 4 : Sec1 = 2.5
            Case 5 : Sec1 = 3
            Case 6 : Sec1 = 4
            Case 7 : Sec1 = 5
            Case 8 : Sec1 = 6
            Case 9 : Sec1 = 8
        End Select
        Return Sec1 * Math.Pow(10, Exp)
    End Function

#End Region

End Class
#End Region
