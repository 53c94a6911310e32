'------------------------------------------------------------------------------
' The resources of Resources.resx, in the form the resource designer writes them.
'------------------------------------------------------------------------------

Namespace My.Resources

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("StopwatchExt.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property alarm() As Global.System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("alarm")
            End Get
        End Property

        Friend ReadOnly Property Hourglass() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hourglass"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property settings_bars2() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("settings_bars2"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stopwatch_icon() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stopwatch_icon"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module

End Namespace
