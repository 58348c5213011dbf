' Prints the P051I report for one enrolment in a class. It reads the class roster from the web
' service and keeps only rows matching the enrolment id. It maps those rows into director-of-class
' list DTOs and loads the class subjects with a fixed 50 percentage. It then forwards everything
' to another builder, whose byte result is returned unchanged.
Imports i9.Services
Imports MilaLia.Auxilio
Imports MilaLia.Core.Shared.Configuration
Imports MilaLia.Core.Shared
Imports BriteRix
Imports BriteRix.DAL
Imports BriteRix.DALDTOs
Imports CDRs = BriteRix.DALCDRs
Imports DTOs = BriteRix.DALDTOs

Imports CoreDAL.DAL
Imports CoreDAL.DALDTOs

Imports ServicesGen = MilaLia.Core.Services

Namespace Consulta.Impressao
Public Class P051

    ''' <summary>
    ''' Each P051 instance keeps its own service object, which is reused across calls on that
    ''' instance.
    ''' </summary>
    Private ServicoTurma As New TurmaService

    Public Function ImprimeP051I(ByVal idTurma As Integer, ByVal idMatricula As Integer, ByVal idDaEscola As Integer, ByVal idAluno As Integer, ByVal dataInicio As Date, ByVal dataFim As Date, ByVal ordemNaturalModulos As Boolean,
                                 ByVal anoCurricular123 As Boolean, ByVal codigoEscolaMISI As String, ByVal pkMomentoAvaliacao As String, ByVal nomeTurma As String, ByVal anoLetivoTexto As String, anoLectivoPeriodoActivoTexto As String,
                                 ByVal tituloDT As String, ByVal nomeMod As String, tipo As DownloadContentType, AnoLetivo As Integer, ByVal mostraAvaliacaoQualitativa As Boolean, ByVal IncluirFCT As Boolean) As Byte()

        Dim BO As New TalroZo.Profissional.P051I

        Dim turmaWebService = New BriteRix.DAL.TurmaWebService
        ' The same value goes to the subject lookup and to the report builder, so both work with
        ' one percentage.
        Dim percEsc As Double = 50

        ' If no roster row matches the enrolment, the list passed on is empty rather than an error
        ' being raised here.
        Dim ListaAlunos = From x In turmaWebService.GetListaAlunosTurma_InovarAlunos(idTurma) Where x._IDMatricula = idMatricula
        Dim lstAlunosTurma = (From x In ListaAlunos
                            Select New BriteRix.DALDTOs.DTOListaAlunosDirectorTurma(x._NumOrdem, x._FKAluno, x._NomeAluno, x._Idade, x._Processo, x._IDMatricula)).ToList()

        Dim disciplinas = ServicoTurma.DaListaDisciplinasTurma(idTurma, percEsc)

        ' Arguments are positional, so their order must match the builder's signature; the literal
        ' flags fix those options whatever the caller passes.
        Return BO.ImprimeP051I(lstAlunosTurma, idTurma, idMatricula, idDaEscola, idAluno,
                               dataInicio, dataFim, ordemNaturalModulos, False,
                               disciplinas, percEsc, False, True,
                               anoCurricular123, True, True, True, codigoEscolaMISI, pkMomentoAvaliacao, nomeTurma, anoLetivoTexto, anoLectivoPeriodoActivoTexto,
                               tituloDT, mostraAvaliacaoQualitativa, True, False, nomeMod, tipo, AnoLetivo, IncluirFCT, True, 0, 0, True, True)

    End Function

End Class
End Namespace
