' Encrypts and decrypts with RijndaelManaged at its default settings, a caller-supplied key string
' and the IV constant. The string functions wrap the byte functions: EncryptString turns UTF-8
' text into ciphertext and then Base64, and DecryptString reverses that. Both key and IV pass
' through ResizeKey, so any key string fits the algorithm's sizes. The string functions and
' DecryptByte return "" on failure, so that result looks the same as empty input.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Security.Cryptography
Imports System.Text


' AES（Advanced Encryption Standard）
' AESはNISTによって定められた規格。Rijndale(ラインダール、ラインドール)方式のアルゴリズムである。

Namespace Utility
    Public Class CryptoAES
        ' 初期ベクトル
        Public Const IV As String = "ABCDEFGH12345678"

        ' String文字列暗号化
        Public Shared Function EncryptString(ByVal strData As String, ByVal strKey As String) As String

            Try
                ' [1] 変換する文字列をByte配列にする
                Dim byt As Byte() = Encoding.UTF8.GetBytes(strData)
                ' [2] AESにてByte配列を暗号化する
                ' [3] 結果をBase64にて文字列へ変換する
                Return Convert.ToBase64String(CryptoAES.EncryptByte(byt, strKey))

            Catch ex As Exception

            End Try
            Return ""
        End Function

        ' Byte配列暗号化
        Public Shared Function EncryptByte(ByVal bytData As Byte(), ByVal strKey As String) As Byte()

            ' ASCII encoding turns each non-ASCII character of the key into '?'.
            Dim bytKey As Byte() = Encoding.ASCII.GetBytes(strKey)
            Dim bytIV As Byte() = Encoding.ASCII.GetBytes(IV)

            Dim sa As SymmetricAlgorithm = New RijndaelManaged()

            ' The default key length is 32 bytes. A 3-character key is padded with 29 zero bytes,
            ' and a 40-character key keeps only its first 32 bytes.
            ResizeKey(bytKey, sa.Key.Length)
            ResizeKey(bytIV, sa.IV.Length)

            Dim ms As MemoryStream = New MemoryStream()
            Dim cs As CryptoStream = New CryptoStream(ms, sa.CreateEncryptor(bytKey, bytIV), CryptoStreamMode.Write)

            cs.Write(bytData, 0, bytData.Length)
            ' This writes the final padded block. With the default PKCS7 padding, a 5-byte input
            ' yields 16 bytes of ciphertext, which EncryptString shows as 24 Base64 characters.
            cs.FlushFinalBlock()

            Dim result As Byte() = ms.ToArray()
            cs.Close()
            ms.Close()

            Return result
        End Function

        ' String文字列暗号の復号化
        Public Shared Function DecryptString(ByVal strData As String, ByVal strKey As String) As String
            Try
                ' [1] 暗号化された文字列を暗号化されたByte配列にする
                ' [2] AESにて暗号化されたByte配列を復号化する
                Return DecryptByte(Convert.FromBase64String(strData), strKey)

            Catch ex As Exception

            End Try
            ' Invalid Base64 is caught here; decryption errors are already caught inside
            ' DecryptByte.
            Return ""
        End Function

        ' 暗号化されたByte配列の復号
        Public Shared Function DecryptByte(ByVal bytData As Byte(), ByVal strKey As String) As String
            Try
                Dim bytIV As Byte() = Encoding.ASCII.GetBytes(IV)
                Dim bytKey As Byte() = Encoding.ASCII.GetBytes(strKey)

                Dim sa As SymmetricAlgorithm = New RijndaelManaged()

                ResizeKey(bytKey, sa.Key.Length)
                ResizeKey(bytIV, sa.IV.Length)

                Dim ms As MemoryStream = New MemoryStream(bytData)
                Dim cs As CryptoStream = New CryptoStream(ms, sa.CreateDecryptor(bytKey, bytIV), CryptoStreamMode.Read)
                ' The decrypted bytes are read back as UTF-8, matching the encoding EncryptString
                ' uses.
                Dim out As StreamReader = New StreamReader(cs, Encoding.UTF8)

                Dim result As String = out.ReadToEnd()

                out.Close()
                cs.Close()
                ms.Close()

                Return result

            Catch ex As Exception

            End Try
            Return ""
        End Function

        Private Shared Sub ResizeKey(ByRef bytSourceArray As Byte(), ByVal intKeySize As Integer)
            ' ReDim Preserve keeps the leading bytes and either truncates or zero-fills the array
            ' to intKeySize. The ByRef parameter lets the caller's array be replaced.
            ReDim Preserve bytSourceArray(intKeySize - 1)
        End Sub

    End Class

End Namespace
