Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  Een sterk getypeerde resourceklasse, bedoeld voor het zoeken naar gelokaliseerde tekenreeksen, enz.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Retourneert de in de cache opgeslagen ResourceManager-instantie die in deze klasse wordt gebruikt.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("lorviZa.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Hiermee overschrijft u de CurrentUICulture-eigenschap van de huidige thread voor alle
        '''  resourceopzoekingen die deze sterk getypeerde resourceklasse gebruiken.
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

        Friend ReadOnly Property _2007_afdrukken() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2007_afdrukken", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2007_geavanceerd() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2007_geavanceerd", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property _2007_instellingen() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("_2007_instellingen", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property afdrukken() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("afdrukken", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property afdrukkenMask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("afdrukkenMask", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property geavanceerd() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("geavanceerd", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property geavanceerdMask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("geavanceerdMask", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property instellingen() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("instellingen", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property instellingenMask() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("instellingenMask", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OutlookcustomuiNew() As String
            Get
                Return ResourceManager.GetString("OutlookcustomuiNew", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OutlookcustomuiRead() As String
            Get
                Return ResourceManager.GetString("OutlookcustomuiRead", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OutlookcustomuiRead14() As String
            Get
                Return ResourceManager.GetString("OutlookcustomuiRead14", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
