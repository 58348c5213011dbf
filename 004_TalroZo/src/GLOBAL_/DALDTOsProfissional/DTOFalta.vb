' Holds one entry's data; Tipo is set independently of the FK_TipoFalta integer key, and
' HoraInicio/HoraTermo are unparsed strings.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTOFalta
    Property Data As Date
    Property Tempo As String
    Property Tipo As TipoFalta

    Property PK_LinhaMatriculaFalta As Integer
    Property FK_TipoFalta As Integer
    Property PK_Modulo As Integer
    Property Codigo_Modulo As String
    Property Nome_Modulo As String
    Property HoraInicio As String
    Property HoraTermo As String
End Class
End Namespace
