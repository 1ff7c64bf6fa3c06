Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SYTEBEX.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AppIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AppIcon", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Img_AV() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_AV", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_AV_WSE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_AV_WSE", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_DeleteFaded() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_DeleteFaded", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_DeleteNormal() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_DeleteNormal", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_EditCUE() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_EditCUE", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_Encode() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_Encode", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_EncodePortable() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_EncodePortable", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_Fileinfo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_Fileinfo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameBF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameBF", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameLB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameLB", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameLF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameLF", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameRB() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameRB", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameRF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameRF", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameRT() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameRT", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameRT2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameRT2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameTF() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameTF", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Img_FrameTF2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Img_FrameTF2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LNG_EN() As String
            Get
                Return ResourceManager.GetString("LNG_EN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LNG_RU() As String
            Get
                Return ResourceManager.GetString("LNG_RU", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
