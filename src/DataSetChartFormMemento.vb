Imports System.Windows.Forms

''' <summary>
''' Memento containing size, state, position and visibility data for the DatasetChartForm
''' </summary>
Public Class DataSetChartFormMemento
    Inherits ControlVisualPropertyMemento

    ''' <summary>
    ''' Nothing when the two-argument constructor is used.
    ''' </summary>
    Public PropertiesFormMemento As ControlVisualPropertyMemento

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Create a memento for the DatasetChartForm. setting its size and position and other
    ''' visual properties
    ''' </summary>
    Public Sub New(ByVal c As DatasetChartForm, ByVal id As String)
        ' The id is prefixed before it reaches the base: "sales" becomes "DatasetChartForm/sales".
        MyBase.New(c, "DatasetChartForm/" + id)
    End Sub

    ''' <summary>
    ''' Create a memento for the DatasetChartForm. setting its size and position and other
    ''' visual properties. Pass in the memento for the properties form being used
    ''' </summary>
    Public Sub New(ByVal c As DatasetChartForm, ByVal propertiesMem As ControlVisualPropertyMemento, ByVal id As String)
        Me.new(c, id)
        Me.PropertiesFormMemento = propertiesMem
    End Sub
End Class
