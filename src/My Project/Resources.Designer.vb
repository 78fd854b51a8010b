Option Strict On
Option Explicit On


Namespace My.Resources

    '强类型资源类，用于查找本地化的字符串等。
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("XmodemUploader.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property btpic() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("btpic"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
