Imports System.Reflection

''' <summary>Reaches the forms' private members, and answers the modal windows they open.</summary>
Public Module Ui

    Private Const Any As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public Function Member(ByVal Obj As Object, ByVal Name As String) As Object
        Dim T As Type = Obj.GetType()
        Do
            Dim P = T.GetProperty(Name, Any Or BindingFlags.DeclaredOnly)
            If P IsNot Nothing Then Return P.GetValue(Obj)
            Dim F = T.GetField(Name, Any Or BindingFlags.DeclaredOnly)
            If F IsNot Nothing Then Return F.GetValue(Obj)
            T = T.BaseType
        Loop
    End Function

    Public Function Run(ByVal Obj As Object, ByVal Name As String, ParamArray Args() As Object) As Object
        Dim Types = Args.Select(Function(a) If(a Is Nothing, GetType(Object), a.GetType())).ToArray()
        Dim M = Obj.GetType().GetMethods(Any).First(Function(mi) mi.Name = Name AndAlso mi.GetParameters().Length = Args.Length AndAlso
                                                  mi.GetParameters().Select(Function(pi) pi.ParameterType).Zip(Types, Function(p, a) p.IsAssignableFrom(a) OrElse a Is GetType(Object)).All(Function(ok) ok))
        Return M.Invoke(Obj, Args)
    End Function

    Public Function Find(Of T As Control)(ByVal Parent As Control, ByVal Name As String) As T
        ' Find ignores case, and an IPBox holds fields named like the box itself.
        Return Parent.Controls.Find(Name, True).OfType(Of T)().First(Function(c) c.Name = Name)
    End Function

    ''' <summary>The text of a message box, or the title of any other window.</summary>
    Public Function TextOf(ByVal F As Form) As String
        Dim Fld = F.GetType().GetField("msgbox_text", Any)
        Return If(Fld Is Nothing, F.Text, CStr(Fld.GetValue(F)))
    End Function

    ''' <summary>
    ''' Runs Action; each modal window that opens meanwhile (not one open before) is handed to Answer, which closes it
    ''' with the result it returns. Returns the texts of those windows in order.
    ''' </summary>
    Public Function Answering(ByVal Action As Action, ByVal Answer As Func(Of Form, DialogResult)) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Handled As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim Failure As Exception = Nothing
        Using T As New Timer With {.Interval = 50}
            AddHandler T.Tick, Sub()
                                   For Each F In Application.OpenForms.Cast(Of Form)().ToList()
                                       If F.Modal AndAlso F.Visible AndAlso Handled.Add(F) Then
                                           Seen.Add(TextOf(F))
                                           ' Answered from the window's own loop, so that a window the answer
                                           ' opens is answered in turn.
                                           Dim Target = F
                                           F.BeginInvoke(New Action(Sub()
                                                                        Try
                                                                            Target.DialogResult = Answer(Target)
                                                                        Catch ex As Exception
                                                                            Failure = ex
                                                                            Target.DialogResult = DialogResult.Cancel
                                                                        End Try
                                                                    End Sub))
                                       End If
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
        If Failure IsNot Nothing Then Throw New Exception("answering " & String.Join(" / ", Seen), Failure)
        Return Seen
    End Function

End Module
