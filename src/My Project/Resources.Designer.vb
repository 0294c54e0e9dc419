Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ANDロゴ_塗り_青_10ps() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ANDロゴ_塗り_青_10ps"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ICON() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ICON"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property MISC13() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("MISC13"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property MISC15() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("MISC15"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
