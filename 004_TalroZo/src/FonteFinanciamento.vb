''' <summary>The programmes that fund a teaching offer (their logos go on the prints' footers).</summary>
Public Enum FonteFinanciamento As Integer
    ' the only programme a file names (EB199's AEC minutes); valued from 1 in the callers' order
    FEDER = 1
End Enum
