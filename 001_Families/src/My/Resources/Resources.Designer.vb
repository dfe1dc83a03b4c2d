Imports System.Globalization

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property SetCulture() As CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property GetBitmapA() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapB() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapC() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapD() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapE() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapF() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapG() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapH() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapI() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapJ() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapK() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property GetBitmapL() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
