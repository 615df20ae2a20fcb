' Contract resolver that leaves out of serialized output each property whose JSON name is in the
' given set.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization

Public Class JsonIgnoreResolver
    Inherits DefaultContractResolver

    Private ReadOnly ignoreProps As HashSet(Of String)

    Public Sub New(ignorePropNames As IEnumerable(Of String))
        ignoreProps = New HashSet(Of String)(ignorePropNames)
    End Sub

    Protected Overrides Function CreateProperty(member As System.Reflection.MemberInfo, memberSerialization As MemberSerialization) As JsonProperty
        Dim prop = MyBase.CreateProperty(member, memberSerialization)
        If ignoreProps.Contains(prop.PropertyName) Then
            ' Matching is case-sensitive and uses the resolved JSON name, so a renamed property
            ' matches by its new name.
            prop.ShouldSerialize = Function(x) False
        End If
        Return prop
    End Function
End Class
