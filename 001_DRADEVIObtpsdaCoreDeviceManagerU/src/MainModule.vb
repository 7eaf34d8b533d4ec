''' <summary>
''' The program's start: it loads the registration groups and opens the group list.
''' </summary>
Public Module MainModule
    Public MyApp As CMyApp

    Public Sub Main()
        Application.EnableVisualStyles()
        MyApp = New CMyApp
        Call New RegistGroupListForm().ShowDialog()
    End Sub
End Module

''' <summary>
''' The application's state that the forms share.
''' </summary>
Public Class CMyApp
    Private m_RegistGroupList As Core.DeviceManager.AppOption.RegistGroup.CRegistGroupList = Core.DeviceManager.AppOption.RegistGroup.CRegistGroupList.Load()

    ''' <summary>
    ''' The registration groups. A list handed back is kept, so deletions and the default survive.
    ''' </summary>
    Public Property RegistGroupList() As Core.DeviceManager.AppOption.RegistGroup.CRegistGroupList
        Get
            Return m_RegistGroupList
        End Get
        Set(ByVal value As Core.DeviceManager.AppOption.RegistGroup.CRegistGroupList)
            m_RegistGroupList = value
            m_RegistGroupList.Save()
        End Set
    End Property
End Class
