Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  强类型资源类，用于查找本地化的字符串等。
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  返回此类使用的缓存的 ResourceManager 实例。
        '''</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PH_Report.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property agenda() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("agenda", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property print() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("print", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property uploads() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("uploads", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
