' Reads, writes and deletes values under a fixed per-user registry path. Each instance is bound to
' one subkey below that path by its public constructor. Every value method opens the key fresh,
' works on it and closes it before returning, reusing the single key field for the handle.
' GetValue creates the key when it is missing, so DeleteValue, which calls GetValue first, can
' leave an empty key behind. DeleteSubKey and CreateSubKey take their own subkey name under the
' fixed path and ignore the instance's subkey.
Option Strict On
Option Explicit On

Imports Microsoft.Win32

Namespace Utility
    Public Class CRegistry
        Private myRegistry As RegistryKey
        Private key As RegistryKey
        ''' <summary>
        ''' The full path for this instance: for example, subkey "NIC" gives the fixed path followed
        ''' by "\NIC".
        ''' </summary>
        Private myRegistryKey As String

        'サブキーの名前は必ず　SOFTWARE\(Company)\(Product)\(Version) にすべき
        Const REDISTRY_DIR As String = "SOFTWARE\MFP Utility\PSDAV4\Core"

        'デフォルトコンストラクタを封じる
        Private Sub New()
            ' Because this constructor is private, it can't be used from outside, and it leaves
            ' myRegistryKey unset, so callers must supply a subkey.
            myRegistry = Registry.CurrentUser
        End Sub

        Public Sub New(ByVal subkey As String)
            myRegistry = Registry.CurrentUser
            myRegistryKey = REDISTRY_DIR & "\" & subkey
        End Sub

        '動作に必要なレジストリが存在しない場合はセットする
        Public Function GetValue(ByVal sItem As String) As Object
            'キーを開く
            key = myRegistry.OpenSubKey(myRegistryKey)

            If key Is Nothing Then
                '存在しない場合
                key = myRegistry.CreateSubKey(myRegistryKey)
                key.Close()
                Return Nothing
            Else
                'データの取得
                GetValue = key.GetValue(sItem)
                key.Close()
            End If
        End Function

        Public Function HasValue(ByVal sItem As String) As Boolean
            Dim sName As String

            'キーを開く
            key = myRegistry.OpenSubKey(myRegistryKey)

            If key Is Nothing Then
                Return False
            End If

            '存在確認
            For Each sName In key.GetValueNames()
                ' The value name must match exactly, with case-sensitive comparison.
                If sName.Equals(sItem) Then
                    key.Close()
                    Return True
                End If
            Next

            key.Close()
            Return False
        End Function

        Public Sub SetValue(ByVal sItem As String, ByVal value As Object)
            'キーを開く
            key = myRegistry.CreateSubKey(myRegistryKey)

            'データの書き込み
            key.SetValue(sItem, value)
            key.Close()
        End Sub

        Public Sub DeleteValue(ByVal sItem As String)
            ' A stored value of Nothing and a missing value are treated alike. OpenSubKey with
            ' True below opens the key writable, which DeleteValue requires.
            If GetValue(sItem) Is Nothing Then
                'キーが存在しない場合
                'なにもしない
                Return
            End If

            'キーを開く
            key = myRegistry.OpenSubKey(myRegistryKey, True)
            '削除
            key.DeleteValue(sItem)
            'クローズ
            key.Close()
        End Sub

        Public Sub DeleteSubKey(ByVal sSubKey As String)
            key = myRegistry.OpenSubKey(REDISTRY_DIR & "\" & sSubKey)
            If Not key Is Nothing Then
                key.Close()
                ' DeleteSubKey raises an exception if the subkey still has child keys.
                myRegistry.DeleteSubKey(REDISTRY_DIR & "\" & sSubKey)
            End If
        End Sub

        Public Sub CreateSubKey(ByVal sSubKey As String)
            key = myRegistry.OpenSubKey(REDISTRY_DIR & "\" & sSubKey)
            If key Is Nothing Then
                key = myRegistry.CreateSubKey(REDISTRY_DIR & "\" & sSubKey)
            End If
            key.Close()
        End Sub
    End Class
End Namespace
