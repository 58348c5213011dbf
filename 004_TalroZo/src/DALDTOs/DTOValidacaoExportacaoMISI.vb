' Bundles the results of one validation run for a given TipoProgramaValidacaoMISI as four separate
' error lists, one per error DTO type. The constructor stores them without checks, and nothing
' here merges or counts them.
Namespace DALDTOs
Public Class DTOValidacaoExportacaoMISI

    Public Property Tipo_Programa As TipoProgramaValidacaoMISI
    Public Property Erros_SemDataMatricula As List(Of DTOValidacaoMISIDataMatricula)
    Public Property Erros_Aluno As List(Of DTOValidacaoMISIErrosAluno)
    Public Property Erros_Docente As List(Of DTOValidacaoMISIDocentes)
    Public Property Erros_Outros As List(Of DTOValidacaoMISIOutros)

#Region "Construtor"

    Public Sub New(ByVal TipoPrograma As TipoProgramaValidacaoMISI, ByVal ErrosSemDataMatricula As List(Of DTOValidacaoMISIDataMatricula),
                   ByVal ErrosAluno As List(Of DTOValidacaoMISIErrosAluno),
                   ByVal ErrosDocente As List(Of DTOValidacaoMISIDocentes),
                   ByVal ErrosOutros As List(Of DTOValidacaoMISIOutros))
        ' Each list is stored by reference and may be Nothing or empty, so code reading the errors
        ' must handle both cases.
        _Tipo_Programa = TipoPrograma
        _Erros_SemDataMatricula = ErrosSemDataMatricula
        _Erros_Aluno = ErrosAluno
        _Erros_Docente = ErrosDocente
        _Erros_Outros = ErrosOutros


    End Sub

#End Region
End Class
End Namespace
