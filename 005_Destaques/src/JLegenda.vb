' Shows a message in a small form that closes when its label is clicked or, if a lifetime was
' given, when a timer fires after that many milliseconds. Both paths go through CloseMe, which
' tears down the timer before closing and disposing the form.
Imports MilaLia.Gizmox
Imports Gizmox.WebGUI.Forms
Public Class JLegenda
    Inherits MilaLia.Gizmox.FormBase

    Private timer As Timer

    Public Sub New()
        ' This call is required by the Gizmox Webgui Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Values are timer intervals in milliseconds; None means the form stays open until the label
    ''' is clicked.
    ''' </summary>
    Public Enum Time
        None = 0
        [Short] = 2000
        [Long] = 5000
    End Enum

    Public Sub SetMessage(ByVal message As String, ByVal lifeTime As Time)
        SetMessage(message)
        If lifeTime <> Time.None Then
            timer = New Timer
            AddHandler timer.Tick, AddressOf CloseMe

            timer.Interval = lifeTime
            timer.Enabled = True
            timer.Start()
        End If
    End Sub

    Private Sub SetMessage(ByVal message As String)
        Me.lblLegenda.Text = message
    End Sub

    Private Sub lblLegenda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLegenda.Click
        CloseMe(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Detaches the handler and clears the field before closing, so the timer cannot raise another
    ''' tick after the form is gone.
    ''' </summary>
    Private Sub CloseMe(ByVal sender As Object, ByVal e As System.EventArgs)
        If timer IsNot Nothing Then
            RemoveHandler timer.Tick, AddressOf CloseMe
            timer.Enabled = False
            timer.Stop()
            timer.Dispose()
            timer = Nothing
        End If
        Me.Close()
        Me.Dispose()
    End Sub
End Class
