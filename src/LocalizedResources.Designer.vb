<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")>
Friend NotInheritable Class LocalizedResources

    Private Shared _resourceManager As Global.System.Resources.ResourceManager

    Private Shared _resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(_resourceManager, Nothing) Then
            Dim temp As New Global.System.Resources.ResourceManager(StringTable.GetString(-151323937), GetType(LocalizedResources).Assembly)
            _resourceManager = temp
        End If
        Return _resourceManager
    End Function

    Friend Shared Function GetCulture() As Global.System.Globalization.CultureInfo
        Return _resourceCulture
    End Function

    Friend Shared Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        _resourceCulture = value
    End Sub

    Friend Shared Function GetBinaryResource() As Byte()
        Dim objectValue As Object = GetResourceManager().GetObject(StringTable.GetString(-151323934), _resourceCulture)
        Return CType(objectValue, Byte())
    End Function

End Class
