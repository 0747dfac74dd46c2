Option Strict On
Option Explicit On

Namespace My.Resources

    ' The image that the other copy of this table (Resources.Designer.vb, left out of the build)
    ' holds besides those of this one; the SharePoint dialog shows it.
    Partial Friend Module Resources

        Friend ReadOnly Property Exclamation() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Exclamation", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
