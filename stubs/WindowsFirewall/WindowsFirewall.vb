' Stand-in for the Windows Firewall COM objects HNetCfg.FwPolicy2 and HNetCfg.FWRule, which
' FirewallService creates with CreateObject. There is no firewall here: the rules are kept in a
' file in the user's profile (WindowsFirewall/rules.txt under the application data folder), one
' rule a line, so a later run sees them. Only the members FirewallService uses are here.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("HNetCfg.FWRule")>
Public Class FwRule
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property ApplicationName As String = ""
    Public Property Action As Integer
    Public Property Direction As Integer
    Public Property Profiles As Integer
    Public Property Enabled As Boolean
End Class

<ProgId("HNetCfg.FwPolicy2")>
Public Class FwPolicy2
    Public ReadOnly Property Rules As New FwRules
End Class

Public Class FwRules
    Implements IEnumerable

    Private Shared ReadOnly Property FileName As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WindowsFirewall", "rules.txt")
        End Get
    End Property

    Private Shared Function Load() As List(Of FwRule)
        Dim Rules As New List(Of FwRule)
        If File.Exists(FileName) Then
            For Each Line In File.ReadAllLines(FileName)
                Dim F = Line.Split(ControlChars.Tab)
                If F.Length = 7 Then
                    Rules.Add(New FwRule With {.Name = F(0), .Description = F(1), .ApplicationName = F(2), .Action = CInt(F(3)),
                                               .Direction = CInt(F(4)), .Profiles = CInt(F(5)), .Enabled = CBool(F(6))})
                End If
            Next
        End If
        Return Rules
    End Function

    Public Sub Add(ByVal Rule As FwRule)
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        File.AppendAllText(FileName, String.Join(ControlChars.Tab, Rule.Name, Rule.Description, Rule.ApplicationName, Rule.Action,
                                                 Rule.Direction, Rule.Profiles, Rule.Enabled) & ControlChars.Lf)
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Load().GetEnumerator()
    End Function
End Class
