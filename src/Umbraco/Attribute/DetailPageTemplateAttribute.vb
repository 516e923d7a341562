Namespace Umbraco.Attribute
''' <summary>
''' Names the template location that shows the detail pages of an entity type. An assembly may
''' carry several.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly, AllowMultiple:=True)>
Public Class DetailPageTemplateAttribute
    Inherits System.Attribute

    Public Sub New(type As Type, location As String)
        Me.Type = type
        Me.Location = location
    End Sub

    Public ReadOnly Property Type As Type
    Public ReadOnly Property Location As String
End Class
End Namespace
