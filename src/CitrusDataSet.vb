''' <summary>
''' The chart helpers' working copy of a result: a DataSet that a result table is merged into, read
''' back through Tables(0).
''' </summary>
<Serializable()> _
Public Class CitrusDataSet
    Inherits DataSet

    Public Sub New()
        MyBase.New("CitrusDataSet")
    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

End Class
