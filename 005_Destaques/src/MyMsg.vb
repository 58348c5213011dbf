Imports Gizmox.WebGUI.Forms

''' <summary>
''' The messages this part shows to the user.
''' </summary>
Friend Class MyMsg
    ''' <summary>
    ''' A warning with an OK button.
    ''' </summary>
    Friend Shared Sub W(message As String)
        MessageBox.Show(message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub
End Class
