' Receives "message" events from the hosted page and copies the sent text into session state for
' the active editor box, 1 or 2. It then switches that box's save button, on the menu held in
' session, to the red save icon while the button is enabled. The menu and the texts are passed
' between this box and other code only through session keys.
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.Hosts

Public Class EditorAspxBox
    Inherits AspPageBox
    Private dirtyWarning As WarningOnDirty

    Public Sub New()
        dirtyWarning = New WarningOnDirty
    End Sub

    ''' <summary>
    ''' Reads the menu from session on every access, so the session must already hold it under
    ''' "RefMenuDestaques" before any message event arrives.
    ''' </summary>
    Private ReadOnly Property RefMenu As MenuDestaques
        Get
            Return CType(System.Web.HttpContext.Current.Session.Item("RefMenuDestaques"), MenuDestaques)
        End Get
    End Property


    Protected Overrides Sub FireEvent(ByVal objEvent As IEvent)
        If objEvent.Type = "message" Then
            With RefMenu
                ' "CaixaAtiva" selects which of the two editor boxes sent the text; any value
                ' other than 1 or 2 is ignored.
                Select Case CInt(objEvent("CaixaAtiva"))
                    Case 1
                        System.Web.HttpContext.Current.Session.Item("Mensagem1") = objEvent("messagetext")

                        ' The icon changes only while the button is enabled, so a disabled save
                        ' button keeps its current image.
                        If .btGravar1.Enabled Then
                            .btGravar1.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.saveRed)
                            .btGravar1.BackgroundImageLayout = ImageLayout.Center
                        End If
                    Case 2
                        System.Web.HttpContext.Current.Session.Item("Mensagem2") = objEvent("messagetext")
                        If .btGravar2.Enabled Then
                            .btGravar2.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.saveRed)
                            .btGravar2.BackgroundImageLayout = ImageLayout.Center
                        End If
                End Select
            End With
        End If
    End Sub
End Class
