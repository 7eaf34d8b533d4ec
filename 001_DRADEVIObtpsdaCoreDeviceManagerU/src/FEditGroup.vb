''' <summary>
''' The dialog that adds or edits one registration group. OK writes the name back to RegistGroup.
''' </summary>
Public Class FEditGroup
    Private m_RegistGroup As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup

    Public Property RegistGroup() As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup
        Get
            Return m_RegistGroup
        End Get
        Set(ByVal value As Core.DeviceManager.AppOption.RegistGroup.CRegistGroup)
            m_RegistGroup = value
        End Set
    End Property

    Private Sub FEditGroup_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        txtGroupName.Text = m_RegistGroup.GroupName
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
        m_RegistGroup.GroupName = txtGroupName.Text
    End Sub
End Class
