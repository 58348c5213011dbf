Imports Gizmox.WebGUI.Forms

''' <summary>
''' The other half of WarningOnDirty: hooks the change events of the watched controls to the
''' dirty painting, and unhooks them.
''' </summary>
Partial Public Class WarningOnDirty

    ''' <summary>
    ''' Watches one control: any change of its value paints the warning control.
    ''' </summary>
    Private Sub SearchHandlersToSetIfDirty(ctrl As Control)
        If gWatchedCtrls Is Nothing Then gWatchedCtrls = New List(Of Control)
        If Not gWatchedCtrls.Contains(ctrl) Then gWatchedCtrls.Add(ctrl)
        ' Unhooked first, so watching a control twice paints once per change.
        SetDirtyHandler(ctrl, False)
        SetDirtyHandler(ctrl, True)
    End Sub

    ''' <summary>
    ''' Stops watching: every watched control's change events are unhooked.
    ''' </summary>
    Private Sub Disable()
        If gWatchedCtrls Is Nothing Then Return
        For Each c As Control In gWatchedCtrls
            SetDirtyHandler(c, False)
        Next
    End Sub

    Private Sub SetDirtyHandler(ctrl As Control, hook As Boolean)
        If TypeOf ctrl Is CheckBox Then
            If hook Then AddHandler DirectCast(ctrl, CheckBox).CheckedChanged, AddressOf PaintWarningControl Else RemoveHandler DirectCast(ctrl, CheckBox).CheckedChanged, AddressOf PaintWarningControl
        ElseIf TypeOf ctrl Is RadioButton Then
            If hook Then AddHandler DirectCast(ctrl, RadioButton).CheckedChanged, AddressOf PaintWarningControl Else RemoveHandler DirectCast(ctrl, RadioButton).CheckedChanged, AddressOf PaintWarningControl
        ElseIf TypeOf ctrl Is ComboBox Then
            If hook Then AddHandler DirectCast(ctrl, ComboBox).SelectedIndexChanged, AddressOf PaintWarningControl Else RemoveHandler DirectCast(ctrl, ComboBox).SelectedIndexChanged, AddressOf PaintWarningControl
        ElseIf TypeOf ctrl Is DateTimePicker Then
            If hook Then AddHandler DirectCast(ctrl, DateTimePicker).ValueChanged, AddressOf PaintWarningControl Else RemoveHandler DirectCast(ctrl, DateTimePicker).ValueChanged, AddressOf PaintWarningControl
        ElseIf TypeOf ctrl Is TextBox Then
            If hook Then AddHandler ctrl.TextChanged, AddressOf PaintWarningControl Else RemoveHandler ctrl.TextChanged, AddressOf PaintWarningControl
        End If
    End Sub

End Class
