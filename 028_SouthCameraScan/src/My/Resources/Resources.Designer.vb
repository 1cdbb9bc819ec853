Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  一个强类型的资源类，用于查找本地化的字符串等。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  返回此类使用的缓存的 ResourceManager 实例。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SouthCameraScan.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  为所有资源查找重写当前线程的 CurrentUICulture 属性，
        '''  方法是使用此强类型资源类。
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

        Friend ReadOnly Property upload() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("upload", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 保存() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("保存", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 全图() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("全图", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 全屏() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("全屏", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 全部上传() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("全部上传", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 删除() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("删除", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 取消编辑() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("取消编辑", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 实际大小() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("实际大小", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 拍照() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("拍照", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 拖拽() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("拖拽", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 拾取() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("拾取", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 插入_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("插入_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 旋转() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("旋转", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 替换() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("替换", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 橡皮() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("橡皮", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 相机设置() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("相机设置", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 纠偏() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("纠偏", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 编辑() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("编辑", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 裁剪() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("裁剪", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 追加() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("追加", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 选择() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("选择", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 选择上传() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("选择上传", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
