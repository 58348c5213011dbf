' Handles adult-education (EFA) and modular-training student work: it loads certified hours and
' per-module evaluations, saves student identity records, and reads the configuration flag for
' each training area. Each save runs inside SyncLock lockObj. A new record gets a process number
' from DaNumeroProcessoDisponivel. The prior state is logged, change date and time are stamped,
' and only then is the record saved, so a log entry always comes before the write.
Imports InovarDal
Imports InovarDal.EFAOrmModel
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALIDENT
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Imports TalroZo.EnsinoBasico
Imports SubSonic

Namespace GLOBAL_
Partial Public Class AlunoService


#Region "EFA"

    Public Function CarregaTotalHorasCertificacao(idAluno As Integer) As List(Of Tuple(Of Integer, String, Integer))
        ' Merges two result sets. The first sums CargaHoraria per subject over certified school
        ' modules. The second sums CargaHorariaUnidade over certified national-catalogue units
        ' under the fixed id -1. Because the second select has no GROUP BY, it always returns one
        ' row, with a null total when nothing matches. The catalogue database name is spliced into
        ' the text, while the student id is passed as a parameter.
        Dim strSQLf = $"select Pk_Disciplina IdDisciplina, C_Disciplina.Designacao, sum(CargaHoraria) CargaHoraria 
