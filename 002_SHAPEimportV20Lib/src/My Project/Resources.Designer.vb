Namespace My.Resources

    ''' <summary>
    '''   A strongly-typed resource class, for looking up localized strings, etc.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>
        '''   Returns the cached ResourceManager instance used by this class.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SHAPEimportV20Lib.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        '''   Overrides the current thread's CurrentUICulture property for all
        '''   resource lookups using this strongly typed resource class.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property NYIL_L() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NYIL_L", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property NYIL_F() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NYIL_F", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property NYIL_B() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NYIL_B", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property NYIL_J() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("NYIL_J", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property csere() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("csere", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property kjelöl() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("kjelöl", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property _select() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_select", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property selectpoly() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("selectpoly", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property rotate5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rotate5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>A blank placeholder image.</summary>
        Friend ReadOnly Property rotate4() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("rotate4", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
