Namespace Global.DRADEVIO.bt.psda.Core.DeviceManager.AppOption.RegistGroup
    ''' <summary>
    ''' The registration groups in their order, kept in the program's HKCU settings.
    ''' </summary>
    Public Class CRegistGroupList
        Inherits List(Of CRegistGroup)

        Private Const REGISTRY_SUBKEY As String = "DeviceManager\RegistGroup"

        ''' <summary>
        ''' Groups are rebuilt in array order, and the flag is set on the one whose index matches.
        ''' Without a GroupNames value the list comes back empty. A missing DefaultIndex reads as
        ''' Nothing, which CInt turns into 0, so the first group becomes the default.
        ''' </summary>
        Public Shared Function Load() As CRegistGroupList
            Dim oRegistry As New Library.LdapSettingV4.Utility.CRegistry(REGISTRY_SUBKEY)
            Dim list As New CRegistGroupList
            Dim names As String() = TryCast(oRegistry.GetValue("GroupNames"), String())
            If names Is Nothing Then
                Return list
            End If
            Dim defaultIndex As Integer = CInt(oRegistry.GetValue("DefaultIndex"))
            For i As Integer = 0 To names.Length - 1
                list.Add(New CRegistGroup With {.GroupName = names(i), .IsDefault = (i = defaultIndex)})
            Next
            Return list
        End Function

        Public Sub Save()
            Dim oRegistry As New Library.LdapSettingV4.Utility.CRegistry(REGISTRY_SUBKEY)
            ' Only the names are stored, and their array order is the order Load restores.
            oRegistry.SetValue("GroupNames", ConvertAll(Function(g) g.GroupName).ToArray())
            ' FindIndex gives -1 when no group is the default, and Load then flags none, because
            ' no index equals -1.
            oRegistry.SetValue("DefaultIndex", FindIndex(Function(g) g.IsDefault))
        End Sub
    End Class
End Namespace
