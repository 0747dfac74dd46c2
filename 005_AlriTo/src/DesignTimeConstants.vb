' Holds assembly-qualified names of a ribbon designer and two CodeDom serializer types as string
' constants, the form that design-time attributes accept in place of a Type reference.
Option Strict Off
Option Explicit On

Module DesignTimeConstants
    ''' <summary>
    ''' The name, version, culture and public key token must all match the installed designer
    ''' assembly for the type to resolve.
    ''' </summary>
    Public Const RibbonTypeSerializer As String = "Microsoft.VisualStudio.Tools.Office.Ribbon.Serialization.RibbonTypeCodeDomSerializer, Microsoft.VisualStudio.Tools.Office.Designer, Version=10.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
    Public Const RibbonBaseTypeSerializer As String = "System.ComponentModel.Design.Serialization.TypeCodeDomSerializer, System.Design"
    Public Const RibbonDesigner As String = "Microsoft.VisualStudio.Tools.Office.Ribbon.Design.RibbonDesigner, Microsoft.VisualStudio.Tools.Office.Designer, Version=10.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"
End Module
