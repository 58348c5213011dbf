' Reads and writes the time blocks of guardians' meetings, the pupils authorised to book each
' block, and the guardians' confirmations, through the data-access active records and the
' `DB.Select` query builder. The read methods load the blocks first. They then fetch confirmations
' for all those blocks in one batched query into dictionaries keyed by block id, and build DTOs
' from both. The save methods copy DTO fields onto records, write them only when changed, and copy
' the stored keys back into the DTOs. The remaining helpers turn lists of ids into id-to-name
' dictionaries, or build a DataTable report of confirmations for one meeting.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL

Namespace EnsinoBasico
    ''' <summary>
    ''' Holds no fields, so each call builds its own queries and records, and calls share no state.
    ''' </summary>
    Public Class BlocosReunioesEncarregadosDeEducacaoService

#Region "GetS"
        ''' <summary>
        ''' Obtem a lista de Blocos de Reunioes de Encarregados de Educacao de uma
        ''' dada Reuniao de Encarregados de Educacao
        ''' </summary>
        ''' <param name="idReuniaoEncarregadoDeEducacao"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBlocosReunioesEncaregadosDeEducacao(ByVal idReuniaoEncarregadoDeEducacao As Integer) As List(Of DALDTOs.DTOBlocoReuniaoEncarregadoDeEducao)
            Dim listDTO As New List(Of DALDTOs.DTOBlocoReuniaoEncarregadoDeEducao)
            Dim col As BlocosReuniaoEncarregadoEducacaoCollection

            ' Every block that belongs to the given meeting is loaded; an unknown meeting id gives
            ' an empty result list.
            col = New BlocosReuniaoEncarregadoEducacaoCollection().Where(BlocosReuniaoEncarregadoEducacao.Columns.Fk_ReuniaoEncarregadoEducacao, idReuniaoEncarregadoDeEducacao).Load()
            ' The confirmations dictionary is seeded with every loaded block id, so the lookup on
            ' the next line finds each block even when it has no confirmations.
            Dim confirmacoes = GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(col.Select(Function(x) x.Pk_BlocosReuniaoEncarregadoEducacao).ToList)
            ' Each block also triggers its own query for authorised pupils, so a meeting with N
            ' blocks costs N + 2 queries. The date is sent as a zero-padded day-month-year string.
            listDTO.AddRange(col.Select(Function(x) New DALDTOs.DTOBlocoReuniaoEncarregadoDeEducao(x.Pk_BlocosReuniaoEncarregadoEducacao, x.Fk_ReuniaoEncarregadoEducacao, x.Data.To_ddmmyyyy_ZeroPadded, x.Hora, x.NumeroMaximoDeParticipantes, confirmacoes(x.Pk_BlocosReuniaoEncarregadoEducacao), GetListaAlunosAutorizadosBloco(x.Pk_BlocosReuniaoEncarregadoEducacao))))
            Return listDTO

        End Function
        ''' <summary>
        ''' Obtem a lista de alunos autorizados a participar em um dado bloco de reunioes de EE
        ''' </summary>
        ''' <param name="idBlocoReuniaoEE">ID do Bloco de reuniões</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetListaAlunosAutorizadosBloco(ByVal idBlocoReuniaoEE As Integer) As List(Of DALDTOs.DTOAlunoBlocoReuniaoEncarregadoDeEducao)
            ' Returns one DTO per authorisation row of the block, and an empty list when none
            ' exist.
            Dim col = New AlunosBlocosReuniaoEncarregadoEducacaoCollection().Where(AlunosBlocosReuniaoEncarregadoEducacao.Columns.Fk_BlocoReuniaoEncarregadoEducacao, idBlocoReuniaoEE).Load()

            Return col.Select(Function(x) New DALDTOs.DTOAlunoBlocoReuniaoEncarregadoDeEducao(x.Pk_AlunosBlocosReuniaoEncarregadoEducacao, x.Fk_BlocoReuniaoEncarregadoEducacao, x.Fk_Aluno)).ToList
        End Function

        ''' <summary>
        ''' Obtem as inscrições a cada bloco para um dado aluno.
        ''' Só obtem as inscrições de alunos autorizados a participar
        ''' </summary>
        ''' <param name="idReuniaoEncarregadoDeEducacao">ID da reunião de EE</param>
        ''' <param name="idAluno">Id do aluno</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetInscricoesBlocosReunioesEncaregadosDeEducacao(ByVal idReuniaoEncarregadoDeEducacao As Integer, ByVal idAluno As Integer) As List(Of DALDTOs.DTOInscricaoBlocoReuniaoEncarregadoDeEducao)
            Dim listDTO As New List(Of DALDTOs.DTOInscricaoBlocoReuniaoEncarregadoDeEducao)
            Dim col As BlocosReuniaoEncarregadoEducacaoCollection

            col = New BlocosReuniaoEncarregadoEducacaoCollection().Where(BlocosReuniaoEncarregadoEducacao.Columns.Fk_ReuniaoEncarregadoEducacao, idReuniaoEncarregadoDeEducacao).Load()
            Dim confirmacoes = GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(col.Select(Function(x) x.Pk_BlocosReuniaoEncarregadoEducacao).ToList)
            ' The second overload maps each block id to this pupil's confirmation key, with 0
            ' where the pupil has none. For example, blocks {5, 6} with a confirmation of key 31
            ' in block 6 give {5: 0, 6: 31}.
            Dim conf_idAluno = GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(col.Select(Function(x) x.Pk_BlocosReuniaoEncarregadoEducacao).ToList, idAluno)
            ' Unlike the list of plain blocks, the date goes into the DTO unformatted. The first
            ' argument carries the pupil's confirmation key, or 0.
            listDTO.AddRange(col.Select(Function(x) New DALDTOs.DTOInscricaoBlocoReuniaoEncarregadoDeEducao(conf_idAluno(x.Pk_BlocosReuniaoEncarregadoEducacao), x.Pk_BlocosReuniaoEncarregadoEducacao, idReuniaoEncarregadoDeEducacao, idAluno, x.Data, x.Hora, x.NumeroMaximoDeParticipantes, confirmacoes(x.Pk_BlocosReuniaoEncarregadoEducacao), GetListaAlunosAutorizadosBloco(x.Pk_BlocosReuniaoEncarregadoEducacao))))
            Return listDTO
        End Function

        Public Function GetInscricaoBlocosReunioesEncaregadosDeEducacao(ByVal idBloco As Integer, ByVal idAluno As Integer) As DALDTOs.DTOInscricaoBlocoReuniaoEncarregadoDeEducao
            Dim listDTO As New List(Of DALDTOs.DTOInscricaoBlocoReuniaoEncarregadoDeEducao)

            ' The block is loaded by its primary key. Both helpers below get a one-element list,
            ' so their dictionaries hold exactly `idBloco`.
            Dim col = New BlocosReuniaoEncarregadoEducacao(idBloco)
            Dim confirmacoes = GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(New List(Of Integer) From {idBloco})
            Dim conf_idAluno = GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(New List(Of Integer) From {idBloco}, idAluno)

            Return New DALDTOs.DTOInscricaoBlocoReuniaoEncarregadoDeEducao(conf_idAluno(col.Pk_BlocosReuniaoEncarregadoEducacao), col.Pk_BlocosReuniaoEncarregadoEducacao, col.Fk_ReuniaoEncarregadoEducacao, idAluno, col.Data, col.Hora, col.NumeroMaximoDeParticipantes, confirmacoes(col.Pk_BlocosReuniaoEncarregadoEducacao), GetListaAlunosAutorizadosBloco(col.Pk_BlocosReuniaoEncarregadoEducacao))
        End Function

        Public Function GetAlunosConfirmadosBlocoReuniao(ByVal idBloco As Integer) As List(Of DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao)
            Dim confirmacoes = GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(New List(Of Integer) From {idBloco})

            ' `idBloco` is always a key here because the helper seeds every requested id, so this
            ' returns that block's confirmations, or an empty list when there are none.
            Return confirmacoes.Try(idBloco, New List(Of DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao))
        End Function
        ''' <summary>
        ''' Builds block id → confirmations in one `IN` query. Duplicate ids in the input make
        ''' `ToDictionary` throw `ArgumentException`, so callers pass distinct block keys.
        ''' </summary>
        Private Function GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(ByVal lIDBlocosReunioesEncarregadoDeEducacao As List(Of Integer)) As Dictionary(Of Integer, List(Of DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao))
            Dim ret As Dictionary(Of Integer, List(Of DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao))
            ret = lIDBlocosReunioesEncarregadoDeEducacao.ToDictionary(Function(k) k, Function(v) New List(Of DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao))

            Dim col = DB.Select() _
                    .From(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Schema) _
                    .Where(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_BlocosReunioesEE).In(lIDBlocosReunioesEncarregadoDeEducacao) _
                    .ExecuteAsCollection(Of ConfirmacoesBlocosReuniaoEncarregadoEducacaoCollection)()

            For Each r In col
                ' The `IN` filter means every row's block id was requested and therefore seeded,
                ' so the indexer finds it.
                ret(r.Fk_BlocosReunioesEE).Add(New DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao(r.Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao, r.Fk_BlocosReunioesEE, r.Fk_Aluno, r.DataConfirmacao, r.HoraConfirmacao))
            Next

            Return ret
        End Function
        ''' <summary>
        ''' Same query narrowed to one pupil, returning block id → confirmation key with 0 meaning
        ''' "not booked". If a pupil had several confirmations in one block, the last row read would
        ''' win.
        ''' </summary>
        Private Function GetConfirmacoesBlocoReunioesEncaregadoDeEducacao(ByVal lIDBlocosReunioesEncarregadoDeEducacao As List(Of Integer), ByVal idAluno As Integer) As Dictionary(Of Integer, Integer)
            Dim ret As Dictionary(Of Integer, Integer)
            ret = lIDBlocosReunioesEncarregadoDeEducacao.ToDictionary(Function(k) k, Function(v) 0)

            Dim col = DB.Select() _
                    .From(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Schema) _
                    .Where(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_BlocosReunioesEE).In(lIDBlocosReunioesEncarregadoDeEducacao) _
                    .And(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                    .ExecuteAsCollection(Of ConfirmacoesBlocosReuniaoEncarregadoEducacaoCollection)()

            For Each r In col
                ret(r.Fk_BlocosReunioesEE) = r.Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao
            Next

            Return ret
        End Function
#End Region

#Region "Saves"
        ''' <summary>
        ''' Loads the record by the DTO's key and overwrites its four fields. It writes only when
        ''' `IsDirty` reports a change, then copies the record's key back so the returned DTO points
        ''' at the stored row.
        ''' </summary>
        Public Function SaveConfirmacaoBlocoReuniaoEncarregadoDeEducacao(ByVal d As DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao) As DALDTOs.DTOConfirmacaoBlocoReuniaoEncarregadoDeEducacao
            Dim r As New ConfirmacoesBlocosReuniaoEncarregadoEducacao(d.PK_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao)
            r.Fk_Aluno = d.FK_Aluno
            r.Fk_BlocosReunioesEE = d.FK_BlocoReuniaoEncarregadoDeEducacao
            r.HoraConfirmacao = d.HoraConfirmacao
            r.DataConfirmacao = d.DataConfirmacao
            If r.IsDirty Then r.Save()

            d.PK_ConfirmacaoBlocoReuniaoEncarregadoDeEducacao = r.Pk_ConfirmacoesBlocosReuniaoEncarregadoEducacao
            Return d
        End Function
        Public Function SaveBlocoReuniaoEncarregadoDeEducacao(ByVal d As DALDTOs.DTOBlocoReuniaoEncarregadoDeEducao) As DALDTOs.DTOBlocoReuniaoEncarregadoDeEducao
            Dim r As New BlocosReuniaoEncarregadoEducacao(d.PK_BlocoReuniaoEncarregadoDeEducacao)
            r.Fk_ReuniaoEncarregadoEducacao = d.FK_ReuniaoEncarregadoDeEducacao
            r.Hora = d.Hora
            r.Data = d.Data
            ' The DTO's `Lotacao` is stored as the block's maximum number of participants.
            r.NumeroMaximoDeParticipantes = d.Lotacao
            If r.IsDirty Then r.Save()

            d.PK_BlocoReuniaoEncarregadoDeEducacao = r.Pk_BlocosReuniaoEncarregadoEducacao

            ' Has to run after the block is saved, because each authorised pupil DTO receives the
            ' block's key through `SetFK_BlocoReuniaoEncarregadoDeEducacao`. A new block has no
            ' key before that. Authorisations already stored but absent from the list are left in
            ' place; nothing is deleted here.
            d.ListaNumProcessosAlunosAutorizados = SaveAlunoBlocosReunioesEncarregadoDeEducacao(d.ListaNumProcessosAlunosAutorizados.Select(Function(x) x.SetFK_BlocoReuniaoEncarregadoDeEducacao(r.Pk_BlocosReuniaoEncarregadoEducacao)).ToList)

            Return d
        End Function
        ''' <summary>
        ''' Changes the given DTOs in place, setting each key from its saved record, and returns the
        ''' same list instance. A DTO with key 0, as built by `GetAlunosAutorizador`, is paired with
        ''' a fresh record.
        ''' </summary>
        Public Function SaveAlunoBlocosReunioesEncarregadoDeEducacao(ByVal lIDsAlunos As List(Of DALDTOs.DTOAlunoBlocoReuniaoEncarregadoDeEducao)) As List(Of DALDTOs.DTOAlunoBlocoReuniaoEncarregadoDeEducao)
            For Each d In lIDsAlunos
                Dim r As New AlunosBlocosReuniaoEncarregadoEducacao(d.PK_AlunoBlocoReuniaoEncarregadoDeEducacao)
                r.Fk_Aluno = d.FK_Aluno
                r.Fk_BlocoReuniaoEncarregadoEducacao = d.FK_BlocoReuniaoEncarregadoDeEducacao
                If r.IsDirty Then r.Save()

                d.PK_AlunoBlocoReuniaoEncarregadoDeEducacao = r.Pk_AlunosBlocosReuniaoEncarregadoEducacao
            Next
            Return lIDsAlunos
        End Function
#End Region

#Region "Deletes"
        Public Sub DeleteConfirmacaoBlocoReuniaoEncarregadoDeEducacao(ByVal id As Integer)
            ' Removes one confirmation by its primary key.
            ConfirmacoesBlocosReuniaoEncarregadoEducacao.Delete(id)
        End Sub

#End Region

        ''' <summary>
        ''' Maps pupil id → guardian name, using the pupils' enrolments in one class. Pupils with no
        ''' enrolment in that class are absent from the result. A pupil enrolled twice in the class
        ''' keeps the guardian from the last row read.
        ''' </summary>
        Public Function GetDicIDAlunoEncarregadoDeEducacao(ByVal lIDAluno As List(Of Integer), ByVal idTurma As Integer) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)

            Dim col = DB.Select() _
                .From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(Matricula.Columns.Fk_Aluno).In(lIDAluno) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            Dim lEEs = col.Select(Function(m) m.Fk_EncarregadoEducacao).ToList
            ' Every guardian id is in the name dictionary, with a placeholder text when no
            ' guardian record exists, so the indexer below always finds it.
            Dim dic_ees_names = GetDicIDEENomeEE(lEEs)
            For Each mat In col
                ret(mat.Fk_Aluno) = dic_ees_names(mat.Fk_EncarregadoEducacao)
            Next

            Return ret
        End Function
        ''' <summary>
        ''' Same mapping, but over enrolments in any class of the given school year, found through
        ''' the join to `Turma`. A pupil with several enrolments that year keeps the last one read.
        ''' </summary>
        Public Function GetDicIDAlunoEncarregadoDeEducacaoByAno(ByVal lIDAluno As List(Of Integer), ByVal anoLetivo As Integer) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)

            Dim col = DB.Select() _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(lIDAluno) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            Dim lEEs = col.Select(Function(m) m.Fk_EncarregadoEducacao).ToList
            Dim dic_ees_names = GetDicIDEENomeEE(lEEs)
            For Each mat In col
                ret(mat.Fk_Aluno) = dic_ees_names(mat.Fk_EncarregadoEducacao)
            Next

            Return ret
        End Function
        ''' <summary>
        ''' Takes enrolment keys but returns a dictionary keyed by pupil id, not by enrolment id.
        ''' The inner join drops enrolments whose class row does not exist.
        ''' </summary>
        Public Function GetDicIDMatriculaEncarregadoDeEducacao(ByVal lIDMatriculas As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)

            Dim col = DB.Select() _
                .From(Matricula.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .Where(Matricula.Columns.Pk_Matricula).In(lIDMatriculas) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            Dim lEEs = col.Select(Function(m) m.Fk_EncarregadoEducacao).ToList
            Dim dic_ees_names = GetDicIDEENomeEE(lEEs)
            For Each mat In col
                ret(mat.Fk_Aluno) = dic_ees_names(mat.Fk_EncarregadoEducacao)
            Next

            Return ret
        End Function

        Private Function GetDicIDEENomeEE(ByVal lIDsEE As List(Of Integer)) As Dictionary(Of Integer, String)
            ' `Distinct` is needed because several pupils can share a guardian, and duplicates
            ' would make `ToDictionary` throw. For example, {7, 7, 9} where only guardian 7 exists
            ' gives {7: the guardian's name, 9: "Sem encarregado de educação"}.
            Dim ret As Dictionary(Of Integer, String) = lIDsEE.Distinct.ToDictionary(Function(x) x, Function(y) "Sem encarregado de educação")

            Dim col = DALIDENT.DB.Select() _
                .From(DALIDENT.EncarregadoEducacao.Schema) _
                .Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(lIDsEE) _
                .ExecuteAsCollection(Of DALIDENT.EncarregadoEducacaoCollection)()

            For Each ee In col
                ret(ee.Pk_EncarregadoEducacao) = ee.Nome
            Next

            Return ret
        End Function
        ''' <summary>
        ''' Has no placeholders: ids with no identity record are simply missing. Indexing such an id
        ''' in the result raises `KeyNotFoundException`.
        ''' </summary>
        Public Function GetDicIDAlunoNome(ByVal lIDAluno As List(Of Integer)) As Dictionary(Of Integer, String)
            Return DALIDENT.DB.Select() _
                .From(DALIDENT.IdentAluno.Schema) _
                .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(lIDAluno) _
                .ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)() _
                .ToDictionary(Function(x) x.Pk_IdentAluno, Function(y) y.Nome)
        End Function

        ''' <summary>
        ''' Counts all confirmations of the block and reports it full once the count reaches
        ''' capacity. A capacity of 10 with 10 confirmations gives True, and a capacity of 0 always
        ''' gives True.
        ''' </summary>
        Public Function BlocoIsFull(ByVal idBloco As Integer, ByVal lotacao As Integer) As Boolean
            Dim count As Integer
            count = DB.Select(" Count(*) ") _
                .From(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Schema) _
                .Where(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_BlocosReunioesEE).IsEqualTo(idBloco) _
                .ExecuteScalar(Of Integer)

            Return lotacao <= count
        End Function
        ''' <summary>
        ''' Reads the capacity from the stored block and then applies the same count.
        ''' </summary>
        Public Function BlocoIsFull(ByVal idBloco As Integer) As Boolean
            Dim b As New BlocosReuniaoEncarregadoEducacao(idBloco)

            Return BlocoIsFull(idBloco, b.NumeroMaximoDeParticipantes)
        End Function
        Public Function HasConfirmacoes(ByVal idBloco As Integer) As Boolean
            Dim count As Integer
            ' Same count query as `BlocoIsFull`; any confirmation at all makes the result True.
            count = DB.Select(" Count(*) ") _
                .From(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Schema) _
                .Where(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_BlocosReunioesEE).IsEqualTo(idBloco) _
                .ExecuteScalar(Of Integer)

            Return count > 0
        End Function

        Public Sub DeleteBloco(ByVal idBloco As Integer)
            ' Deletes only the block row. Its confirmations and authorisations are not touched by
            ' this method.
            GalmelioDal.DALENSINOBASICO.BlocosReuniaoEncarregadoEducacao.Delete(idBloco)
        End Sub
        Public Function GetDicNomeProfessorByID(ByVal lIDsProfessor As List(Of Integer)) As Dictionary(Of Integer, String)
            ' Seeded with an empty name for each id, so missing professors map to "". The ids need
            ' to be distinct, as they are at the report's call site.
            Dim ret As Dictionary(Of Integer, String) = lIDsProfessor.ToDictionary(Function(k) k, Function(v) "")

            Dim col = DALIDENT.DB.Select() _
                    .From(DALIDENT.Professor.Schema) _
                    .Where(DALIDENT.Professor.Columns.Pk_Professor).In(lIDsProfessor) _
                    .ExecuteAsCollection(Of DALIDENT.ProfessorCollection)()

            For Each p In col
                ret(p.Pk_Professor) = p.Nome
            Next

            Return ret
        End Function
        ''' <summary>
        ''' Builds a report of confirmations for one meeting, one row per confirmation, subject and
        ''' professor. It also adds confirmations from other classes' meetings on the same date
        ''' where the same professor teaches the same subject at the same block hour.
        ''' </summary>
        Public Function GetBlocosReunioesEncaregadosDeEducacao2(ByVal idReuniaoEncarregadoDeEducacao As Integer, ByVal anoLetivo As Integer) As DataTable
            Dim UtilService As New GLOBAL_.UtilService
            Dim dtRet As New DataTable

            ' The column order matters, because `Rows.Add` below passes its values by position.
            dtRet.Columns.Add("PeriodoTempo", GetType(String))
            dtRet.Columns.Add("Nome", GetType(String))
            dtRet.Columns.Add("Data", GetType(DateTime))
            dtRet.Columns.Add("Hora", GetType(DateTime))
            dtRet.Columns.Add("Disciplina_Turma", GetType(String))
            dtRet.Columns.Add("Professor", GetType(String))
            dtRet.Columns.Add("Turma", GetType(String))

            Dim TurmaService As New TurmaService

            ' The meeting supplies the class and the date used to find the same-day meetings of
            ' other classes.
            Dim repOBJ As New GalmelioDal.DALENSINOBASICO.ReuniaoEncarregadoEducacao(idReuniaoEncarregadoDeEducacao)
            Dim TurmaOBJ As New GalmelioDal.DALENSINOBASICO.Turma(repOBJ.Fk_Turma)

            ' Joins each confirmation of this meeting with every subject offer and professor of
            ' the meeting's class. `DISTINCT` collapses repeats that come from several offer
            ' turns.
            Dim dtFULL = DB.Select("DISTINCT " & ReuniaoEncarregadoEducacao.Columns.Pk_ReuniaoEncarregadoEducacao,
                     ReuniaoEncarregadoEducacao.DataColumn.QualifiedName,
                     BlocosReuniaoEncarregadoEducacao.Columns.Hora,
                     ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_Aluno,
                     ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.DataConfirmacao,
                     ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.HoraConfirmacao,
                     Turma.Columns.Fk_Ano,
                     Turma.Columns.Pk_Turma,
                     Turma.Columns.Designacao,
                     OfertaProfessor.Columns.Fk_Professor,
                     Disciplina.Columns.Pk_Disciplina,
                     Disciplina.Columns.NomeExtenso
                     ) _
            .From(Turma.Schema) _
            .InnerJoin(ReuniaoEncarregadoEducacao.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(BlocosReuniaoEncarregadoEducacao.Fk_ReuniaoEncarregadoEducacaoColumn, ReuniaoEncarregadoEducacao.Pk_ReuniaoEncarregadoEducacaoColumn) _
            .InnerJoin(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Fk_BlocosReunioesEEColumn, BlocosReuniaoEncarregadoEducacao.Pk_BlocosReuniaoEncarregadoEducacaoColumn) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(ReuniaoEncarregadoEducacao.Columns.Pk_ReuniaoEncarregadoEducacao).IsEqualTo(idReuniaoEncarregadoDeEducacao).ExecuteDataSet.Tables(0)

            ' Uses the same projection and joins, but the SQL text is built without a filter and a
            ' `WHERE` is appended by hand. It keeps meetings whose date equals this meeting's
            ' date, parsed with SQL Server style 105 (dd-mm-yyyy), in any class except this one.
            ' Both values go in as parameters.
            Dim DTminus = Q(ConnString.SubsonicProviderHelpers.Basico, DB.Select("DISTINCT " & ReuniaoEncarregadoEducacao.Columns.Pk_ReuniaoEncarregadoEducacao,
                         ReuniaoEncarregadoEducacao.DataColumn.QualifiedName,
                         BlocosReuniaoEncarregadoEducacao.Columns.Hora,
                         ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_Aluno,
                         ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.DataConfirmacao,
                         ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.HoraConfirmacao,
                         Turma.Columns.Fk_Ano,
                         Turma.Columns.Pk_Turma,
                         Turma.Columns.Designacao,
                         OfertaProfessor.Columns.Fk_Professor,
                         Disciplina.Columns.Pk_Disciplina,
                         Disciplina.Columns.NomeExtenso
                         ) _
                .From(Turma.Schema) _
                .InnerJoin(ReuniaoEncarregadoEducacao.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(BlocosReuniaoEncarregadoEducacao.Fk_ReuniaoEncarregadoEducacaoColumn, ReuniaoEncarregadoEducacao.Pk_ReuniaoEncarregadoEducacaoColumn) _
                .InnerJoin(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Fk_BlocosReunioesEEColumn, BlocosReuniaoEncarregadoEducacao.Pk_BlocosReuniaoEncarregadoEducacaoColumn) _
                    .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                    .BuildSqlStatement & " Where " & ReuniaoEncarregadoEducacao.DataColumn.QualifiedName &
                     " =  convert(datetime,@Data,105) And " & Turma.Columns.Pk_Turma & " <> @Pk_Turma",
                     Parameter(Of Integer)("Pk_Turma", TurmaOBJ.Pk_Turma),
                     Parameter(Of DateTime)("Data", repOBJ.Data.Date)
            )

            ' May contain duplicate pupil ids, which the `IN` lookup tolerates. Pupils from other
            ' classes are included even if none of their rows are merged later.
            Dim lAlunos = dtFULL.Distinct(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_Aluno).ToList
            lAlunos.AddRange(DTminus.Distinct(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_Aluno).ToList)

            Dim dic_IDAlunoNome = GetDicIDAlunoNome(lAlunos)

            Dim Uservice As New UtilService

            ' Only professors of this meeting's class drive the merge; rows from other classes
            ' with other professors are never added.
            Dim lProfessores = dtFULL.Distinct(OfertaProfessor.Columns.Fk_Professor)

            ' The copy starts with this meeting's rows and gains matching rows from other classes,
            ' while `dtFULL` stays intact for filtering.
            Dim dtFULLSORTED = dtFULL.Copy

            For Each idProfessor In lProfessores
                Dim dtFULL_prof = UtilService.SelectToDT(dtFULL, OfertaProfessor.Columns.Fk_Professor & " = " & idProfessor)
                Dim lDisciplinas = dtFULL_prof.Distinct(Disciplina.Columns.Pk_Disciplina)
                For Each idDisciplina In lDisciplinas
                    ' The row filter is a `DataTable` expression built by concatenating the
                    ' numeric ids.
                    Dim dtFULL_disciplina = UtilService.SelectToDT(dtFULL, OfertaProfessor.Columns.Fk_Professor & " = " & idProfessor & " AND " & Disciplina.Columns.Pk_Disciplina & " = " & idDisciplina)
                    Dim horas = dtFULL_disciplina.Distinct(Of String)(BlocosReuniaoEncarregadoEducacao.Columns.Hora)
                    For Each hora In horas
                        ' The block time is quoted as text in the filter. Both tables come from
                        ' the same select list, so `Merge` just appends rows.
                        dtFULLSORTED.Merge(GLOBAL_.UtilService.SelectToDT(DTminus, OfertaProfessor.Columns.Fk_Professor & " = " & idProfessor & " AND " & Disciplina.Columns.Pk_Disciplina & " = " & idDisciplina & " AND " & BlocosReuniaoEncarregadoEducacao.Columns.Hora & " = '" & hora & "'"))
                    Next

                Next

            Next

            Dim dic_IDProfNome As Dictionary(Of Integer, String) = GetDicNomeProfessorByID(lProfessores)

            ' Maps class → director professor id, with 0 for classes not found.
            Dim dicTurmaIDTitular As Dictionary(Of Integer, Integer) = GetDicTurmaIDDT(dtFULLSORTED.Distinct(Turma.Columns.Pk_Turma).ToList)

            ' Rows are visited in professor id order, which sets the order of the report rows.
            For Each r As DataRowView In dtFULLSORTED.Sort(OfertaProfessor.Columns.Fk_Professor)
                ' 1900-01-01 stands in for a missing confirmation date, so the DateTime column
                ' never receives `DBNull`.
                Dim DataC As Date = New Date(1900, 1, 1)

                If Not r(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.DataConfirmacao) Is DBNull.Value Then
                    DataC = r(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.DataConfirmacao)
                End If
                Dim nomeTurma As String

                ' Appends " * " when the row's professor directs that class. For example, class 12
                ' directed by professor 40 gives "name *" on rows for professor 40, and the plain
                ' name on other rows.
                nomeTurma = If(dicTurmaIDTitular(r(Turma.Columns.Pk_Turma)) = CInt(r(OfertaProfessor.Columns.Fk_Professor)), TurmaService.DaNomeTurmaComAno(r(Turma.Columns.Pk_Turma)) & " * ", TurmaService.DaNomeTurmaComAno(r(Turma.Columns.Pk_Turma)))

                ' The block time fills "PeriodoTempo" and the confirmation time fills "Hora". The
                ' pupil's name is cut to first and last name. A pupil with no identity record
                ' would make the dictionary lookup throw.
                dtRet.Rows.Add(r(BlocosReuniaoEncarregadoEducacao.Columns.Hora),
                               UtilService.DaPrimeiroUltimoNome(dic_IDAlunoNome(r(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.Fk_Aluno))),
                               DataC,
                               r(ConfirmacoesBlocosReuniaoEncarregadoEducacao.Columns.HoraConfirmacao),
                               r(Disciplina.Columns.NomeExtenso),
                               dic_IDProfNome(r(OfertaProfessor.Columns.Fk_Professor)),
                               nomeTurma
                                        )
            Next

            Return dtRet

        End Function
        Private Function GetDicTurmaIDDT(ByVal lIDTurmas As List(Of Integer)) As Dictionary(Of Integer, Integer)
            ' Every requested class starts with 0, so the lookups in the report find each class
            ' even when it has no director row.
            Dim ret = lIDTurmas.ToDictionary(Function(k) k, Function(v) 0)

            Dim col = DB.Select() _
                .From(Turma.Schema) _
                .Where(Turma.Columns.Pk_Turma).In(lIDTurmas) _
                .ExecuteAsCollection(Of TurmaCollection)()

            For Each t In col
                ret(t.Pk_Turma) = t.Fk_ProfessorDirectorTurma
            Next

            Return ret

        End Function

        ''' <summary>
        ''' Turns class order numbers into pupil ids through the enrolments of one class. Both keys
        ''' are 0, so `SaveBlocoReuniaoEncarregadoDeEducacao` fills in the block key and the save
        ''' creates new rows.
        ''' </summary>
        Public Function GetAlunosAutorizador(ByVal lNumerosAlunos As List(Of Integer), ByVal idTurma As Integer) As List(Of DALDTOs.DTOAlunoBlocoReuniaoEncarregadoDeEducao)
            Dim col = DB.Select() _
                .From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(Matricula.Columns.NumeroOrdemTurma).In(lNumerosAlunos) _
                .ExecuteAsCollection(Of MatriculaCollection)()

            Return col.Select(Function(x) New DALDTOs.DTOAlunoBlocoReuniaoEncarregadoDeEducao(0, 0, x.Fk_Aluno)).ToList
        End Function

        Public Function GetDicIDAlunooNome(ByVal lPkAlunos As List(Of Integer), ByVal idEscola As Integer) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)

            ' Distinct ids are seeded with "", so pupils missing or belonging to another school
            ' map to an empty name instead of being absent.
            ret = lPkAlunos.Distinct.ToDictionary(Function(k) k, Function(v) "")

            Dim col = DALIDENT.DB.Select() _
                    .From(DALIDENT.IdentAluno.Schema) _
                    .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(lPkAlunos) _
                    .And(DALIDENT.IdentAluno.Columns.Fk_Escola).IsEqualTo(idEscola) _
                    .ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)()

            For Each a In col
                ret(a.Pk_IdentAluno) = a.Nome
            Next

            Return ret
        End Function

        Public Function GetDicIDAlunoNumProcesso(ByVal lPkAlunos As List(Of Integer), ByVal idEscola As Integer) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)

            ' Same seeding and school filter as the name lookup, but it stores the process number
            ' as text.
            ret = lPkAlunos.Distinct.ToDictionary(Function(k) k, Function(v) "")

            Dim col = DALIDENT.DB.Select() _
                    .From(DALIDENT.IdentAluno.Schema) _
                    .Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(lPkAlunos) _
                    .And(DALIDENT.IdentAluno.Columns.Fk_Escola).IsEqualTo(idEscola) _
                    .ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)()

            For Each a In col
                ret(a.Pk_IdentAluno) = a.NumeroProcesso.ToString
            Next

            Return ret
        End Function
        Public Function GetSeReuniaoEncerrada(ByVal idReuniao As Integer) As Boolean
            ' Loads the meeting by key and reports only its closed flag.
            Dim rep As New ReuniaoEncarregadoEducacao(idReuniao)

            Return rep.Encerrada
        End Function
    End Class
End Namespace
