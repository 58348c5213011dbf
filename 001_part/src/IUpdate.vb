''' <summary>
''' Contract for a numbered update step that Run applies to a config path.
''' </summary>
Public Interface IUpdate
    Function Version() As Integer
    Sub Run(path As String)
End Interface
