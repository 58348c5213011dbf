' Builds the data for an absence report on one class over a date range, with one Result per
' enrolment that has justified or unjustified absences in that range. GetData loads the absences
' first and returns an empty list when there are none. It then loads the class, the class
' director, student identification and the class timetable once, and builds each enrolment's
' per-day absence lines by matching that timetable against the subjects the enrolment takes.
' GetFaltas, GetDisciplinasHorario and GetDisciplinasMatriculado do the database reads. Every
' guardian whose address was placed in a result is recorded in a single RGPD log entry after the
' loop.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico.Impressao
    Public Class EB028D

#Region "Query"
        ''' <summary>
        ''' Returns an empty list, with nothing logged, when no absence matches. Students with no
        ''' identification record are left out of the result, and their guardian is not logged.
        ''' </summary>
        Public Shared Function GetDados(
            ByVal idTurma As Integer,
            ByVal idsMatriculas As List(Of Integer),
            ByVal inicio As Date,
            ByVal fim As Date,
            ByVal ip As String,
            ByVal modulo As String,
            ByVal vista As String,
            ByVal entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) As List(Of EB028D.Result)

            Dim resultado As New List(Of EB028D.Result)
            Dim idsTiposFalta As List(Of Integer) = {TipoFaltaEnum.FI, TipoFaltaEnum.FJ}.Select(Function(x) CInt(x)).ToList()
            Dim faltas As List(Of Falta) = GetFaltas(idsMatriculas, idTurma, idsTiposFalta, inicio, fim)

            If Not faltas.Any Then
                Return resultado
            End If

            Dim turmaEnt As New Turma(idTurma)
            ' Removes " ano" from the abbreviated year name, so a name like "5 ano" becomes "5".
            Dim anoAbrev As String = Replace(NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(turmaEnt.Fk_Ano, turmaEnt.AnoLectivo), " ano", "")
            Dim designacaoTurma As String = turmaEnt.Designacao

            ' The class director data is read once and copied into every Result.
            Dim dtfaltas As BriteRix.DALDTOs.DTODirectorTurma = New TurmaService().DaDadosDirectorTurma(idTurma)
            Dim DT_nome As String = New GLOBAL_.UtilService().ReduzNomeEColocaPriLetraMaiuscula(dtfaltas.Nome)
            Dim DT_atendimento_dia As String = dtfaltas.DiaAtendimentoTexto
            Dim DT_atendimento_hora As String = dtfaltas.HoraAtendimento

            'Alunos
            Dim IdsAlunos As List(Of Integer) = faltas.Select(Function(x) x.IdAluno).Distinct.ToList()
            Dim listaAlunos As List(Of TalroZo.DALDTOs.DTOAlunoIdentSimples) = New GLOBAL_.AlunoService().GetIdentificacoesSimples(IdsAlunos)
            ' Grouping before ToDictionary keeps the first record for each IdAluno, because
            ' ToDictionary throws on duplicate keys.
            Dim hashAlunos As Dictionary(Of Integer, TalroZo.DALDTOs.DTOAlunoIdentSimples) = listaAlunos.GroupBy(Function(x) x.IdAluno).ToDictionary(Function(x) x.Key, Function(z) z.First())

            'Horario
            Dim horarioDias As Dictionary(Of Date, List(Of Disciplinahorario)) = GetDisciplinasHorario(idTurma, faltas.Select(Function(x) x.Data.Date).Distinct)

            'Encs Educação para RGPD
            Dim mService As New MatriculaService
            Dim encEdus As New List(Of TalroZo.DALDTOs.DTOEncEducacao)
            ' Each enrolment becomes one Result. Its Falta rows may span many days and types.
            For Each grupoAluno In faltas.GroupBy(Function(x) x.IdMatricula)
                Dim primeiraFalta As Falta = grupoAluno.First()
                Dim idAluno As Integer = primeiraFalta.IdAluno
                Dim idMatricula As Integer = primeiraFalta.IdMatricula

                If hashAlunos.ContainsKey(idAluno) Then
                    Dim aluno As TalroZo.DALDTOs.DTOAlunoIdentSimples = hashAlunos(idAluno)

                    Dim objResult As New EB028D.Result
                    objResult.IdAluno = idAluno
                    objResult.IdMatricula = idMatricula
                    objResult.AlunoNome = aluno.Nome
                    objResult.AlunoProcesso = aluno.Processo
                    objResult.Turma = designacaoTurma
                    objResult.AnoTurma = anoAbrev
                    objResult.DT_Nome = DT_nome
                    objResult.DT_AtendimentoDia = DT_atendimento_dia
                    objResult.DT_AtendimentoHora = DT_atendimento_hora

                    ' The guardian is read once per enrolment and kept in encEdus, so the address
                    ' view can be logged after the loop.
                    Dim encEdu As TalroZo.DALDTOs.DTOEncEducacao = mService.DaDadosEncarregadoEducacaoPelaMatricula(idMatricula)
                    objResult.EncEduNome = encEdu.Nome
                    objResult.EncEduMorada = Replace(encEdu.Residencia, vbCrLf, " ")
                    ' Builds the postal line as CP4-CP3 followed by the locality, for example
                    ' "4000-123 Localidade".
                    objResult.EncEduCodPostal = encEdu.CP4 & "-" & encEdu.CP3 & " " & encEdu.Localidade
                    objResult.EncEduLocalidade = encEdu.Localidade
                    encEdus.Add(encEdu)

                    ' Fixed text, not computed from the absences.
                    objResult.MaximoFaltas = "10 I"
                    objResult.Faltas = New List(Of EB028D.FaltaResult)

                    ' One query per enrolment gives the (discipline, group) pairs the student is
                    ' enrolled in. It is used to filter the class timetable.
                    Dim disciplinasMatricula As List(Of Disciplinahorario) = GetDisciplinasMatriculado(idMatricula)

                    Dim legenda As New List(Of String)

                    ' All absences on the same calendar date collapse into one FaltaResult,
                    ' whatever their time or subject.
                    For Each grupoData In grupoAluno.GroupBy(Function(x) x.Data.Date)
                        Dim faltaDia As New FaltaResult
                        faltaDia.Data = grupoData.Key.Date
                        Dim tipoFaltaTexto As String = ""

                        ' If any absence that day has type id 1, the day is shown as I. Otherwise
                        ' it is J. For example, a day with one type 1 row and one other row gives
                        ' "I".
                        If grupoData.Any(Function(x) x.IdTipoFalta = 1) Then
                            faltaDia.Tipo = "I"
                            tipoFaltaTexto = "I - Falta Injustificada"
                        Else
                            faltaDia.Tipo = "J"
                            tipoFaltaTexto = "J - Falta Justificada"
                        End If

                        ' The legend keeps each text once, in the order it first appears.
                        If Not legenda.Contains(tipoFaltaTexto) Then
                            legenda.Add(tipoFaltaTexto)
                        End If

                        If horarioDias.ContainsKey(faltaDia.Data) Then
                            Dim disciplinasDia As List(Of Disciplinahorario) = horarioDias(faltaDia.Data)
                            ' A timetable entry counts only when both its discipline and its
                            ' option group match one of the enrolment's pairs. If none match, or
                            ' the day has no timetable, Disciplinas stays Nothing.
                            Dim disciplinasAux As IEnumerable(Of Disciplinahorario) = disciplinasDia.Where(Function(x) disciplinasMatricula.Any(Function(z) x.IdDisciplina = z.IdDisciplina AndAlso x.IdGrupo = z.IdGrupo))
                            If disciplinasAux.Any Then
                                faltaDia.Disciplinas = String.Join(", ", disciplinasAux.Select(Function(x) x.Disciplina))
                            End If
                        End If

                        objResult.Faltas.Add(faltaDia)

                    Next

                    ' Counts days, not individual absences.
                    Dim totalFaltasAux As Integer = objResult.Faltas.Count
                    If totalFaltasAux > 0 Then
                        objResult.TotalDiasFaltas = String.Format("{0} ({1})", totalFaltasAux, String.Join(", ", objResult.Faltas.GroupBy(Function(x) x.Tipo).Select(Function(z) z.Count() & z.Key)))
                    End If

                    'Legenda
                    objResult.Legenda = String.Join(";", legenda)

                    'Adiciona ao resultado
                    resultado.Add(objResult)
                End If
            Next

            ' Runs once for all guardians shown. It is reached only when absences exist.
            SaveRGPDLog(encEdus, ip, modulo, vista, entUtilizador)

            Return resultado
        End Function

        ''' <summary>
        ''' Column aliases must match the property names of Falta for ExecuteTypedList to fill them.
        ''' Distinct keeps one row per date, type, enrolment, student and guardian. The date range
        ''' is inclusive and compared on dates with time removed. The inner join on OfertaTurno
        ''' keeps only enrolment lines that have an offer shift.
        ''' </summary>
        Private Shared Function GetFaltas(idsMatriculas As List(Of Integer), idTurma As Integer, idsTiposFalta As List(Of Integer), inicio As Date, fim As Date) As List(Of Falta)
            Return DB.Select("Distinct " & MatriculaFaltum.Columns.DataFalta & " Data",
                    MatriculaFaltum.Columns.Fk_TipoFalta & " IdTipoFalta",
                    Matricula.Columns.Pk_Matricula & " IdMatricula",
                    Matricula.Columns.Fk_Aluno & " IdAluno",
                    Matricula.Columns.Fk_EncarregadoEducacao & " IdEncEdu").
                    From(MatriculaFaltum.Schema).
                    InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                    Where(Matricula.Columns.Pk_Matricula).In(idsMatriculas).
                    And(MatriculaFaltum.Columns.Fk_TipoFalta).In(idsTiposFalta).
                    And(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).
                    And(MatriculaFaltum.Columns.DataFalta).IsBetweenAnd(inicio.Date, fim.Date).
                    ExecuteTypedList(Of Falta)()
        End Function

        ''' <summary>
        ''' Returns, for each date, the distinct subjects the class has timetabled that day.
        ''' Support-group slots and non-teaching activities are excluded. Grouping by day,
        ''' discipline and option group, with the minimum start time, collapses repeated slots of a
        ''' subject on one day into a single row. Rows are ordered by day and then start time, so
        ''' each day's list follows that order. An empty or missing date set returns an empty
        ''' dictionary without querying.
        ''' </summary>
        Private Shared Function GetDisciplinasHorario(idTurma As Integer, dias As IEnumerable(Of Date)) As Dictionary(Of Date, List(Of Disciplinahorario))
            Dim resultado As New Dictionary(Of Date, List(Of Disciplinahorario))

            If dias Is Nothing OrElse Not dias.Any Then
                Return resultado
            End If

            Dim dtHorario As DataTable = DALIDENT.DB.Select(
                        SubsonicExtensions.Group(DALIDENT.Horario.DiaColumn, "Dia"),
                        SubsonicExtensions.Group(DALIDENT.Horario.Fk_DisciplinaColumn, "Fk_Disciplina"),
                        SubsonicExtensions.Group(DALIDENT.Horario.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar"),
                        SubsonicExtensions.Min(DALIDENT.Horario.HoraInicioColumn, "HoraInicio")).
                    From(DALIDENT.Horario.Schema).
                    Where(DALIDENT.Horario.Columns.Fk_Turma).IsEqualTo(idTurma).
                    And(DALIDENT.Horario.Columns.Dia).In(dias).
                    AndExpression(DALIDENT.Horario.Columns.GrupoApoio).IsNull.Or(DALIDENT.Horario.Columns.GrupoApoio).IsEqualTo("").CloseExpression.
                    AndExpression(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva).IsNull.Or(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(0).CloseExpression.
                    OrderAsc(DALIDENT.Horario.Columns.Dia, DALIDENT.Horario.Columns.HoraInicio).
                    ExecuteDataSet().Tables(0)

            ' Names are looked up for the distinct discipline ids only. Rows whose discipline has
            ' no name are skipped below.
            Dim hashDisciplinas As Dictionary(Of Integer, String) = UtilService.HashNomesDisciplinas(MilaLia.Core.Extensions.Data.DataTables.Distinct(dtHorario, "Fk_Disciplina"))

            For Each row As DataRow In dtHorario.Rows
                ' Missing or unreadable values fall back to defaults. A missing day or discipline
                ' skips the row, while group 0 is kept.
                Dim dia As Date = MilaLia.Core.Extensions.Data.DataRows.Try(row, "Dia", Date.MinValue)
                Dim idDisciplina As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(row, "Fk_disciplina", 0)
                Dim idGrupo As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(row, "Fk_GrupoOpcaoDisciplinar", 0)

                If dia = Date.MinValue OrElse idDisciplina = 0 Then
                    Continue For
                End If

                If Not hashDisciplinas.ContainsKey(idDisciplina) Then
                    Continue For
                End If

                ' Times are removed so the keys match the x.Data.Date values GetData looks up.
                dia = dia.Date

                Dim item As New Disciplinahorario With {.IdDisciplina = idDisciplina, .IdGrupo = idGrupo}
                Dim nomeD As String = hashDisciplinas(idDisciplina)
                ' The display name is the discipline name followed by whatever option-group suffix
                ' ConstroiGrupoOpcaoDisciplinar builds for idGrupo.
                Dim grupo As String = UtilService.ConstroiGrupoOpcaoDisciplinar(idGrupo, False)
                item.Disciplina = nomeD & grupo

                If resultado.ContainsKey(dia) Then
                    resultado(dia).Add(item)
                Else
                    resultado(dia) = New List(Of Disciplinahorario) From {item}
                End If
            Next

            Return resultado
        End Function

        ''' <summary>
        ''' Reads the distinct (discipline, option group) pairs in the curricular matrix behind the
        ''' enrolment's lines. Only enrolments whose situation is one of those returned by
        ''' GetSituacoesMatriculado count. Aliases match the Disciplinahorario properties.
        ''' Disciplina is left unset here.
        ''' </summary>
        Private Shared Function GetDisciplinasMatriculado(idMatricula As Integer) As List(Of Disciplinahorario)
            Dim situacoes As Integer() = New GLOBAL_.UtilService().GetSituacoesMatriculado()
            Return DB.Select(SubsonicExtensions.Group(MatrizCurricular.Fk_DisciplinaColumn, "IdDisciplina"),
                   SubsonicExtensions.Group(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IdGrupo")).
                From(LinhaMatricula.Schema).
                InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula).
                And(Matricula.Columns.Fk_SituacaoDaMatricula).In(situacoes).
                ExecuteTypedList(Of Disciplinahorario)()
        End Function

#End Region

#Region "RGPD"

        ''' <summary>
        ''' Records one log entry that lists every guardian passed in, marks the "Morada" field as
        ''' viewed, and includes the caller's ip, module, view and user entity. An empty collection
        ''' writes nothing.
        ''' </summary>
        Private Shared Sub SaveRGPDLog(encEdus As IEnumerable(Of DALDTOs.DTOEncEducacao), ip As String, modulo As String, vista As String, entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
            If Not encEdus.HasItems() Then
                Return
            End If

            Dim camposVistos As List(Of String) = {"Morada"}.ToList
            Dim listaIdentificacao As List(Of MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) = RGPD_Helper.GetEntidadesFromEncEdus(encEdus, MilaLia.Core.[Shared].BdItem.Outro)
            Dim RGPD As MembershipRolesProfiles.RGPD.RGPD_Log = RGPD_Helper.BuildLog(ip, modulo, vista, entUtilizador, listaIdentificacao, camposVistos)
            RGPD_Helper.SaveRGPDLog(RGPD)
        End Sub

#End Region

        ''' <summary>
        ''' One report row per enrolment. The fields grouped under Oficio identify the class and the
        ''' guardian's postal address.
        ''' </summary>
        Public Class Result
            Public Property IdAluno As Integer
            Public Property IdMatricula As Integer
            Public Property AlunoNome As String
            Public Property AlunoProcesso As Integer
            Public Property Faltas As List(Of FaltaResult)
            Public Property TotalDiasFaltas As String
            Public Property MaximoFaltas As String
            Public Property DT_Nome As String
            Public Property DT_AtendimentoDia As String
            Public Property DT_AtendimentoHora As String
            ''' <summary>
            ''' Defaults to empty, so the legend is never Nothing.
            ''' </summary>
            Public Property Legenda As String = ""

            'Oficio
            Public Property AnoTurma As String
            Public Property Turma As String
            Public Property EncEduNome As String
            Public Property EncEduMorada As String
            Public Property EncEduCodPostal As String
            Public Property EncEduLocalidade As String

        End Class

        ''' <summary>
        ''' One calendar day of absences. Tipo is "I" or "J", and Disciplinas is a comma-separated
        ''' list of subject names or Nothing.
        ''' </summary>
        Public Class FaltaResult
            Public Property Data As Date
            Public Property Disciplinas As String
            Public Property Tipo As String
        End Class

        ''' <summary>
        ''' Row shape filled by GetFaltas. The property names must match the query aliases.
        ''' </summary>
        Private Class Falta
            Public Property IdMatricula As Integer
            Public Property IdAluno As Integer
            Public Property IdEncEdu As Integer
            Public Property Data As Date
            Public Property IdTipoFalta As Integer
        End Class

        ''' <summary>
        ''' Shared by the timetable reading and the enrolment query. Only the timetable path sets
        ''' Disciplina.
        ''' </summary>
        Private Class Disciplinahorario
            Public Property IdDisciplina As Integer
            Public Property IdGrupo As Integer
            Public Property Disciplina As String
        End Class

    End Class

End Namespace
