Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.Importacao.MatriculaElectronica.DTO


Namespace Importacao.MatriculaElectronica
''' <summary>
''' Contract for an enrolment importer: Valida fills the Dados table from the XML, the chosen rows
''' go to import or AtualizaDadosIdentificacaoMaisEncEdu, and Report and GetDadosRelatorio summarise
''' the result.
''' </summary>
Public Interface IMatriculasElectronicas

    Property Dados() As System.Data.DataTable
    ''' <summary>
    ''' Ids of pupils whose data was updated; GetDadosRelatorio in the regular-regime implementation
    ''' reads this list for the import report.
    ''' </summary>
    Property lupdatedIdentities As List(Of Integer)
    ''' <summary>
    ''' Names of pupils that could not be matched, listed in the import report.
    ''' </summary>
    Property lunknownStudents As List(Of String)
    Function DaDadosAlunoParaImportacaoMatriculasElectronicas(ByVal condicao As String, ByVal anoLectivo As Integer, ByVal anoCurricular123 As Boolean) As Aluno
    Function DaDadosAlunosPossiveis(ByVal condicao As String, ByVal anoLectivo As Integer) As List(Of Aluno)
    ''' <summary>
    ''' With refresh true, pupils who already have an enrolment in the year are left out of the
    ''' rebuilt table.
    ''' </summary>
    Function Valida(ByVal refresh As Boolean, ByVal anoCurricular123 As Boolean) As Avisos
    Function Report(ByVal pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String))
    Function DaCreatedIdentities() As List(Of Integer)
    Function DaCursosInovar() As List(Of DTOCurso)
    Function AtualizaDadosIdentificacaoMaisEncEdu(ByVal rs() As System.Data.DataRow, ByVal alteraAbonoeASE As Boolean) As AtualizarDadosResult
    Function DaTurmasInovar(ByVal idsAno As List(Of Integer), ByVal anoLetivo As Integer) As Dictionary(Of Integer, String)
    Sub SetLogImportacaoEscalao(ByVal atualizacao As Boolean, ByVal escalao As Boolean, ByVal idsAtualizados As List(Of Integer), ByVal user As String, ByVal ip As String)
    Function ObterEGravarFotos(progressReport As MilaLia.Core.Shared.ProgressReporter) As ValidationResult
    Function GetDadosRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As List(Of String)
End Interface
End Namespace
