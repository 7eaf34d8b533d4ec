''' <summary>CheckUtl rules, CryptoAES and CRegistry.</summary>
Public Class UtilityTests

    ''' <summary>
    ''' The checks report their reason through a last ByRef argument of this nonpublic nested enum.
    ''' </summary>
    Private Shared ReadOnly CodeType As Type = GetType(CheckUtl).GetNestedType("EChkErrorCode", BindingFlags.NonPublic)

    'Calls a Friend check of CheckUtl; returns "True NONE", "False RANGE" and so on
    Private Shared Function Check(ByVal name As String, ByVal ParamArray args() As Object) As String
        ' The parameter types come from the runtime types of the arguments, plus the ByRef enum.
        ' This picks the overload whose types match exactly, for example the one without a range.
        Dim types() As Type = args.Select(Function(a) a.GetType()).Concat({CodeType.MakeByRefType()}).ToArray()
        Dim method As MethodInfo = GetType(CheckUtl).GetMethod(name, BindingFlags.Static Or BindingFlags.NonPublic, Nothing, types, Nothing)
        ' The code starts as enum value 0. Invoke writes the ByRef result back into this array, so
        ' its last element is read afterwards.
        Dim all() As Object = args.Concat({[Enum].ToObject(CodeType, 0)}).ToArray()
        Dim ok As Boolean = CBool(method.Invoke(Nothing, all))
        Return ok & " " & [Enum].GetName(CodeType, all(all.Length - 1))
    End Function

    <Fact>
    Public Sub CheckUtl_IPAddress()
        ' An address needs four dot-separated numbers from 0 to 255, written without leading zeros
        ' or letters. An empty address fails as required.
        Assert.Equal("True NONE", Check("chkIPAddress", "192.168.0.10"))
        Assert.Equal("True NONE", Check("chkIPAddress", "0.0.0.255"))
        Assert.Equal("False NECESSARY", Check("chkIPAddress", ""))
        For Each bad As String In {"1.2.3", "1.2.3.4.5", "1..2.3", "256.1.1.1", "01.1.1.1", "a.1.1.1", "1000.1.1.1"}
            Assert.Equal("False IP_FORMAT", Check("chkIPAddress", bad))
        Next
    End Sub

    <Fact>
    Public Sub CheckUtl_Password()
        ' An empty password passes. The two characters \0 fail only when they are the whole
        ' password. Spaces, double quotes and plus signs are refused.
        Assert.Equal("True NONE", Check("chkPassword", ""))
        Assert.Equal("True NONE", Check("chkPassword", "p@ss\0"))
        Assert.Equal("False YEN_ZERO", Check("chkPassword", "\0"))
        For Each bad As String In {"a b", "a""b", "a+b"}
            Assert.Equal("False PROHIBITION", Check("chkPassword", bad))
        Next
    End Sub

    <Fact>
    Public Sub CheckUtl_NumericWithRange()
        ' The arguments are the value, whether it is required, the maximum length, and the minimum
        ' and maximum. Length is checked before the range, so 1000 fails on length with a limit of
        ' 3. A minus sign or a full-width digit fails as not numeric, even when the minimum is -5.
        Assert.Equal("True NONE", Check("chkNumeric", "255", True, 3, 0, 255))
        Assert.Equal("True NONE", Check("chkNumeric", "0", True, 3, 0, 255))
        Assert.Equal("False RANGE", Check("chkNumeric", "256", True, 3, 0, 255))
        Assert.Equal("False MAX_LENGTH", Check("chkNumeric", "1000", True, 3, 0, 9999))
        Assert.Equal("False NUMERIC", Check("chkNumeric", "-1", True, 3, -5, 255))
        Assert.Equal("False NUMERIC", Check("chkNumeric", "１", True, 3, 0, 255))
        Assert.Equal("False NECESSARY", Check("chkNumeric", "", True, 3, 0, 255))
        Assert.Equal("True NONE", Check("chkNumeric", "", False, 3))
    End Sub

    <Fact>
    Public Sub CheckUtl_StringWidth()
        'value, required, width, ASCII only, letters and digits only, space allowed
        Assert.Equal("True NONE", Check("chkString", "abcd", True, 4, False, False, False))
        ' Width counts a full-width character as 2 and a half-width one as 1. So "abあ" fills 4,
        ' and "あいう" needs 6, which is over 5.
        Assert.Equal("True NONE", Check("chkString", "abあ", True, 4, False, False, False))
        Assert.Equal("True NONE", Check("chkString", "ｱｲｳｴ", True, 4, False, False, False))
        Assert.Equal("True NONE", Check("chkString", "é±", True, 2, False, False, False))
        Assert.Equal("False MAX_LENGTH", Check("chkString", "abcde", True, 4, False, False, False))
        Assert.Equal("False MAX_LENGTH", Check("chkString", "あいう", True, 5, False, False, False))
        Assert.Equal("False NECESSARY", Check("chkString", "", True, 4, False, False, False))
        ' The ASCII flag refuses é. The letters-and-digits flag refuses '-' and refuses spaces
        ' unless the last flag allows them.
        Assert.Equal("False ASCII", Check("chkString", "café", True, 8, True, False, False))
        Assert.Equal("True NONE", Check("chkString", "a-b!", True, 8, True, False, False))
        Assert.Equal("False ALPHABET_OR_NUM", Check("chkString", "a-b", True, 8, True, True, False))
        Assert.Equal("False ALPHABET_OR_NUM", Check("chkString", "a b", True, 8, False, True, False))
        Assert.Equal("True NONE", Check("chkString", "a b 9", True, 8, False, True, True))
    End Sub

    <Fact>
    Public Sub CryptoAES_RoundTripAndEmptyOnFailure()
        Dim secret As String = CryptoAES.EncryptString("pässwörd+1", "key")
        Assert.NotEqual("", secret)
        ' The cipher text depends on the key. Decrypting with a wrong key, or from text that is
        ' not Base64, returns "" instead of throwing.
        Assert.NotEqual(secret, CryptoAES.EncryptString("pässwörd+1", "other key"))
        Assert.Equal("pässwörd+1", CryptoAES.DecryptString(secret, "key"))
        Assert.Equal("", CryptoAES.DecryptString(secret, "other key"))
        Assert.Equal("", CryptoAES.DecryptString("not base64!", "key"))
        Assert.Equal("", CryptoAES.EncryptString(Nothing, "key"))
    End Sub

    <Fact>
    Public Sub CRegistry_SetGetHasDelete()
        Dim reg As New CRegistry("LdapSet.Tests")
        reg.SetValue("Port", 389)
        reg.SetValue("Name", "Main")
        Assert.True(reg.HasValue("Port"))
        ' Value names are matched with case, so "port" is not found.
        Assert.False(reg.HasValue("port"))
        Assert.Equal(389, reg.GetValue("Port"))
        Assert.Equal("Main", reg.GetValue("Name"))
        reg.DeleteValue("Port")
        ' Deleting a value that is already gone does not throw. Reading it afterwards returns
        ' Nothing.
        reg.DeleteValue("Port")
        Assert.False(reg.HasValue("Port"))
        Assert.Null(reg.GetValue("Port"))
        ' Deleting the subkey also removes the values left in it.
        reg.DeleteSubKey("LdapSet.Tests")
        Assert.False(reg.HasValue("Name"))
    End Sub

End Class
