' Flags unsaved changes by appending a warning template to one chosen control, and puts back that
' control's original template when the state is cleared. Watched controls are scanned recursively
' down to their leaf controls; painting calls the optional external action and can enable the
' control. SetWarningControl must run before anything is painted, and SetWarningsToEnableTo(True)
' is needed for the warning to show, since gEnabled starts False; restoring ignores that flag.
Imports Gizmox.WebGUI.Forms

Partial Public Class WarningOnDirty : Implements IDisposable

    ''' <summary>
    ''' Contolo a sinalizar
    ''' </summary>
    Private gCtrl As Control
    Private lblCtrl As LinkLabel

    ''' <summary>
    ''' Appended to the original template while dirty; for example, an original "Btn" becomes "Btn
    ''' AlertGravar".
    ''' </summary>
    Private gWStyle As String = "AlertGravar"
    Private gWOriginalStyle As String = ""

    Private gWatchedCtrls As List(Of Control)

    Private gEnabled As Boolean

    Private gEnableControlWhenPainted As Boolean

    Public Sub SetWarningControl(ctrl As Control)
        CleanWarningControl()
        Me.gCtrl = ctrl
        ' Captured when the control is registered, so restoring returns to the template the
        ' control had at that moment.
        gWOriginalStyle = ctrl.CustomTemplate
        ' Any click on the warning control clears the dirty state. Calling this again detaches the
        ' handler from the previous control first.
        AddHandler ctrl.Click, AddressOf PaintWarningControlToOriginalColor
    End Sub

    Public Sub SetWarningCostumeTemplate(style As String)
        gWStyle = style
    End Sub

    ''' <summary>
    ''' Starts a new watch list, whereas AddControlsToHandlerWhenDirty keeps what is already there.
    ''' </summary>
    Public Sub SetControlsToHandlerWhenDirty(ParamArray ctrl() As Control)
        gWatchedCtrls = New List(Of Control)
        AddControlsToHandlerWhenDirty(ctrl)
    End Sub
    Public Sub AddControlsToHandlerWhenDirty(ParamArray ctrl() As Control)
        If gWatchedCtrls Is Nothing Then gWatchedCtrls = New List(Of Control)
        ' A control without children is scanned itself; a container is scanned through its
        ' children instead.
        For Each c As Control In ctrl
            If c.Controls.Count = 0 Then 'nao tinha filhos
                SearchHandlersToSetIfDirty(c)
            Else
                SearchHandlersToSetIfDirty(c.Controls)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Does nothing if no watch list was ever created. Otherwise it first calls Disable, then calls
    ''' DisposeChildren on each watched control, then empties the list.
    ''' </summary>
    Public Sub ClearControlsToHandlerWhenDirty()
        If gWatchedCtrls Is Nothing Then Return

        Disable()

        For Each i As Control In gWatchedCtrls
            i.DisposeChildren
        Next

        gWatchedCtrls = New List(Of Control)

    End Sub

    ''' <summary>
    ''' Warning assume que esta activado ou desactivado
    ''' </summary>
    Public Sub SetWarningsToEnableTo(enabledValue As Boolean)
        Me.gEnabled = enabledValue
    End Sub

    Public Sub SetOriginalWarningControlTemplate()
        PaintWarningControlToOriginalColor(Nothing, Nothing)
    End Sub

    Private _IsInEditMode As Boolean

    ''' <summary>
    ''' Setting the property does not store the value directly: the paint routines set
    ''' _IsInEditMode. Setting True therefore marks edit mode even when there is no warning control
    ''' or warnings are off, though nothing is restyled in that case.
    ''' </summary>
    Public Property IsInEditMode As Boolean
        Get
            Return _IsInEditMode
        End Get
        Set(value As Boolean)
            If value = True Then
                PaintWarningControl(Nothing, Nothing)
            Else
                PaintWarningControlToOriginalColor(Nothing, Nothing)
            End If
        End Set
    End Property

    Dim _dirtyChangedExternalAction As Action

    Public Sub SetExternalActionToDirtyChanged(ByVal action As Action)
        _dirtyChangedExternalAction = action
    End Sub


    ''' <summary>
    ''' Quando estiver a sinalizar se existem alteracoes, se for verdadeiro enablea o botao, caso contrario disabled
    ''' </summary>
    Public Sub EnableButtonWhenPainted(enableIt As Boolean)
        gEnableControlWhenPainted = enableIt
    End Sub

    ''' <summary>
    ''' Restyles only when a warning control exists and warnings are enabled. The external action
    ''' fires after the restyle, so it observes the new state.
    ''' </summary>
    Private Sub PaintWarningControl(sender As Object, e As EventArgs)
        _IsInEditMode = True
        If gCtrl IsNot Nothing AndAlso gEnabled = True Then
            gCtrl.CustomTemplate = String.Join(" ", gCtrl.CustomTemplate, gWStyle)
            MilaLia.Gizmox.Style.Styler.ForceApply(gCtrl)
            If _dirtyChangedExternalAction IsNot Nothing Then _dirtyChangedExternalAction.Invoke()
            If Me.gEnableControlWhenPainted = True Then gCtrl.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Always clears edit mode and, unlike painting, restores the template even when warnings are
    ''' disabled.
    ''' </summary>
    Private Sub PaintWarningControlToOriginalColor(sender As Object, e As EventArgs)
        _IsInEditMode = False
        If gCtrl IsNot Nothing Then
            gCtrl.CustomTemplate = gWOriginalStyle
            MilaLia.Gizmox.Style.Styler.ForceApply(gCtrl)
            If _dirtyChangedExternalAction IsNot Nothing Then
                _dirtyChangedExternalAction.Invoke()
            End If
        End If
    End Sub
    ''' <summary>
    ''' recursivo --> quando tem filhos
    ''' </summary>
    ''' <param name="ctrl"></param>
    Private Sub SearchHandlersToSetIfDirty(ctrl As Control.ControlCollection)
        ' Each item goes through the single-control overload, and any item with children is
        ' recursed into, so nested containers are covered at every depth.
        For Each item As Control In ctrl
            SearchHandlersToSetIfDirty(item)
            If item.HasChildren Then
                SearchHandlersToSetIfDirty(item.Controls)
            End If
        Next

    End Sub


    Private Sub Enable()

        For Each c As Control In gWatchedCtrls
            If c.Controls.Count = 0 Then 'nao tinha filhos
                SearchHandlersToSetIfDirty(c)
            Else
                SearchHandlersToSetIfDirty(c.Controls)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Detaches the click handler before dropping the reference, so a replaced control no longer
    ''' clears the dirty state.
    ''' </summary>
    Private Sub CleanWarningControl()
        If gCtrl IsNot Nothing Then
            RemoveHandler gCtrl.Click, AddressOf PaintWarningControlToOriginalColor
            gCtrl = Nothing
        End If
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Guarded by disposedValue, so a second Dispose call does no cleanup.
        If Not Me.disposedValue Then
            If disposing Then
                Disable()
                CleanWarningControl()
                gWatchedCtrls = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
