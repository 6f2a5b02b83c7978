''' <summary>
''' Adds the program's allow rule to the Windows Firewall through its COM objects.
''' </summary>
Friend Class FirewallService

    Private Const NET_FW_ACTION_ALLOW As Integer = 1
    Private Const NET_FW_RULE_DIR_IN As Integer = 1
    Private Const NET_FW_PROFILE2_ALL As Integer = &H7FFFFFFF

    ''' <summary>
    ''' True when an enabled allow rule named RuleName for AppPath is in place, added now or
    ''' before. Any COM failure, a missing privilege among them, gives False.
    ''' </summary>
    Public Shared Function AddApp(ByVal RuleName As String, ByVal AppTitle As String, ByVal AppPath As String) As Boolean
        Try
            Dim Policy As Object = CreateObject("HNetCfg.FwPolicy2")
            If HasRule(Policy, RuleName, AppPath) Then Return True

            Dim Rule As Object = CreateObject("HNetCfg.FWRule")
            Rule.Name = RuleName
            Rule.Description = AppTitle
            Rule.ApplicationName = AppPath
            Rule.Action = NET_FW_ACTION_ALLOW
            Rule.Direction = NET_FW_RULE_DIR_IN
            Rule.Profiles = NET_FW_PROFILE2_ALL
            Rule.Enabled = True
            Policy.Rules.Add(Rule)

            Return HasRule(Policy, RuleName, AppPath)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Shared Function HasRule(ByVal Policy As Object, ByVal RuleName As String, ByVal AppPath As String) As Boolean
        For Each Rule As Object In Policy.Rules
            If Rule.Name = RuleName AndAlso String.Compare(Rule.ApplicationName, AppPath, True) = 0 AndAlso _
               Rule.Enabled AndAlso Rule.Action = NET_FW_ACTION_ALLOW Then Return True
        Next
        Return False
    End Function

End Class
