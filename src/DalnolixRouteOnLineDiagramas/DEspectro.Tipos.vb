' Declares the shared types of the DEspectro class: delegate signatures for its change events,
' enums for pointer regions, amplitude scale, cursor kinds and frequency units, a private enum for
' selector states, and a label contract with its typed collection. ColeccionDeEtiquetas holds
' IEtiqueta items, rejects any other object before the list changes, and raises OnEtiquetasChanged
' after each completed clear, insert, remove or replace. Most delegates take no arguments, so
' handlers must read the new state back from the control; a few pass the new frequency values
' directly.
Partial Public Class DEspectro

    Public Delegate Sub OnCursorVisibleChangedEventHandler()

    Public Interface IEtiqueta

        ReadOnly Property Nombre() As String
        Property Valor() As Single
        ''' <summary>
        ''' Implementers give the frequency from two arguments, an Rpm value and a flag saying
        ''' whether that Rpm is valid.
        ''' </summary>
        Function GetFrecuencia(ByVal RpmValida As Boolean, ByVal Rpm As Single) As Single
    End Interface


    ''' <summary>
    ''' Wraps CollectionBase so that indexer results come back already cast to IEtiqueta. Adding
    ''' through the untyped IList interface still goes through the type checks below.
    ''' </summary>
    Public Class ColeccionDeEtiquetas
        Inherits CollectionBase

        Default Public Property Item(ByVal index As Integer) As IEtiqueta
            Get
                Return CType(Me.List.Item(index), IEtiqueta)
            End Get
            Set(ByVal value As IEtiqueta)
                Me.List.Item(index) = value
            End Set
        End Property


        Public Function Add(ByVal value As IEtiqueta) As Integer
            Return (Me.List.Add(value))
        End Function

        Public Function IndexOf(ByVal value As IEtiqueta) As Integer
            Return (Me.List.IndexOf(value))
        End Function

        Public Sub Insert(ByVal index As Integer, ByVal value As IEtiqueta)
            Me.List.Insert(index, value)
        End Sub

        Public Sub Remove(ByVal value As IEtiqueta)
            Me.List.Remove(value)
        End Sub

        Public Function Contains(ByVal value As IEtiqueta) As Boolean
            Return (Me.List.Contains(value))
        End Function

        ''' <summary>
        ''' CollectionBase calls these hooks before it touches its inner list, so a thrown
        ''' ArgumentException leaves the collection unchanged and no change event is raised.
        ''' </summary>
        Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)
            If Not TypeOf value Is IEtiqueta Then
                Throw New ArgumentException("value must be of type IEtiqueta.", "value")
            End If
        End Sub

        Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)
            If Not TypeOf value Is IEtiqueta Then
                Throw New ArgumentException("value must be of type IEtiqueta.", "value")
            End If
        End Sub

        Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            If Not TypeOf newValue Is IEtiqueta Then
                Throw New ArgumentException("newValue must be of type IEtiqueta.", "value")
            End If
        End Sub

        Protected Overrides Sub OnValidate(ByVal value As Object)
            If Not TypeOf value Is IEtiqueta Then
                Throw New ArgumentException("value must be of type IEtiqueta.", "value")
            End If
        End Sub

        ''' <summary>
        ''' Raised only from the *Complete hooks, after the change has succeeded. Clear raises it
        ''' even when the list was already empty.
        ''' </summary>
        Public Event OnEtiquetasChanged()

        Protected Overrides Sub OnClearComplete()
            RaiseEvent OnEtiquetasChanged()
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            RaiseEvent OnEtiquetasChanged()
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            RaiseEvent OnEtiquetasChanged()
        End Sub

        Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            RaiseEvent OnEtiquetasChanged()
        End Sub
    End Class



    Public Enum EMousePlace
        EjeFrec
        EjeY
        EjeOrden
        Grafico
        Referencia
        None
    End Enum

    Public Delegate Sub OnSelectorVisibleChangedEventHandler()
    Public Delegate Sub AjustarCursorEnableChangedEventHandler()

    ''' <summary>
    ''' Private, so only code inside DEspectro can hold or compare these states.
    ''' </summary>
    Private Enum ESelectorEstados
        Nada
        Moviendo
        ModificandoFrec1
        ModificandoFrec2
    End Enum

    ''' <summary>
    ''' Lineal is 0, so it is the default for an unset field of this type.
    ''' </summary>
    Public Enum EscAmp
        Lineal
        Logaritmica
    End Enum

    ''' <summary>
    ''' None is the last member, value 5, so it is not the default. A zeroed field reads as
    ''' Principal.
    ''' </summary>
    Public Enum TipoDeCursor
        Principal
        ArmonicoFrec
        BandasFrec
        BandasDelta
        Picos
        None
    End Enum

    Public Enum UndFrec
        Hz
        ''' <summary>
        ''' Hertz is an alias with the same value as Hz, 0, so the two compare equal. Converting 0
        ''' back to a name may yield either one, while Cpm is 1.
        ''' </summary>
        Hertz = Hz
        Cpm
    End Enum

    Public Delegate Sub EscalaDeAmplitudChangedEventHandler()
    Public Delegate Sub LineasChangedEventHandler()
    Public Delegate Sub OnCursorArmChangedEventHandler(ByVal F As Single)
    Public Delegate Sub OnCursorArmVisibleChangedEventHandler()
    Public Delegate Sub OnCursorBandasChangedEventHandler(ByVal F As Single, ByVal Delta As Single)
    Public Delegate Sub OnCursorBandasVisibleChangedEventHandler()
    Public Delegate Sub OnCursorFrecChangedEventHandler(ByVal Value As Single)
    Public Delegate Sub OnCursorPicosChangedEventHandler(ByVal Value As Single)
    Public Delegate Sub OnCursorPicosVisibleChangedEventHandler()
    Public Delegate Sub OnEjeYChangedEventHandler()
    Public Delegate Sub OnEtiquetasEnableChangedEventHandler()
    Public Delegate Sub OnEtiquetasVisiblesChangeEventHandler()
    Public Delegate Sub OnFrecInfChangedEventHandler()
    Public Delegate Sub OnFrecSupChangedEventHandler()
    ''' <summary>
    ''' Left and Right are ByRef so handlers can write widths back to the caller. With several
    ''' subscribers, each sees the previous one's values, and the last write wins.
    ''' </summary>
    Public Delegate Sub OnGetEscalasWidthEventHandler(ByVal sender As Object, ByVal g As System.Drawing.Graphics, ByRef Left As Integer, ByRef Right As Integer)
    ''' <summary>
    ''' Desde and Hasta carry the selector's two frequency ends after a move.
    ''' </summary>
    Public Delegate Sub OnSelectorMovedEventHandler(ByVal Desde As Single, ByVal Hasta As Single)
    Public Delegate Sub OrdenVisibleChangedEventHandler()
    Public Delegate Sub RefLineasChangedEventHandler()
    Public Delegate Sub RefVisibleChangedEventHandler()
    Public Delegate Sub RpmChangedEventHandler()
    Public Delegate Sub UnidadDeFrecuenciaChangedEventHandler()

End Class
