Namespace Global.DRADEVIO.bt.psda.Core.DeviceManager.AppOption.RegistGroup
    ''' <summary>
    ''' One registration group: its name and whether it is the default group.
    ''' </summary>
    Public Class CRegistGroup
        Public Property GroupName As String = ""
        Public Property IsDefault As Boolean

        Public Function Copy() As CRegistGroup
            Return DirectCast(MemberwiseClone(), CRegistGroup)
        End Function
    End Class
End Namespace
