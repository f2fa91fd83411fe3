Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The program's bitmaps (blank placeholders in Resources\), read from UpdateManager.Resources.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("UpdateManager.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = Value
            End Set
        End Property

        Friend ReadOnly Property Download_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Download_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HelpSupport_16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HelpSupport_16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdateChecking() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateChecking", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdateError() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateError", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdateOk() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateOk", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdateOutdated() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateOutdated", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
