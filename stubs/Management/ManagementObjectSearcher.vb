' Stand-in for the WMI query "SELECT NetConnectionStatus, MacAddress FROM Win32_NetworkAdapter"
' (Mono has no WMI): answered from this machine's network adapters under /sys/class/net.
' NetConnectionStatus is 2 (connected) when the adapter is up; MacAddress is AA:BB:CC:DD:EE:FF.
' Property names match without regard to case, as WMI's do.
Imports System.Collections.Generic
Imports System.IO

Namespace Management

    Public Class ManagementObjectSearcher
        Public Sub New(ByVal queryString As String)
        End Sub

        Public Function [Get]() As List(Of ManagementObject)
            Dim result As New List(Of ManagementObject)
            If Not Directory.Exists("/sys/class/net") Then Return result
            For Each strAdapter As String In Directory.GetDirectories("/sys/class/net")
                Dim strMac As String = ReadValue(strAdapter, "address").ToUpperInvariant()
                If strMac = "" OrElse strMac = "00:00:00:00:00:00" Then Continue For
                Dim item As New ManagementObject
                item.Properties("MacAddress") = strMac
                item.Properties("NetConnectionStatus") = If(ReadValue(strAdapter, "operstate") = "up", 2, 0)
                result.Add(item)
            Next
            Return result
        End Function

        Private Shared Function ReadValue(ByVal strAdapter As String, ByVal strName As String) As String
            Try
                Return File.ReadAllText(Path.Combine(strAdapter, strName)).Trim()
            Catch
                Return ""
            End Try
        End Function
    End Class

    Public Class ManagementObject
        Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
            Get
                Dim value As Object = Nothing
                Return If(Properties.TryGetValue(propertyName, value), value, DBNull.Value)
            End Get
        End Property
    End Class

End Namespace