From EFA_Turma T 
Join EFA_Matricula M On t.Id = m.IdTurma 
Join EFA_MatriculaModulo MM on m.Id = MM.IdMatricula 
join C_Modulo on mm.IdModuloEscolar = Pk_Modulo 
Join C_Disciplina On Fk_Disciplina = Pk_Disciplina 
where Cerificado = 1 and IdAluno = @idAluno 
Group By Pk_Disciplina, C_Disciplina.Designacao 
union 
Select -1 IdDisciplina, 'Formação tecnológica' Designacao, sum(CargaHorariaUnidade) CargaHoraria 
from EFA_Turma T 
join EFA_Matricula M on t.Id = m.IdTurma 
Join EFA_MatriculaModulo MM on m.Id = MM.IdMatricula 
join {SQL.GetBdName([Shared].BdItem.CatalogoNacional)}.dbo.Cursos_UFCD On mm.IdModuloUFCD = PK_Curso_UFCD 
Where Cerificado = 1 And idAluno = @idAluno"
        ' Runs against the Prc database, with the idAluno parameter bound to both halves of the
        ' union.
        Dim qResult = SQL.Q([Shared].BdItem.Prc, strSQLf, SQL.Parameter(Of Integer)("idAluno", idAluno))

        Dim result As New List(Of Tuple(Of Integer, String, Integer))
        For Each item As DataRow In qResult.Rows
            ' Each row becomes (subject id, designation, hours). An id of -1 marks the
            ' technological-training total from the second half of the query.
            result.Add(Tuple.Create(Of Integer, String, Integer)(DataRows.Try(item, "IdDisciplina", 0), DataRows.Try(item, "Designacao"), DataRows.Try(item, "CargaHoraria", 0)))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Returns one evaluation DTO per module of the student's enrolment in the given class. The
    ''' enrolment is looked up first, because its Id selects the enrolment modules.
    ''' </summary>
    Public Function CarregaAvaliacaoAlunoEFA(idAluno As Integer, idTurma As Integer) As List(Of DTOHablitacoes)
        Dim matricula = DataAcessFactorys.EFAFactory.GetMatricula(idTurma, idAluno)
        Dim turmaModulos = DataAcessFactorys.EFAFactory.GetModulosTurmaByIdTurma(idTurma)
        Dim matriculaModulos = DataAcessFactorys.EFAFactory.GetModulosMatricula(matricula.Id)


        ' Distinct ids are gathered so the catalogue units and school modules each load in a
        ' single query, not one per module.
        Dim idsCatalogoNacional = matriculaModulos.Select(Function(x) x.IdModuloUFCD).Distinct.ToList()
        Dim idsDisciplinaModulo = matriculaModulos.Select(Function(x) x.IdModuloEscolar).Distinct.ToList()
        Dim catalogoNacional = New DALMISI.Cursos_UfcdCollection() _
            .Where(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd, idsCatalogoNacional) _
            .Load() _
            .GetList()
        Dim deliberacoesGestor = New DALEducacaoFormacaoAdultos.ModuloCollection() _
            .Where(DALEducacaoFormacaoAdultos.Modulo.Columns.Pk_Modulo, idsDisciplinaModulo) _
            .Load() _
            .GetList()
        Dim result As New List(Of DTOHablitacoes)

        ' Every module starts as technological training with subject id -1. A school module
        ' (IdModuloEscolar > 0) sets the name, code and real subject. A catalogue unit
        ' (IdModuloUFCD > 0) then overrides only the name and code. So when both ids are set, the
        ' unit name is shown under the school subject.
        For Each mm In matriculaModulos
            Dim designacaoDisciplinaModulo = ""
            Dim codigoDisciplinaModulo = ""
            Dim designacaoDisciplina = "Formação Tecnológica"
            Dim idDisciplina = -1
            If mm.IdModuloEscolar > 0 Then
                Dim dm = deliberacoesGestor.FirstOrDefault(Function(x) x.Pk_Modulo = mm.IdModuloEscolar)
                designacaoDisciplinaModulo = dm.Designacao
                codigoDisciplinaModulo = dm.CodigoDesignativo
                idDisciplina = dm.Fk_Disciplina
                ' Loads the subject by its key once per school module, to get its designation.
                designacaoDisciplina = (New DALEducacaoFormacaoAdultos.Disciplina(dm.Fk_Disciplina)).Designacao
            End If
            If mm.IdModuloUFCD > 0 Then
                Dim cn = catalogoNacional.FirstOrDefault(Function(x) x.Pk_Curso_Ufcd = mm.IdModuloUFCD)
                designacaoDisciplinaModulo = cn.Ufcd
                codigoDisciplinaModulo = cn.CodigoUFCD
            End If

            ' The module date is passed as zero-padded day-month-year text, along with the
            ' certified flag and the evaluation.
            result.Add(New DTOHablitacoes(mm.Id, designacaoDisciplinaModulo, designacaoDisciplina, mm.Cerificado, Dates.To_ddmmyyyy_ZeroPadded(mm.Data), mm.Avaliacao, idDisciplina))
        Next

        Return result
    End Function

    Function GravaAlunoEFA(AlunoIdent As IdentAluno,
                           IDEscola As Integer,
                           NovoAluno As Boolean,
                           user As String,
                           ip As String,
                           guid As String) As IdentAluno
        ' The lock keeps number assignment and saving in one step. Since the number is the last
        ' used plus one, two new students saved at once could otherwise get the same number.
        SyncLock lockObj
            Dim logService As EnsinoBasico.LogService = New EnsinoBasico.LogService(user, ip)

            If NovoAluno Then
                AlunoIdent.NumeroProcesso = DaNumeroProcessoDisponivel(IDEscola)
            End If

            ' Logs a copy of the stored record, loaded by primary key, so the log shows the state
            ' before this save.
            logService.SetLog(Of IdentAluno)(guid, New IdentAluno(AlunoIdent.Pk_IdentAluno))
            AlunoIdent.Data_Alt = Now
            AlunoIdent.Hora_Alt = Now
            ' A zero process number stops the save. For example, an existing student with number 0
            ' logs "Novo aluno: Não // Pk_IdentAluno: 15" and the method returns Nothing.
            If AlunoIdent.NumeroProcesso = 0 Then
                Dim log As New DALEducacaoFormacaoAdultos.Log()
                log.Tipo = "LogCriacaoIdentificacao"
                log.Descricao = "Novo aluno: " & If(NovoAluno, "Sim", "Não") & " // Pk_IdentAluno: " & AlunoIdent.Pk_IdentAluno
                log.Save(user)
                Return Nothing
            End If

            ' The audit user string is built from user and ip with 255 passed as the limit.
            AlunoIdent.Save(UtilService.BuildBySubSonic(user, ip, 255))

            Return AlunoIdent
        End SyncLock
    End Function

    ''' <summary>
    ''' Follows the same steps as GravaAlunoEFA but has no zero-number check, so the record is saved
    ''' whatever its process number.
    ''' </summary>
    Function GravaAlunoFModulares(AlunoIdent As IdentAluno,
                                  IDEscola As Integer,
                                  NovoAluno As Boolean,
                                  user As String,
                                  ip As String,
                                  guid As String) As IdentAluno
        SyncLock lockObj
            Dim logService As EnsinoBasico.LogService = New EnsinoBasico.LogService(user, ip)

            If NovoAluno Then
                AlunoIdent.NumeroProcesso = DaNumeroProcessoDisponivel(IDEscola)
            End If

            logService.SetLog(Of IdentAluno)(guid, New IdentAluno(AlunoIdent.Pk_IdentAluno))
            AlunoIdent.Data_Alt = Now
            AlunoIdent.Hora_Alt = Now
            AlunoIdent.Save(UtilService.BuildBySubSonic(user, ip, 255))

            Return AlunoIdent
        End SyncLock
    End Function


    Function GravaAlunoBasico(alunoIdent As IdentAluno,
                              dadosExtraFiliacaoPai As Filiacao,
                              dadosExtraFiliacaoMae As Filiacao,
                              user As String,
                              ip As String,
                              guid As String,
                              idUtilizador As Integer,
                              ImportacaoFichTxt As Boolean) As IdentAluno


        SyncLock lockObj
            Dim logService As EnsinoBasico.LogService = New EnsinoBasico.LogService(user, ip)

            ' A blank or whitespace name returns the object unchanged, with nothing logged or
            ' saved.
            If String.IsNullOrWhiteSpace(alunoIdent.Nome) Then
                Return alunoIdent
            End If


            ' Only new records get a number. During a text-file import, a non-zero number already
            ' present is kept (empty Then branch), and a new one is assigned only when it is
            ' missing or zero.
            If alunoIdent.IsNew Then

                'N.Processo
                If ImportacaoFichTxt = True Then
                    If alunoIdent.NumeroProcessoHasValue AndAlso alunoIdent.NumeroProcesso <> 0 Then
                    Else
                        alunoIdent.NumeroProcesso = DaNumeroProcessoDisponivel(alunoIdent.Fk_Escola)
                    End If
                Else
                    alunoIdent.NumeroProcesso = DaNumeroProcessoDisponivel(alunoIdent.Fk_Escola)
                End If
            End If

            PaisEmissorDocumento.Aplica(alunoIdent)

            ' Re-reads the stored record by key so that LogIdentificacao can compare the old and
            ' new values.
            Dim alunoIdentOrig As New IdentAluno(alunoIdent.Pk_IdentAluno)

            ' Parent records are fetched or created only when extra parent data is supplied;
            ' otherwise Nothing is passed to the logger.
            Dim novoAlunoFiliacioPai = If(dadosExtraFiliacaoPai Is Nothing,
                                          Nothing,
                                          FiliacaoService.GetFiliacaoPaiOrNew(alunoIdent.Pk_IdentAluno)
                                         )

            Dim novoAlunoFiliacioMae = If(dadosExtraFiliacaoMae Is Nothing,
                                          Nothing,
                                          FiliacaoService.GetFiliacaoMaeOrNew(alunoIdent.Pk_IdentAluno)
            )

            logService.SetLog(Of IdentAluno)(guid, alunoIdentOrig)
            LogIdentificacao.Log(alunoIdentOrig, alunoIdent, novoAlunoFiliacioPai, dadosExtraFiliacaoPai, novoAlunoFiliacioMae, dadosExtraFiliacaoMae, idUtilizador, ip)

            alunoIdent.Data_Alt = Now
            alunoIdent.Hora_Alt = Now
            ' Unlike the EFA save, a zero number returns the unsaved object rather than Nothing,
            ' after the change log has already been written.
            If alunoIdent.NumeroProcesso = 0 Then
                Return alunoIdent
            End If

            Dim userFull = UtilService.BuildBySubSonic(user, ip, 255)
            ' The student is saved before the parent records and the supplier update, so those
            ' steps see the stored student.
            alunoIdent.Save(userFull)
            If dadosExtraFiliacaoPai IsNot Nothing Then
                FiliacaoService.Save(dadosExtraFiliacaoPai, user, ip)
            End If
            If dadosExtraFiliacaoMae IsNot Nothing Then
                FiliacaoService.Save(dadosExtraFiliacaoMae, user, ip)
            End If

            Dim serviceForn As New FornecedoresService()

            ' The supplier update uses its own audit string: the user prefixed with "AFA-" and a
            ' limit of 50.
            Dim userFullCriar = UtilService.BuildBySubSonic("AFA-" + user, ip, 50)
            serviceForn.AtualizaDadosFornecedorAluno(alunoIdent, userFullCriar)

            Return alunoIdent
        End SyncLock
    End Function

    ''' <summary>
    ''' Computes the number without reserving it, for example 120 gives 121. It is called inside the
    ''' save methods' lock, which keeps it unique until the save.
    ''' </summary>
    Public Function DaNumeroProcessoDisponivel(pkEscola As Integer) As Integer
        Return DaUltimoProcessoUsado(pkEscola) + 1
    End Function

    ''' <summary>
    ''' The value comes from the last configuration row loaded. With no rows it stays False.
    ''' </summary>
    Public Function VerificaWinGaEFA() As Boolean
        Dim c = New DALEducacaoFormacaoAdultos.ConfiguracaoDiversosCollection().Load()
        Dim bWingaEfa As Boolean
        For Each oa As DALEducacaoFormacaoAdultos.ConfiguracaoDiversos In c
            bWingaEfa = oa.UsaProgramaWinga
        Next
        Return bWingaEfa
    End Function

    ''' <summary>
    ''' Reads the same flag from the modular-training configuration, with the same last-row rule and
    ''' a False default.
    ''' </summary>
    Public Function VerificaWinGaFModulares() As Boolean
        Dim c = New DALFormacoes.ConfiguracaoDiversoCollection().Load()
        Dim bWingaFmod As Boolean
        For Each oa As DALFormacoes.ConfiguracaoDiverso In c
            bWingaFmod = oa.UsaProgramaWinga
        Next
        Return bWingaFmod
    End Function

#End Region

End Class
End Namespace
