''' <summary>
''' 列挙体のメンバーにラベル(表示名・メッセージ)を付ける属性
''' </summary>
<AttributeUsage(AttributeTargets.Field)>
Friend Class LabeledEnumAttribute
    Inherits Attribute

    Friend ReadOnly Property Label As String

    Public Sub New(ByVal label As String)
        Me.Label = label
    End Sub

    ''' <summary>
    ''' 列挙値に付けられたラベルを返す
    ''' </summary>
    ''' <param name="value">列挙値</param>
    Friend Shared Function GetLabel(ByVal value As System.Enum) As String
        ' The field is looked up by the member name from ToString. A combined or undefined value
        ' matches no single field.
        Dim field As Reflection.FieldInfo = value.GetType().GetField(value.ToString())
        ' A member without this attribute makes the cast give Nothing, so reading Label throws.
        Return CType(GetCustomAttribute(field, GetType(LabeledEnumAttribute)), LabeledEnumAttribute).Label
    End Function

End Class
