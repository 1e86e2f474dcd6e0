''' <summary>
''' Reads typed payloads out of clipboard and drag-and-drop data objects, and puts cloned handle
''' collections on the clipboard. Each TryGet reader for a specific type first asks for data stored
''' directly under that type. Failing that, it unwraps a DataObjectContainer through
''' TryGetDataObjectContainer and checks the wrapped object's runtime type. It returns Nothing when
''' neither path matches. Four readers require an exact type match on the wrapped object, while the
''' rule and rule-collection readers also accept subclasses. KeyStatePresent tests a drag event's
''' mouse and modifier bits against the KeyStates flags.
''' </summary>
Public Class DragDropHelper
    Public Sub New()

    End Sub

    Public Shared Function GetRepositoryObjectHandleCollection(ByVal dobj As IDataObject) As RepositoryObjectHandleCollection
        ' Looks only at data stored directly under the type; a payload wrapped in a
        ' DataObjectContainer is not found here, unlike in TryGetRepositoryObjectHandleCollection.
        If (dobj.GetDataPresent(GetType(RepositoryObjectHandleCollection))) Then
            Return CType(dobj.GetData(GetType(RepositoryObjectHandleCollection)), RepositoryObjectHandleCollection)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Sub CopyCloneToClipboard(ByVal rhc As RepositoryObjectHandleCollection)
        ' Any failure, including a null rhc or a clipboard that cannot be opened, is swallowed, so
        ' the call ends with no report.
        Try
            Dim x As New DataObject
            x.SetData(GetType(RepositoryObjectHandleCollection), rhc.DeepClone)
            Clipboard.SetDataObject(x)
        Catch ex As Exception
            '   eat it
        End Try
    End Sub

    Public Shared Function KeyStatePresent(ByVal e As DragEventArgs, ByVal state As KeyStates) As Boolean
        ' Every bit of state must be set. For example, state 12 (Shift+Ctrl) against KeyState 9
        ' (left button+Ctrl) gives 9 And 12 = 8, not 12, so False. Extra bits in KeyState do not
        ' matter.
        Return (e.KeyState And state) = state 'crank in the state and see if it is still true.
    End Function

    ''' <summary>
    ''' Bit values as reported in DragEventArgs.KeyState; they may be Or-ed together to test several
    ''' at once.
    ''' </summary>
    Public Enum KeyStates
        LButtonMask = 1
        RButtonMask = 2
        ShiftMask = 4
        CtrlMask = 8
        MButtonMask = 16
        AltMask = 32
    End Enum

    Public Shared Function TryGetDataObjectContainer(ByVal dobj As IDataObject) As DataObjectContainer
        Dim type1 As Type = GetType(DataObjectContainer)
        ' Finds the holder only when it was stored under its own type's full name, the same string
        ' that DataObjectContainer.DataFormat uses.
        If dobj.GetDataPresent(type1) Then
            Return CType(dobj.GetData(type1), DataObjectContainer)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function TryGetRuleTreeDataAggregateCollection(ByVal dobj As IDataObject) As RuleTreeDataAggregateCollection
        ' Static, so the type is looked up once and kept across calls.
        Static type1 As Type = GetType(RuleTreeDataAggregateCollection)
        If dobj.GetDataPresent(type1) Then
            Return CType(dobj.GetData(type1), RuleTreeDataAggregateCollection)
        End If

        Dim dc As DataObjectContainer = TryGetDataObjectContainer(dobj)

        ' Compares types with Is, so a wrapped subclass instance is rejected; a holder whose
        ' DataObject is Nothing throws on GetType.
        If dc IsNot Nothing AndAlso dc.DataObject.GetType Is type1 Then
            Return CType(dc.DataObject, RuleTreeDataAggregateCollection)
        Else
            Return Nothing
        End If
    End Function


    Public Shared Function TryGetRepositoryObjectHandleCollection(ByVal dobj As IDataObject) As RepositoryObjectHandleCollection
        Static t As Type = GetType(RepositoryObjectHandleCollection)
        If dobj.GetDataPresent(t) Then
            Return CType(dobj.GetData(t), RepositoryObjectHandleCollection)
        End If
        Dim dc As DataObjectContainer = TryGetDataObjectContainer(dobj)

        ' Same exact-type rule as above, unlike GetRepositoryObjectHandleCollection, which never
        ' unwraps a holder.
        If dc IsNot Nothing AndAlso dc.DataObject.GetType Is t Then
            Return CType(dc.DataObject, RepositoryObjectHandleCollection)
        Else
            Return Nothing
        End If
    End Function


    Public Shared Function TryGetAnsiMetaDataObject(ByVal dobj As IDataObject) As AnsiMetaDataObject
        Static t As Type = GetType(AnsiMetaDataObject)
        If dobj.GetDataPresent(t) Then
            Return CType(dobj.GetData(t), AnsiMetaDataObject)
        End If
        Dim dc As DataObjectContainer = TryGetDataObjectContainer(dobj)

        If dc IsNot Nothing AndAlso dc.DataObject.GetType Is t Then
            Return CType(dc.DataObject, AnsiMetaDataObject)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function TryGetRuleTree(ByVal dobj As IDataObject) As RuleTree
        Static t As Type = GetType(RuleTree)
        If dobj.GetDataPresent(t) Then
            Return CType(dobj.GetData(t), RuleTree)
        End If
        Dim dc As DataObjectContainer = TryGetDataObjectContainer(dobj)

        If dc IsNot Nothing AndAlso dc.DataObject.GetType Is t Then
            Return CType(dc.DataObject, RuleTree)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function TryGetRuleTreeRule(ByVal dobj As IDataObject) As RuleTreeRule
        Static t As Type = GetType(RuleTreeRule)
        If dobj.GetDataPresent(t) Then
            Return CType(dobj.GetData(t), RuleTreeRule)
        End If
        Dim dc As DataObjectContainer = TryGetDataObjectContainer(dobj)

        ' Unlike the readers above, IsClassOrSubClass also accepts a wrapped object derived from
        ' RuleTreeRule.
        If dc IsNot Nothing AndAlso dc.IsClassOrSubClass(t) Then
            Return CType(dc.DataObject, RuleTreeRule)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function TryGetRuleTreeRuleCollection(ByVal dobj As IDataObject) As RuleTreeRuleCollection
        Static t As Type = GetType(RuleTreeRuleCollection)
        If dobj.GetDataPresent(t) Then
            Return CType(dobj.GetData(t), RuleTreeRuleCollection)
        End If
        Dim dc As DataObjectContainer = TryGetDataObjectContainer(dobj)

        ' Derived collection types are accepted here too.
        If dc IsNot Nothing AndAlso dc.IsClassOrSubClass(t) Then
            Return CType(dc.DataObject, RuleTreeRuleCollection)
        Else
            Return Nothing
        End If
    End Function
End Class
