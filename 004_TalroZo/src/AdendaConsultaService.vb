Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports TalroZo.Consulta
Imports MilaLia.Core.Linq
Imports BriteRix.DAL
Imports TalroZo.GLOBAL_

''' <summary>
''' Student-facing queries over lesson-summary addenda. Regular teaching reads the Aplicacao
''' database with addendum Aplicacao 2. Every other type reads the Profissional database with
''' Aplicacao 1. Addendum and consultation tables always come from the Compartilhada database.
''' </summary>
Public Class AdendaConsultaService

    Public Class Disciplinas
        Public Property IdDisciplina As Integer
        Public Property Disciplina As String
        Public Property NumAdendas As Integer
    End Class

    ''' <summary>
    ''' Runs GetNumNaoVisto once per subject in the enrolment matrix, so each subject costs several
    ''' database round trips.
    ''' </summary>
    Public Shared Function GetListaDeDisciplinasAlunos(matriculaId As Integer, tipo As Enumeracoes.TiposEnsino, ByVal idAluno As Integer) As List(Of Disciplinas)
        Dim consultasService As New Consulta.MatriculaService

        Dim listaDisciplinas As List(Of Disciplinas) = New List(Of Disciplinas)

        Dim matriz As List(Of Consulta.MatriculaService.MatrizAluno) = consultasService.GetDisciplinasMatricula(matriculaId, tipo, "")
        matriz.ForEach(Sub(x)
                           listaDisciplinas.Add(New Disciplinas() With {
                                           .IdDisciplina = x.DisciplinaId,
                                           .Disciplina = x.Disciplina,
                                           .NumAdendas = GetNumNaoVisto(matriculaId, x.DisciplinaId, tipo, idAluno)
                                       })
                       End Sub)

        Return listaDisciplinas
    End Function

    ''' <summary>
    ''' Returns a count of addenda with unread messages, not a flag.
    ''' </summary>
    Public Shared Function TemMensagensPorLer(alunoId As Integer, matriculaId As Integer, disciplinaId As Integer, tipo As Enumeracoes.TiposEnsino) As Integer
        Dim idsAdendas As List(Of Integer) = GetIdsAdendasDoAluno(matriculaId, disciplinaId, tipo)
        Return DaListaIdAdendaComMensagensPorLer(idsAdendas, alunoId)
    End Function

    ''' <summary>
    ''' A Nothing list gives 0, as does an empty one. A repeated id is checked and counted once per
    ''' occurrence.
    ''' </summary>
    Public Shared Function DaListaIdAdendaComMensagensPorLer(idsAdendas As List(Of Integer), idAluno As Integer) As Integer

        If idsAdendas Is Nothing Then Return 0

        Dim id As Integer = 0

        For Each idAdenda As Integer In idsAdendas
            If AdendaMensagensService.TemMensagensPorLer(True, idAluno, idAdenda) Then
                id = id + 1
            End If
        Next
        Return id
    End Function

    ''' <summary>
    ''' The total adds unconsulted addenda from the enrolment, unconsulted class-level addenda
    ''' (non-regular only) and addenda with unread messages. For example, 3 + 1 + 2 gives 6. An
    ''' addendum that is unconsulted and also has unread messages is counted in both terms.
    ''' </summary>
    Public Shared Function GetNumNaoVisto(matriculaId As Integer, disciplinaId As Integer, tipo As Enumeracoes.TiposEnsino, idAluno As Integer) As Integer
        Dim dbNameCompartilhada = SQL.GetBdName(BdItem.Compartilhada)
        Dim idadendas = TemMensagensPorLer(idAluno, matriculaId, disciplinaId, tipo)
        ' The inner join on S_SumarioAdendaConsulta counts only addenda that already have a
        ' consultation row for this student with no DataConsulta. An addendum with no row at all
        ' is not counted here.
        Dim strSql As String = "select COUNT(ad.id) NAd from M_LinhaMatricula lm join m_matricula m on fk_matricula = pk_matricula join m_ofertaturno on FK_OfertaTurno = pk_ofertaturno join P_ProfessorSumario s on PK_OfertaTurno = s.FK_OfertaTurno " & _
                        " join " & dbNameCompartilhada & ".dbo.S_SumarioAdenda ad on pk_professorsumario = IdSumario and ad.Aplicacao = " & If(tipo = Enumeracoes.TiposEnsino.Regular, 2, 1) & "join " & dbNameCompartilhada & ".dbo.S_SumarioAdendaConsulta adc on ad.id = adc.idsumarioadenda and m.fk_aluno = adc.IdAluno " & _
                        " where fk_matricula = @matriculaId" & _
                        " And s.FK_Disciplina = @disciplinaId" & _
                        " And adc.DataConsulta is null "

        ' Regular enrolments count only in situations 1, 6, 7 or 9. For all types, a summary must
        ' fall between enrolment and situation date, unless that date is null or '19000101', which
        ' is treated as no end date.
        If tipo = Enumeracoes.TiposEnsino.Regular Then
            strSql = strSql & " and m.FK_SituacaoDaMatricula in (1, 6, 7, 9) and " & _
                               "(lm.DataSituacao is null or lm.DataSituacao = '19000101' or s.DataSumario between m.DataMatricula and lm.DataSituacao)"
        Else
            strSql = strSql & " and (lm.DataSituacao is null or lm.DataSituacao = '19000101' or s.DataSumario between m.DataMatricula and lm.DataSituacao)"
        End If
        If tipo = Enumeracoes.TiposEnsino.Regular Then
            ' FirstCell falls back to 0 when the query returns nothing.
            Return DataTables.FirstCell(Of Integer)(SQL.Q(BdItem.Aplicacao,
                                    strSql, SQL.Parameter(Of Integer)("matriculaId", matriculaId),
                                                                 {SQL.Parameter(Of Integer)("disciplinaId", disciplinaId)}), 0) + idadendas
        Else
            Dim iddasadendas As Integer = DataTables.FirstCell(Of Integer)(SQL.Q(BdItem.Profissional,
                                    strSql, SQL.Parameter(Of Integer)("matriculaId", matriculaId),
                                                                 {SQL.Parameter(Of Integer)("disciplinaId", disciplinaId)}), 0)

            ' Summaries with fk_ofertaturno = 0 hang off the class rather than an offering, so the
            ' class is resolved from the enrolment to reach them.
            Dim idturma As Integer = (New BriteRix.DAL.TurmaService).DaIDTurmaPelaMatricula(matriculaId)

            Dim SQLFormacaoContinuada = "select COUNT(ad.id) NAd from P_ProfessorSumario s join " & dbNameCompartilhada & ".dbo.S_SumarioAdenda ad on pk_professorsumario = IdSumario and ad.Aplicacao = " & 1 & _
                "join " & dbNameCompartilhada & ".dbo.S_SumarioAdendaConsulta adc on ad.id = adc.idsumarioadenda " & _
                " where s.fk_turma = @idTurma And s.FK_Disciplina = @disciplinaId And adc.DataConsulta is null and fk_ofertaturno = 0 and adc.IdAluno = @idAluno "

            Dim iddasadendasFormacaoContinuada As Integer = DataTables.FirstCell(Of Integer)(SQL.Q(BdItem.Profissional,
                                    SQLFormacaoContinuada, SQL.Parameter(Of Integer)("idTurma", idturma),
                                                                 {SQL.Parameter(Of Integer)("disciplinaId", disciplinaId),
                                                                  SQL.Parameter(Of Integer)("idAluno", idAluno)}), 0)

            Return iddasadendas + iddasadendasFormacaoContinuada + idadendas
        End If

    End Function

    ''' <summary>
    ''' Unlike GetNumNaoVisto, the first query lists addenda whether or not they were consulted. The
    ''' class-level query, however, keeps only addenda that have a consultation row for the student.
    ''' </summary>
    Public Shared Function GetIdsAdendasDoAluno(matriculaId As Integer, disciplinaId As Integer, tipo As Enumeracoes.TiposEnsino) As List(Of Integer)
        Dim strSql As String = "select ad.Id from M_LinhaMatricula lm join m_matricula m on fk_matricula = pk_matricula join m_ofertaturno on FK_OfertaTurno = pk_ofertaturno join P_ProfessorSumario s on PK_OfertaTurno = s.FK_OfertaTurno " & _
                        " join " & SQL.GetBdName(BdItem.Compartilhada) & ".dbo.S_SumarioAdenda ad on pk_professorsumario = IdSumario and ad.Aplicacao = " & If(tipo = Enumeracoes.TiposEnsino.Regular, 2, 1) & _
                        " where fk_matricula = @matriculaId And s.FK_Disciplina = @disciplinaId "

        If tipo = Enumeracoes.TiposEnsino.Regular Then
            strSql = strSql & " and m.FK_SituacaoDaMatricula in (1, 6, 7, 9) and " & _
                               "(lm.DataSituacao is null or lm.DataSituacao = '19000101' or s.DataSumario between m.DataMatricula and lm.DataSituacao)"
        Else
            strSql = strSql & " and (lm.DataSituacao is null or lm.DataSituacao = '19000101' or s.DataSumario between m.DataMatricula and lm.DataSituacao)"
        End If

        Dim lista = New List(Of Integer)()
        If tipo = Enumeracoes.TiposEnsino.Regular Then
            lista = DataTables.Distinct(SQL.Q(BdItem.Aplicacao,
                                            strSql, SQL.Parameter(Of Integer)("matriculaId", matriculaId),
                                                 {SQL.Parameter(Of Integer)("disciplinaId", disciplinaId)}), "Id")
        Else
            lista = DataTables.Distinct(SQL.Q(BdItem.Profissional,
                                            strSql, SQL.Parameter(Of Integer)("matriculaId", matriculaId),
                                                 {SQL.Parameter(Of Integer)("disciplinaId", disciplinaId)}), "Id")

            Dim idTurma = (New BriteRix.DAL.TurmaService).DaIDTurmaPelaMatricula(matriculaId)

            ' The student id is not a parameter, so it is derived from the enrolment for the
            ' class-level query.
            Dim idAluno = (New BriteRix.DAL.MatriculaService).GetIDAlunoPelaMatricula(matriculaId)

            Dim SQLFormacaoContinuada = "select ad.Id from P_ProfessorSumario s join " & SQL.GetBdName(BdItem.Compartilhada) & ".dbo.S_SumarioAdenda ad on pk_professorsumario = IdSumario and ad.Aplicacao = " & 1 & _
                "join " & SQL.GetBdName(BdItem.Compartilhada) & ".dbo.S_SumarioAdendaConsulta adc on ad.id = adc.idsumarioadenda " & _
                " where s.fk_turma = @idTurma And s.FK_Disciplina = @disciplinaId and fk_ofertaturno = 0 and adc.IdAluno = @idAluno "

            ' Each query is distinct on its own, but an id returned by both would appear twice
            ' after AddRange.
            lista.AddRange(DataTables.Distinct(SQL.Q(BdItem.Profissional,
                               SQLFormacaoContinuada, SQL.Parameter(Of Integer)("idTurma", idTurma),
                                                          {SQL.Parameter(Of Integer)("disciplinaId", disciplinaId),
                                                           SQL.Parameter(Of Integer)("idAluno", idAluno)}), "Id"))
        End If

        Return lista
    End Function

    Public Shared Function GetAdendasDoAluno(matriculaId As Integer, disciplinaId As Integer, tipo As Enumeracoes.TiposEnsino) As List(Of SumarioAdenda)
        Dim idsAdenda = GetIdsAdendasDoAluno(matriculaId, disciplinaId, tipo)
        ' An empty id list returns early, so GetByIDs is never called with no ids.
        If Not idsAdenda.Any() Then Return New List(Of SumarioAdenda)

        Return IdentDataConnection.GetByIDs(Of SumarioAdenda)(idsAdenda)
    End Function

    Public Shared Function GetDataDaAdenda(idSumario As Integer, tipo As AppItem) As DateTime
        ' Only EnsinoBasico uses the basic-education summary; every other AppItem goes to the
        ' professional one.
        If tipo = AppItem.EnsinoBasico Then
            Return New InovarDal.DALENSINOBASICO.ProfessorSumario(idSumario).DataSumario
        Else
            Return New BriteRix.DAL.ProfessorSumario(idSumario).DataSumario
        End If
    End Function

    ''' <summary>
    ''' Maps summary id to its tooltip text. If a summary has several addenda, the last row read
    ''' wins.
    ''' </summary>
    Public Shared Function GetTooltipSumarios(lIdSumarios As List(Of Integer), app As AppItem) As Dictionary(Of Integer, String)
        Dim d As New Dictionary(Of Integer, String)

        ' Returning before the query keeps an empty IN () list out of the SQL.
        If Not lIdSumarios.Any() Then Return d

        Dim query = "select idsumario, Tipo from S_SumarioAdenda where idsumario in (" & lIdSumarios.ToCsv() & ") and aplicacao = @app "
        Dim dt As DataTable = SQL.Q(BdItem.Compartilhada, query, SQL.Parameter(Of Integer)("app", CInt(app)))

        Dim link As String = "Adenda ({0})"

        For Each row As DataRow In dt.Rows
            Dim tipoAdenda As Integer = row.Try("Tipo", 0)
            ' Tipo 1 gives "Adenda (trabalho de casa)". Any other value, including a missing one
            ' read as 0, gives "Adenda (plano de trabalho)".
            Dim tipoTexto As String = If(tipoAdenda = 1, "trabalho de casa", "plano de trabalho")
            Dim content As String = String.Format(link, tipoTexto)
            Dim idSumario As Integer = row.Try("idsumario", 0)
            d(idSumario) = content
        Next

        Return d
    End Function

#Region "Consulta"

    Public Shared Function SumarioComAdenda(idSumario As Integer, app As AppItem) As Boolean
        Return IdentDataConnection.Any(Of SumarioAdenda)(Function(x) x.IdSumario = idSumario AndAlso x.Aplicacao = app)
    End Function

    Public Shared Function AlunoJaConsultou(idAdenda As Integer, idAluno As Integer) As Boolean
        ' A consultation row with no DataConsulta means the addendum is still unseen, so it does
        ' not count.
        Return IdentDataConnection.Any(Of SumarioAdendaConsulta)(Function(x) x.IdSumarioAdenda = idAdenda AndAlso x.IdAluno = idAluno AndAlso x.DataConsulta <> Nothing)
    End Function

    Public Shared Function AlunoJaConsultouData(idAdenda As Integer, idAluno As Integer) As Date?

        Return IdentDataConnection.GetScalar(Of SumarioAdendaConsulta, Date?)(Function(x) x.DataConsulta,
                                                                              Function(w) w.IdSumarioAdenda = idAdenda AndAlso
                                                                                          w.IdAluno = idAluno AndAlso
                                                                                          w.DataConsulta <> Nothing)
    End Function

    Public Shared Sub MarcaAdendaComoConsultada(idAdenda As Integer, idAluno As Integer, idMatricula As Integer)
        SumariosAdendasService.MarcaAdendaComoConsultada(idAdenda, idAluno, idMatricula)
    End Sub

    Public Shared Function GetAnexoProfissional(idAnexo As Integer) As Byte()
        Return GLOBAL_.SumariosAnexosService.GetAnexoProfissional(idAnexo)
    End Function

    Public Shared Function GetAnexoAlunos(idAnexo As Integer) As Byte()
        Return GLOBAL_.SumariosAnexosService.GetAnexoAlunos(idAnexo)
    End Function

    Public Class Anexo
        Public Property IdAnexo As Integer
        Public Property Nome As String
        Public Property Descricao As String
    End Class

    ''' <summary>
    ''' Professional summaries read their attachments directly. Otherwise the summary is loaded
    ''' first, because the lookup needs its SumarioAulasConjuntas value.
    ''' </summary>
    Public Shared Function GetAnexos(idSumario As Integer, tipo As Enumeracoes.TiposEnsino) As List(Of Anexo)

        Dim anexos As List(Of DALDTOs.Anexo) = New List(Of DALDTOs.Anexo)

        If tipo = Enumeracoes.TiposEnsino.Profissional Then
            anexos = GLOBAL_.SumariosAnexosService.GetAnexosSumarioProfissional(idSumario)
        Else
            Dim sumario As New DALENSINOBASICO.ProfessorSumario(idSumario)
            anexos = EnsinoBasico.SumariosAnexosService.GetAnexos(idSumario, sumario.SumarioAulasConjuntas)
        End If

        ' Copies into this service's Anexo so callers get only id, name and description.
        Return anexos.Select(Function(an) New Anexo() With {.IdAnexo = an.IdAnexo, .Descricao = an.Descricao, .Nome = an.Nome}).ToList()
    End Function

#End Region

End Class
