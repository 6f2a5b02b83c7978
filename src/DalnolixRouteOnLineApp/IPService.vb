Imports System.Runtime.InteropServices
''' <summary>
''' Helpers for IPv4 values in the UInt32 layout that inet_addr produces, where on a little-endian
''' host the first dotted octet sits in the lowest byte.
''' </summary>
Friend Class IPService
    Private Const INADDR_NONE As UInt32 = &HFFFFFFFFUI
    Private Const INADDR_ANY As UInt32 = 0UI
    <DllImport("ws2_32.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Shared Function inet_addr(ByVal IP As String) As UInt32
    End Function
    <DllImport("ws2_32.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Shared Function inet_ntoa(ByVal IP As UInt32) As IntPtr
    End Function
    <DllImport("ws2_32.dll", SetLastError:=True, CharSet:=CharSet.Ansi)> _
    Private Shared Function ntohl(ByVal netlong As UInt32) As UInt32
    End Function

    Public Shared Function GetNaturalSubnetMask(ByVal Ip As UInt32) As UInt32
        If (Ip = INADDR_NONE) OrElse (Ip = INADDR_ANY) Then Return INADDR_ANY
        Dim Octet1 As UInt32 = (Ip) And &HFF
        ' Addresses starting with 0, loopback 127, and anything from 224 up have no natural mask.
        If Octet1 = 0 OrElse Octet1 = 127 OrElse Octet1 >= 224 Then Return INADDR_ANY
        If Octet1 < 128 Then
            Return &HFF
        ElseIf Octet1 < 192 Then
            Return &HFFFF
        Else
            Return &HFFFFFF
        End If
    End Function

    Public Shared Function ValidIP(ByVal Ip As UInt32) As Boolean
        If (Ip = INADDR_NONE) OrElse (Ip = INADDR_ANY) Then Return False
        Dim Octet1 As UInt32 = (Ip) And &HFF
        ' The shifts read the second to fourth dotted octets from the higher bytes.
        Dim Octet2 As UInt32 = (Ip >> 8) And &HFF
        Dim Octet3 As UInt32 = (Ip >> 16) And &HFF
        Dim Octet4 As UInt32 = (Ip >> 24) And &HFF
        If Octet1 = 0 OrElse Octet1 = 127 OrElse Octet1 >= 224 Then
            Return False
        ElseIf Octet1 < 128 Then
            If Octet2 = 0 And Octet3 = 0 And Octet4 = 0 Then Return False
            If Octet2 = &HFF And Octet3 = &HFF And Octet4 = &HFF Then Return False
        ElseIf Octet1 < 192 Then
            If Octet3 = 0 And Octet4 = 0 Then Return False
            If Octet3 = &HFF And Octet4 = &HFF Then Return False
        Else
            If Octet4 = 0 Then Return False
            If Octet4 = &HFF Then Return False
        End If
        Return True
    End Function

    Public Shared Function ValidSubNetMask(ByVal Value As UInt32) As Boolean
        ' Masks are byte-reversed like inet_addr output, so &H00FFFFFF is 255.255.255.0. Only the
        ' 32 contiguous masks from /32 down to /1 are accepted, which means 0 is rejected.
        Dim SubMask() As UInt32 = {&HFFFFFFFFUI, _
                                   &HFEFFFFFFUI, &HFCFFFFFFUI, &HF8FFFFFFUI, &HF0FFFFFFUI, _
                                   &HE0FFFFFFUI, &HC0FFFFFFUI, &H80FFFFFFUI, _
                                   &HFFFFFFUI, &HFEFFFFUI, &HFCFFFFUI, &HF8FFFFUI, &HF0FFFFUI, _
                                   &HE0FFFFUI, &HC0FFFFUI, &H80FFFFUI, _
                                   &HFFFFUI, &HFEFFUI, &HFCFFUI, &HF8FFUI, &HF0FFUI, _
                                   &HE0FFUI, &HC0FFUI, &H80FFUI, _
                                   &HFFUI, &HFEUI, &HFCUI, &HF8UI, &HF0UI, &HE0UI, &HC0UI, &H80UI}
        For Each Item As UInt32 In SubMask
            If (Value = Item) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' An unparsable string yields INADDR_NONE, which both ValidIP and IPInSubnet refuse.
    ''' </summary>
    Public Shared Function IPtoInt(ByVal IP As String) As UInt32
        Return inet_addr(IP)
    End Function

    Public Shared Function IPtoString(ByVal IP As UInt32) As String
        ' The copy is taken right away because the string that inet_ntoa returns lives in a
        ' Winsock buffer that the next call reuses.
        Return Marshal.PtrToStringAnsi(inet_ntoa(IP))
    End Function

    ''' <summary>
    ''' HostIp must be in IPtoInt byte order so it can be masked against the adapter values.
    ''' </summary>
    Public Shared Function IPInSubnet(ByVal HostIp As UInt32) As Boolean
        Dim HwHostIp, HwHostSubnet As UInt32
        Dim strComputer As String = "."
        ' This is a late-bound WMI query on the local machine that lists only adapters with IP
        ' enabled, and late binding needs Option Strict Off.
        Dim colItems As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & strComputer & "\root\cimv2").ExecQuery("SELECT * FROM Win32_NetworkAdapterConfiguration WHERE IPEnabled = True")
        For Each objItem As Object In colItems
            Dim AdapterDescription As Object = objItem.Description & vbCrLf
            Dim IpList As Array = objItem.IPAddress
            Dim SubnetList As Array = objItem.IPSubnet
            ' Either array can be Nothing for an adapter without addresses, and such adapters are
            ' passed over.
            If IpList IsNot Nothing And SubnetList IsNot Nothing Then
                For Index As Integer = 0 To IpList.Length - 1
                    HwHostIp = inet_addr(IpList(Index))
                    ' IPSubnet entries line up by index with IPAddress.
                    HwHostSubnet = inet_addr(SubnetList(Index))
                    ' IPv6 entries fail to parse and are skipped, and the next check skips
                    ' 0.0.0.0.
                    If HwHostIp = INADDR_NONE Then Continue For
                    If HwHostIp Then
                        If (HwHostIp And HwHostSubnet) = (HostIp And HwHostSubnet) Then
                            Return True
                        End If
                    End If
                Next
            End If
        Next
        ' This is reached when no adapter address shares a subnet with HostIp, including when the
        ' query finds no adapters.
        Return False
    End Function
End Class
