Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The library's strings: messages and the texts that CCommonUI puts on forms.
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
                    resourceMan = New Global.System.Resources.ResourceManager("DRADEVIO.bt.psda.Core.Library.LdapSettingV4.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property ERROR_INT() As String
            Get
                Return ResourceManager.GetString("ERROR_INT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_MATCHPASSWORD() As String
            Get
                Return ResourceManager.GetString("ERROR_MATCHPASSWORD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_NOINPUT() As String
            Get
                Return ResourceManager.GetString("ERROR_NOINPUT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ERROR_STRLEN() As String
            Get
                Return ResourceManager.GetString("ERROR_STRLEN", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
