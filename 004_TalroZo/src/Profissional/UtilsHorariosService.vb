' Detects timetable clashes for teachers and checks whether a lesson summary matches a scheduled
' lesson, both against the Profissional database. The clash check runs one query per teacher that
' joins dated lessons, their teachers, class, curricular offering and subject, and turns each
' overlapping lesson into a readable message. If asked, and if SubSistema.TemRegular is set, it
' then appends the results of the EnsinoBasico service's check. Times are compared with colons
' stripped on both sides, so stored and supplied times must agree in every other respect.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico
Imports TalroZo.Profissional
Imports BriteRix.DAL

Namespace Profissional
   Public Class UtilsHorariosService

      ''' <summary>
      ''' Returns one message per clashing lesson, teacher by teacher in list order. An empty list
      ''' returns at once and skips the regular-schedule check too, and a teacher key of 0 is
      ''' skipped.
      ''' </summary>
      Public Function CheckDocentesJaComHorarioAtribuido(LPKsDocentes As List(Of Int32), FKOfertaCurricular As Int32, Dia As Date, HoraInicio As String, HoraTermo As String, CheckRegular As Boolean) As List(Of String)
         Dim LResultadoValidacao As New List(Of String)
         If LPKsDocentes.Count = 0 Then Return LResultadoValidacao

         For Each FKDocente In LPKsDocentes
            If FKDocente = 0 Then Continue For
            ' Loaded once per teacher, only to put the name at the start of each message for that
            ' teacher.
            Dim Docente As New InovarDal.DALIDENT.Professor(FKDocente)

            ' The selected names (FK_Ano, Designacao, NomeExtenso, HoraInicio, HoraTermo) are read
            ' back by name below, where Try falls back to defaults, so renaming a column here
            ' degrades the messages without an error.
            Dim SQL = "SELECT " & Turma.Fk_AnoColumn.QualifiedName & ", " & Turma.DesignacaoColumn.QualifiedName & ", " & Disciplina.NomeExtensoColumn.QualifiedName & ", " & HorarioData.HoraInicioColumn.QualifiedName & ", " & HorarioData.HoraTermoColumn.QualifiedName & " "
            SQL &= "FROM " & Tables.HorarioData & " INNER JOIN "
            SQL &= Tables.HorarioProfessore & " ON " & HorarioData.Pk_HorarioDatasColumn.QualifiedName & " = " & HorarioProfessore.Fk_HorarioDatasColumn.QualifiedName & " INNER JOIN "
            SQL &= Tables.Turma & " INNER JOIN "
            SQL &= Tables.OfertaCurricular & " ON " & Turma.Pk_TurmaColumn.QualifiedName & " = " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " INNER JOIN "
            SQL &= Tables.MatrizCurricular & " INNER JOIN "
            SQL &= Tables.Disciplina & " ON " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & Disciplina.Pk_DisciplinaColumn.QualifiedName & " INNER JOIN "
            SQL &= Tables.DistribuicaoCurricular & " ON " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " ON "
            SQL &= OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " ON "
            SQL &= HorarioData.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " "
            SQL &= "WHERE (" & HorarioData.DataColumn.QualifiedName & " = @Dia) AND (" & HorarioProfessore.Fk_ProfessorColumn.QualifiedName & " = @pkD) AND "
            ' Times are compared as text with the colons removed, so "10:30" becomes "1030".
            ' A lesson ending at 10:30 does not clash with one starting at
            ' 10:30.
            SQL &= "((@HoraInicio >= REPLACE(" & HorarioData.HoraInicioColumn.QualifiedName & ", ':', '') AND @HoraInicio < REPLACE(" & HorarioData.HoraTermoColumn.QualifiedName & ", ':', '')) "
            ' The four OR branches together catch any overlap. Example: requested 10:00-12:00
            ' against a stored 10:30-11:00 fails the first two tests but matches the third, since
            ' 1030 >= 1000 and 1030 < 1200.
            SQL &= "OR (@HoraTermo > REPLACE(" & HorarioData.HoraInicioColumn.QualifiedName & ", ':', '') AND @HoraTermo <= REPLACE(" & HorarioData.HoraTermoColumn.QualifiedName & ", ':', '')) "
            SQL &= "OR (REPLACE(" & HorarioData.HoraInicioColumn.QualifiedName & ", ':', '') >= @HoraInicio AND REPLACE(" & HorarioData.HoraInicioColumn.QualifiedName & ", ':', '') < @HoraTermo) "
            SQL &= "OR (REPLACE(" & HorarioData.HoraTermoColumn.QualifiedName & ", ':', '') > @HoraInicio AND REPLACE(" & HorarioData.HoraTermoColumn.QualifiedName & ", ':', '') <= @HoraTermo) "
            SQL &= ") AND "
            ' Lessons of FKOfertaCurricular itself are never reported, so the offering being
            ' scheduled does not clash with its own lessons.
            SQL &= "(" & HorarioData.Fk_OfertaCurricularColumn.QualifiedName & " <> @FKOfertaCurricular) "


            ' Dia.Date drops any time part before the date comparison. The supplied times lose
            ' their colons to match the REPLACE applied to the columns.
            Dim DT = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, SQL, MilaLia.Core.SQL.Parameter("Dia", Dia.Date),
                                                                 MilaLia.Core.SQL.Parameter("pkD", FKDocente),
                                                                 MilaLia.Core.SQL.Parameter("HoraInicio", Replace(HoraInicio, ":", "")),
                                                                 MilaLia.Core.SQL.Parameter("HoraTermo", Replace(HoraTermo, ":", "")),
                                                                 MilaLia.Core.SQL.Parameter("FKOfertaCurricular", FKOfertaCurricular))
            For Each LinhaDT As DataRow In DT.Rows
               Dim Turma As String = ""
               ' Only FK_Ano values 14, 15 and 16 get a prefix. Any other value, or a missing one
               ' read as 0, leaves the class label empty, though the message is still added.
               Select Case LinhaDT.Try("FK_Ano", 0)
                  Case 14
                     Turma = "1(10) " & LinhaDT.Try(Of String)("Designacao", "")
                  Case 15
                     Turma = "2(11) " & LinhaDT.Try(Of String)("Designacao", "")
                  Case 16
                     Turma = "3(12) " & LinhaDT.Try(Of String)("Designacao", "")
               End Select

               ' Times here are shown as stored, colons included, e.g. "Name » class - subject
               ' (10:30 - 11:00)".
               Dim StringResultadoValidacao = Docente.Nome & " » " & Turma & " - " & LinhaDT.Try(Of String)("NomeExtenso", "") & " (" & LinhaDT.Try(Of String)("HoraInicio", "") & " - " & LinhaDT.Try(Of String)("HoraTermo", "") & ")"
               LResultadoValidacao.Add(StringResultadoValidacao)
            Next

         Next

         ' The EnsinoBasico check gets offering 0 and CheckRegular False, and its messages follow
         ' this database's ones.
         If CheckRegular AndAlso SubSistema.TemRegular Then
            LResultadoValidacao.AddRange(New EnsinoBasico.HorariosService().CheckDocentesJaComHorarioAtribuido(LPKsDocentes, 0, Dia, HoraInicio, HoraTermo, false))
         End If

         Return LResultadoValidacao
      End Function


      ''' <summary>
      ''' True only for a lesson of that teacher, date and offering turn with exactly the same start
      ''' and end, colons ignored. This is equality, not overlap, so 10:00-11:00 does not match a
      ''' scheduled 10:00-11:30.
      ''' </summary>
      Public Function CheckSumarioValidoPeloHorario(FKProfessor As Integer, FKOfertaTurno As Int32, Dia As Date, HoraInicio As String, HoraTermo As String) As Boolean
         Dim SQL = "SELECT " & HorarioData.Pk_HorarioDatasColumn.QualifiedName & " "
         SQL &= "FROM " & Tables.HorarioData & " INNER JOIN "
         SQL &= Tables.HorarioProfessore & " ON " & HorarioData.Pk_HorarioDatasColumn.QualifiedName & " = " & HorarioProfessore.Fk_HorarioDatasColumn.QualifiedName & " "
         SQL &= "WHERE (" & HorarioData.DataColumn.QualifiedName & " = @Dia) AND (" & HorarioProfessore.Fk_ProfessorColumn.QualifiedName & " = @FKProfessor) AND "
         SQL &= "(REPLACE(" & HorarioData.HoraInicioColumn.QualifiedName & ",':','') = @HoraInicio) AND (REPLACE(" & HorarioData.HoraTermoColumn.QualifiedName & ",':','') = @HoraTermo) "
         SQL &= " AND (" & HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " = @FKOfertaTurno) "

         Dim DT = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.Profissional, SQL, MilaLia.Core.SQL.Parameter("Dia", Dia.Date),
                                                                 MilaLia.Core.SQL.Parameter("FKProfessor", FKProfessor),
                                                                 MilaLia.Core.SQL.Parameter("HoraInicio", Replace(HoraInicio, ":", "")),
                                                                 MilaLia.Core.SQL.Parameter("HoraTermo", Replace(HoraTermo, ":", "")),
                                                                 MilaLia.Core.SQL.Parameter("FKOfertaTurno", FKOfertaTurno))

         If DT.Rows.Count > 0 Then Return True

         Return False
      End Function

   End Class
End Namespace
