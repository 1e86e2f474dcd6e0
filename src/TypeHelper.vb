''' <summary>
''' Checks whether an object's type equals or derives from a type; null throws.
''' </summary>
Public Class TypeHelper
    Public Shared Function IsClassOrSubClass(ByVal o As Object, _
                                             ByVal ancestor As Type) As Boolean
        Return o.GetType Is ancestor OrElse o.GetType.IsSubclassOf(ancestor)
    End Function

End Class
