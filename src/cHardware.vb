' Collects machine ids from the network adapter list and from Linux system files, with each
' function standing alone and no state shared between calls. Read failures are swallowed, so every
' function returns a string; the board and volume ids go through ReadFirst, which tries its paths
' in the order given.
Imports System.IO
Imports System.Net.NetworkInformation

''' <summary>
''' Ids of this machine that the licence binds to: network adapter, board, processor and volume.
''' An id the system does not expose gives "".
''' </summary>
Public Class cHardware
    Public Shared Function GetMACAddress() As String
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            ' The first adapter in the system's order that is not loopback and has a non-empty
            ' address is used, and ToString gives its bytes as hex with no separators, e.g.
            ' 001A2B3C4D5E.
            If nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso nic.GetPhysicalAddress().GetAddressBytes().Length > 0 Then
                Return nic.GetPhysicalAddress().ToString()
            End If
        Next
        Return ""
    End Function

    Public Shared Function GetMotherBoardID() As String
        Return ReadFirst("/sys/class/dmi/id/board_serial", "/sys/class/dmi/id/product_uuid", "/etc/machine-id")
    End Function

    Public Shared Function GetProcessorId() As String
        Try
            For Each line As String In File.ReadLines("/proc/cpuinfo")
                ' Takes the text after the first colon of the first "model name" line, trimmed, so
                ' "model name\t: X CPU" gives "X CPU".
                If line.StartsWith("model name") Then Return line.Substring(line.IndexOf(":"c) + 1).Trim()
            Next
        Catch ex As Exception
        End Try
        ' When cpuinfo cannot be read or has no model name line, this returns the logical
        ' processor count, such as "8", rather than "".
        Return Environment.ProcessorCount.ToString()
    End Function

    Public Shared Function GetVolumeSerial(ByVal Drive As String) As String
        Return ReadFirst("/etc/machine-id")
    End Function

    Private Shared Function ReadFirst(ParamArray paths As String()) As String
        For Each p As String In paths
            Try
                Dim s As String = File.ReadAllText(p).Trim()
                ' A missing, unreadable or blank file moves on to the next path, and "" comes back
                ' only when every path fails.
                If s <> "" Then Return s
            Catch ex As Exception
            End Try
        Next
        Return ""
    End Function
End Class
