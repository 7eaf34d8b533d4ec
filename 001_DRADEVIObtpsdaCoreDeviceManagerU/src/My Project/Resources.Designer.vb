Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The device manager's strings.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DRADEVIO.bt.psda.Core.DeviceManager.UI.DeviceRegist.DeviceGroup.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property COMMON_COUNTLABEL() As String
            Get
                Return ResourceManager.GetString("COMMON_COUNTLABEL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property COMMON_LABEL_DEFAULT_GROUPNAME() As String
            Get
                Return ResourceManager.GetString("COMMON_LABEL_DEFAULT_GROUPNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DEVICE_ITEMNAME_GROUPNAME() As String
            Get
                Return ResourceManager.GetString("DEVICE_ITEMNAME_GROUPNAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DEVICE_ITEMNAME_NUMBER2() As String
            Get
                Return ResourceManager.GetString("DEVICE_ITEMNAME_NUMBER2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MESSAGE_CONFIRM_DELETESELECTEDDATA() As String
            Get
                Return ResourceManager.GetString("MESSAGE_CONFIRM_DELETESELECTEDDATA", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
