' Reads a MAC address stored as a byte array in the "MAC" value of the "NIC" registry subkey. It
' returns the address as uppercase hex, two digits per byte, or "" on any error.
Namespace Utility
    Public Class NetworkUtility

        Private Shared Function GetMacAddressFromRegistry() As Byte()
            Dim oRegistory As CRegistry = New CRegistry("NIC")
            If (oRegistory.HasValue("MAC")) Then
                Return CType(oRegistory.GetValue("MAC"), Byte())
            End If

            ' With no stored value this returns a single zero byte, so the caller produces "00".
            Return New Byte(0) {}

        End Function

        ''' <summary>
        ''' レジストリからMACアドレスを取得する
        ''' </summary>
        ''' <returns>16進 MAC アドレス</returns>
        ''' <remarks></remarks>
        Friend Shared Function GetMacAddressForKey() As String
            Dim MacAddress As String = ""

            Try
                Dim arrMac() As Byte = GetMacAddressFromRegistry()

                'Macアドレスを取得
                Dim intCnt As Integer
                For intCnt = 0 To arrMac.Length - 1
                    '16進にて2桁に変換し取得
                    MacAddress = MacAddress & arrMac(intCnt).ToString("X2")
                Next
                Return MacAddress

            Catch ex As Exception

            End Try

            Return ""
        End Function

    End Class
End Namespace
