Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  プロジェクトのリソース (My/Resources.resx)
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HmReminder.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  アプリケーションのアイコン
        '''</summary>
        Friend ReadOnly Property HmReminder() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("HmReminder", resourceCulture), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
