' Holds one network adapter's index, MAC address, default gateway, subnet mask and IP address. The
' constructor fills these public fields, and callers then read or overwrite them directly.
Option Strict On
Option Explicit On

Namespace Utility
    Public Class CNicInfo
        Public Index As Integer
        Public MacAddress As String
        Public DefaultGateway As String
        Public SubnetMask As String
        Public IpAddress As String


        Public Sub New(ByVal index As Integer, ByVal MacAddress As String, ByVal DefaultGateway As String, ByVal SubnetMask As String, ByVal IpAddress As String)
            Me.Index = index
            Me.MacAddress = MacAddress
            Me.DefaultGateway = DefaultGateway
            Me.SubnetMask = SubnetMask
            Me.IpAddress = IpAddress
        End Sub

    End Class
End Namespace
