' Stand-in for WMI (System.Management), which Mono does not provide: it answers a query for
' win32_NetworkAdapterConfiguration from this machine's own network interfaces.
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Public Class ManagementObjectSearcher
    ''' <summary>
    ''' Only the network adapter query is answered, so the query text is not read.
    ''' </summary>
    Public Sub New(queryString As String)
    End Sub

    ''' <summary>
    ''' One object per network adapter, loopback left out, with IPEnabled, caption and MACAddress.
    ''' </summary>
    Public Function [Get]() As ManagementObjectCollection
        Dim adapters As New ManagementObjectCollection()
        For Each adapter In NetworkInterface.GetAllNetworkInterfaces()
            If adapter.NetworkInterfaceType = NetworkInterfaceType.Loopback Then Continue For
            Dim hasAddress = adapter.GetIPProperties().UnicastAddresses.
                Any(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork OrElse a.Address.AddressFamily = AddressFamily.InterNetworkV6)
            Dim mac = String.Join(":", adapter.GetPhysicalAddress().GetAddressBytes().Select(Function(b) b.ToString("X2")))
            Dim adapterObject As New ManagementObject()
            adapterObject.Properties.Add("IPEnabled", adapter.OperationalStatus = OperationalStatus.Up AndAlso hasAddress)
            adapterObject.Properties.Add("Caption", adapter.Description)
            adapterObject.Properties.Add("MACAddress", mac)
            adapters.Add(adapterObject)
        Next
        Return adapters
    End Function
End Class

Public Class ManagementObjectCollection
    Inherits List(Of ManagementObject)
End Class

Public Class ManagementObject
    Public ReadOnly Property Properties As New PropertyDataCollection()

    Default Public ReadOnly Property Item(propertyName As String) As Object
        Get
            Return Properties(propertyName).Value
        End Get
    End Property
End Class

''' <summary>
''' Property names are matched without regard to case.
''' </summary>
Public Class PropertyDataCollection
    Private ReadOnly _properties As New Dictionary(Of String, PropertyData)(StringComparer.OrdinalIgnoreCase)

    Default Public ReadOnly Property Item(propertyName As String) As PropertyData
        Get
            Return _properties(propertyName)
        End Get
    End Property

    Friend Sub Add(propertyName As String, value As Object)
        _properties(propertyName) = New PropertyData With {.Value = value}
    End Sub
End Class

Public Class PropertyData
    Public Property Value As Object
End Class
