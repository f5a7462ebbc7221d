' Holds assembly-qualified type names as string constants for a ribbon code serializer, a base
' type serializer in System.Design and a ribbon designer. Because the types are named as strings,
' each type is resolved only when something looks the name up.
Partial Module DesignTimeConstants
    Public Const RibbonTypeSerializer As String = _
        "Microsoft.VisualStudio.Tools.Office.Ribbon.Serialization.RibbonTypeCodeDomSerializer, " & _
        "Microsoft.VisualStudio.Tools.Office.Designer, " & _
        "Version=10.0.0.0, " & _
        "Culture=neutral, " & _
        "PublicKeyToken=b03f5f7f11d50a3a"
    Public Const RibbonBaseTypeSerializer As String = _
        "System.ComponentModel.Design.Serialization.TypeCodeDomSerializer, " & _
        "System.Design"
    Public Const RibbonDesigner As String = _
        "Microsoft.VisualStudio.Tools.Office.Ribbon.Design.RibbonDesigner, " & _
        "Microsoft.VisualStudio.Tools.Office.Designer, " & _
        "Version=10.0.0.0, " & _
        "Culture=neutral, " & _
        "PublicKeyToken=b03f5f7f11d50a3a"
End Module
