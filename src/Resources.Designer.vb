Option Strict On
Option Explicit On


'''<summary>
'''  強く型付けされたリソース クラスなどを検索するためのメソッドを備えています。
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Friend Module ResourceAccessor
    
    Private resourceMan As Global.System.Resources.ResourceManager
    
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '''<summary>
    '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MagPositionOfWindow.Resources", GetType(ResourceAccessor).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
    '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Icon に型指定された System.Drawing.Icon のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property Normal() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Normal", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '''<summary>
    '''  Icon に型指定された System.Drawing.Icon のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property Run() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Run", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
    
    '''<summary>
    '''  Bitmap に型指定された System.Drawing.Bitmap のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property SerialTag() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SerialTag", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Icon に型指定された System.Drawing.Icon のローカライズされたリソースを検索します。
    '''</summary>
    Friend ReadOnly Property Wait() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Wait", resourceCulture)
            Return CType(obj,System.Drawing.Icon)
        End Get
    End Property
End Module

Class AssemblyInfoAttribute
    Inherits Attribute
    Public Sub New(ByVal str As String)
        MyBase.New
    End Sub
End Class
