Imports MilaLia.Core
Imports DW
Imports DWCalculos

Partial Public Class ExportacaoGERE_Avaliacoes

''' <summary>
''' Typed record with one property per column of the table built by GetDatatableStructure, in the
''' same order. The absence columns are named FaltasInjustificadas, FaltasJustificadas and
''' FaltasDisciplinares. Ages and counts are Integer here, while the table stores every value as
''' text.
''' </summary>
Public Class Result
  Property AnoLetivo As Integer

#Region "Aluno"
  Property HashNif As String
  Property HashDoc As String
  Property HashNomeNascimento As String
  Property Idade15Set As Integer
  Property Idade31Dez As Integer
  Property Sexo As String
  Property Naturalidade As String
  Property Nacionalidade As String
  Property Morada As String
  Property ConcelhoResidencia As String
  Property FreguesiaResidencia As String
  Property TamanhoAgregadoFamiliar As Integer
#End Region

#Region "Matrícula"
  Property Agrupamento As String
  Property Escola As String
  Property Curso As String
  Property Ano As String
  Property Turma As String
  Property AnoNaTurma As String
  Property NivelNaTurma As String
  ''' <summary>
  ''' Most yes/no columns are Boolean here, whereas the table writes "Sim"/"Não" through
  ''' BoolToString. CurriculoAlternativo and Averbamento are strings instead.
  ''' </summary>
  Property TemComputador As Boolean
  Property TemInternet As Boolean
  Property EscalaoASE As String
  Property EscalaoAbonoFamília As String
  Property UsaTransporteEscolar As Boolean
  Property EnsinoArticulado As Boolean
  Property NEE As Boolean
  Property AEC As Boolean
  Property ReduzTurma As Boolean
  Property PIEF As Boolean
  Property CEI As Boolean
  Property CurriculoAlternativo As String
  Property Situacao As String
  Property DataSituacao As String
  Property Averbamento As String
#End Region

#Region "Familia"
  ''' <summary>
  ''' Mother, father and guardian share one shape; only the guardian adds Parentesco.
  ''' </summary>
  Property Mae_Idade15Set As Integer
  Property Mae_Idade31Dez As Integer
  Property Mae_CP4CP3Localidade As String
  Property Mae_Nacionalidade As String
  Property Mae_Naturalidade As String
  Property Mae_AreaProfissional As String
  Property Mae_SituacaoEmprego As String
  Property Mae_FormacaoAcademica As String

  Property Pai_Idade15Set As Integer
  Property Pai_Idade31Dez As Integer
  Property Pai_CP4CP3Localidade As String
  Property Pai_Nacionalidade As String
  Property Pai_Naturalidade As String
  Property Pai_AreaProfissional As String
  Property Pai_SituacaoEmprego As String
  Property Pai_FormacaoAcademica As String

  Property EE_Idade15Set As Integer
  Property EE_Idade31Dez As Integer
  Property EE_Parentesco As String
  Property EE_CP4CP3Localidade As String
  Property EE_Nacionalidade As String
  Property EE_Naturalidade As String
  Property EE_AreaProfissional As String
  Property EE_SituacaoEmprego As String
  Property EE_FormacaoAcademica As String
#End Region

#Region "Faltas"
  ''' <summary>
  ''' These correspond to the columns that GetDatatableStructure creates only when apenasInscricoes
  ''' is False.
  ''' </summary>
  Property Disciplina As String
  Property Momento As String
  Property Avaliacao As String
  Property FaltasInjustificadas As Integer
  Property FaltasJustificadas As Integer
  Property FaltasDisciplinares As Integer
#End Region
End Class

End Class
