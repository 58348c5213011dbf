Imports MilaLia.Core.Shared

Namespace API.SIGEWeb
    ''' <summary>
    ''' The students' timetables for SIGE (ExportToSigeService): for the week of diaBase (Monday to
    ''' Sunday), one objHorario per enrolment with the cells of its classes, read through
    ''' Horarios.HorarioLoader (the regular and vocational timetables). The two flags the callers pass as
    ''' False add the other kinds of TipoHorario (activities, support groups); with both False only
    ''' lessons go. A dataFiltro keeps the students whose record changed since then, as the user export
    ''' does. Rests on the callers' arguments, objHorario/objCelulaHorario and HorarioLoader.
    ''' </summary>
    Public Class Horarios

        Public Function GetHorariosByTurma(ByVal ExternalIDTurma As String, ByVal AnoLetivo As Integer, ByVal diaBase As Date, ByVal incluirActividades As Boolean, ByVal incluirApoios As Boolean, ByVal dataFiltro As DateTime?) As responseHorarios
            Return Build(AnoLetivo, diaBase, incluirActividades, incluirApoios, dataFiltro, Function(m) (m.Prefixo & m.IDTurma) = ExternalIDTurma)
        End Function

        Public Function GetHorariosByAluno(ByVal IDAluno As Integer, ByVal alunoProfissional As Boolean, ByVal alunoRecorrente As Boolean, ByVal AnoLetivo As Integer, ByVal diaBase As Date, ByVal incluirActividades As Boolean, ByVal incluirApoios As Boolean, ByVal dataFiltro As DateTime?) As responseHorarios
            Dim prefixo As String = If(alunoProfissional, Turmas.PrefixoProfissional, If(alunoRecorrente, Turmas.PrefixoRecorrente, Turmas.PrefixoRegular))
            Return Build(AnoLetivo, diaBase, incluirActividades, incluirApoios, dataFiltro, Function(m) m.IDAluno = IDAluno AndAlso m.Prefixo = prefixo)
        End Function

        Private Function Build(ByVal AnoLetivo As Integer, ByVal diaBase As Date, ByVal incluirActividades As Boolean, ByVal incluirApoios As Boolean, ByVal dataFiltro As DateTime?, ByVal filtro As Func(Of UtilizadoresAlunos.MatriculaAno, Boolean)) As responseHorarios
            Dim L As New List(Of objHorario)
            Dim sucesso As Boolean = False
            Dim mensagemErro As String = ""
            Try
                Dim matriculas = New UtilizadoresAlunos().MatriculasDoAno(AnoLetivo).Where(filtro).ToList()
                ' The week of diaBase, Monday first.
                Dim inicio As Date = diaBase.Date.AddDays(-((CInt(diaBase.DayOfWeek) + 6) Mod 7))
                Dim eventos = New Global.TalroZo.Horarios.HorarioLoader().GetHorarios(inicio, inicio.AddDays(6), AnoLetivo)

                For Each m In matriculas.GroupBy(Function(x) x.IDMatricula).Select(Function(g) g.First())
                    If dataFiltro.HasValue Then
                        Dim ia As New InovarDal.DALIDENT.IdentAluno(m.IDAluno)
                        If Not Helpers.CheckIfRegistoAlterado(dataFiltro.Value, If(ia.ModifiedOnHasValue, ia.ModifiedOn, CType(Nothing, DateTime?))) Then Continue For
                    End If
                    Dim turmasM = matriculas.Where(Function(x) x.IDMatricula = m.IDMatricula).Select(Function(x) x.Prefixo & x.IDTurma).ToList()
                    Dim celulas As New List(Of objCelulaHorario)
                    For Each e In eventos.Where(Function(x) turmasM.Contains(CStr(Turmas.BuildExternalID(x.AplicacaoOrigem, x.FK_Turma))))
                        Dim tipo As TipoHorario = TipoHorario.Aulas
                        If e.FK_ActividadeNaoLectiva > 0 Then
                            tipo = TipoHorario.Actividades
                        ElseIf Trim(e.GrupoApoio) <> "" Then
                            tipo = TipoHorario.Apoios
                        End If
                        If tipo = TipoHorario.Actividades AndAlso Not incluirActividades Then Continue For
                        If tipo = TipoHorario.Apoios AndAlso Not incluirApoios Then Continue For

                        Dim profs As New List(Of String)
                        If e.Docente IsNot Nothing AndAlso Trim(e.Docente.NIF) <> "" Then profs.Add(Trim(e.Docente.NIF))
                        Dim c As New objCelulaHorario(Hora(e.Dia, e.HoraInicio), Hora(e.Dia, e.HoraTermo), CType(CInt(e.Dia.DayOfWeek), DiaSemana),
                                                      New objSala(CStr(e.FK_Sala), e.Sala), New objDisciplina(CStr(e.FK_Disciplina), e.Disciplina, ""),
                                                      profs, CStr(e.PK_Horario))
                        c.Tipo = tipo
                        celulas.Add(c)
                    Next
                    L.Add(New objHorario(AnoLetivo, CStr(m.IDAluno), m.IDMatricula, celulas))
                Next
                sucesso = True
            Catch ex As Exception
                sucesso = False
                mensagemErro = ex.ToString
            End Try
            Return New responseHorarios(sucesso, mensagemErro, L)
        End Function

        ''' <summary>
        ''' The day with the time of a "HH:mm" text; a text that is no time gives the day at midnight.
        ''' </summary>
        Private Shared Function Hora(ByVal dia As Date, ByVal hhmm As String) As Date
            Dim t As TimeSpan
            If TimeSpan.TryParse(Trim(hhmm), t) Then Return dia.Date.Add(t)
            Return dia.Date
        End Function

    End Class
End Namespace
