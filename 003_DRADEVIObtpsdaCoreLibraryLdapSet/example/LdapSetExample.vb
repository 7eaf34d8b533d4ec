''' <summary>
''' Example caller of the LDAP settings library: a new server entry, kept in the registry with its
''' password encrypted, then read back and edited.
''' </summary>
Module LdapSetExample

    Private Const REGISTRY_SUBKEY As String = "LdapSetExample"
    Private Const CRYPT_KEY As String = "LdapSetExample"
    Private ReadOnly KEYS() As String = {"DirName", "ServerAddress", "SerchRoot", "PortNumber", "MaxHitNumber", _
                                         "Timeout", "SSL", "Auth", "DomainName", "UserName", "Password"}

    <STAThread()> _
    Sub Main()
        Application.EnableVisualStyles()

        'New entry
        Dim dlgNew As New ServerSettingDialog
        If dlgNew.ShowDialog() <> DialogResult.OK Then
            Console.WriteLine("New entry: cancelled")
            Return
        End If
        PrintTable("New entry", dlgNew.ServerData)

        'Keep it, the password encrypted
        Dim oRegistry As New CRegistry(REGISTRY_SUBKEY)
        For Each key As String In KEYS
            If key = "Password" Then
                oRegistry.SetValue(key, CryptoAES.EncryptString(CStr(dlgNew.ServerData(key)), CRYPT_KEY))
            Else
                oRegistry.SetValue(key, dlgNew.ServerData(key))
            End If
        Next

        'Read it back, the password decrypted, and edit it
        Dim stored As New Hashtable
        For Each key As String In KEYS
            If key = "Password" Then
                stored(key) = CryptoAES.DecryptString(CStr(oRegistry.GetValue(key)), CRYPT_KEY)
            Else
                stored(key) = oRegistry.GetValue(key)
            End If
        Next
        Dim dlgEdit As New ServerSettingDialog
        dlgEdit.ServerData = stored
        If dlgEdit.ShowDialog() <> DialogResult.OK Then
            Console.WriteLine("Edit: cancelled")
            Return
        End If
        PrintTable("Edited entry", dlgEdit.ServerData)
    End Sub

    Private Sub PrintTable(ByVal title As String, ByVal table As Hashtable)
        Console.WriteLine(title & ":")
        For Each key As String In KEYS
            Console.WriteLine("  {0} = {1}", key, table(key))
        Next
    End Sub

End Module
