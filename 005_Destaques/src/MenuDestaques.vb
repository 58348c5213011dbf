Imports Gizmox.WebGUI.Forms

''' <summary>
''' The notice editor screen, only as far as the files name it: EditorAspxBox marks its two save
''' buttons (one per section) when the editor page changes a message.
''' </summary>
Public Class MenuDestaques
    Inherits UserControl

    Friend btGravar1 As New Button
    Friend btGravar2 As New Button
End Class
