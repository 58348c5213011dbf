Namespace DALDTOs
''' <summary>
''' What a summary resource is (SumarioRecurso.TipoRecurso): 1 a link and 2 a LusoInfo resource, both
''' saved as links; attachments are Documento.
''' </summary>
Public Enum TipoRecursoEnum
    Documento = 3
End Enum
End Namespace
