''' <summary>A display text for an enum member: &lt;EnumDescription("...")&gt;.</summary>
<AttributeUsage(AttributeTargets.Field)>
Public NotInheritable Class EnumDescriptionAttribute
    Inherits Attribute

    Public ReadOnly Property Description As String

    Public Sub New(description As String)
        Me.Description = description
    End Sub

    ''' <summary>The member's description, or its name when it has none.</summary>
    Public Shared Function GetEnumDescription(value As [Enum]) As String
        Dim field = value.GetType().GetField(value.ToString())
        Dim found As EnumDescriptionAttribute = Nothing
        If field IsNot Nothing Then found = CType(GetCustomAttribute(field, GetType(EnumDescriptionAttribute)), EnumDescriptionAttribute)
        Return If(found Is Nothing, value.ToString(), found.Description)
    End Function
End Class
