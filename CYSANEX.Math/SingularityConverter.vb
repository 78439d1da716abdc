' Lets a property grid expand a singularity into its properties. It lists each Singularity
' property that is browsable and hides those marked Browsable(False), such as Conjugate and
' IsConjugated.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Math

Public Class SingularityConverter : Inherits ExpandableObjectConverter

    Overloads Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Overloads Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, _
        ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection

        Dim attrs() As Attribute
        attrs = New Attribute(0) {}
        attrs(0) = New BrowsableAttribute(True)
        ' The context, value and passed attributes are ignored, so the list always comes from the
        ' Singularity type itself.
        GetProperties = TypeDescriptor.GetProperties(GetType(Singularity), attrs)
    End Function

End Class
