Namespace DALDTOsSASE
''' <summary>
''' The regional education directorate (DRE) the management accounts are sent to.
''' </summary>
Public Class DTODRE
End Class
End Namespace
