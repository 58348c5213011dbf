Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico
Imports ProfissionalDAL = BriteRix.DAL
Imports RecorrenteDAL = InovarRecorrenteDAL.DAL

Namespace GLOBAL_
    Public Class PicturesValidationService

        ''' <summary>
        ''' One flagged student row. idAluno, idAno, turma and aplicacao are filled from the
        ''' subsystem queries through matching column aliases; the remaining fields are set in
        ''' GetInvalidStudents.
        ''' </summary>
        Public Class Result


            Public Property idAluno As Integer
            Public Property idAno As Integer
            Public Property ano As String
            Public Property processo As String
            Public Property nome As String
            Public Property turma As String
            Public Property aplicacao As Integer

            Public Property foto_danificada As Boolean
        End Class

        ''' <summary>
        ''' lApps selects the subsystems, and each optional subsystem also needs its SubSistema
        ''' check to pass. dataInicioDoAno is used only by the EFA query. The returned list is
        ''' sorted by name.
        ''' </summary>
        Public Shared Function GetInvalidStudents(anoLetivo As Integer, dataInicioDoAno As DateTime, lApps As List(Of AppItem)) As List(Of Result)
            Dim ids As New List(Of Result)

            If lApps.Contains(AppItem.EnsinoBasico) Then
                ids.AddRange(GetIdsAlunos(anoLetivo))
            End If

            ' And, unlike AndAlso, evaluates both sides, so TemProfissional runs even when
            ' Profissional was not requested.
            If SubSistema.TemProfissional(False) And lApps.Contains(AppItem.Profissional) Then
                ids.AddRange(GetIdsProfissional(anoLetivo))
            End If

            If SubSistema.TemRecorrente() And lApps.Contains(AppItem.Recorrente) Then
                ids.AddRange(GetIdsRecorrente(anoLetivo))
            End If

            If SubSistema.TemEfa() And lApps.Contains(AppItem.Efa) Then
                ids.AddRange(GetIdsEFA(dataInicioDoAno))
            End If

            ' Batches of 2000 keep each image query's IN list bounded. A student enrolled in
            ' several subsystems or classes stays as one row per enrolment.
            Dim lChunks = New UtilService().GetSplittedList(ids, 2000)

            Dim tService = New EnsinoBasico.TurmaService
            Dim list As New List(Of Result)
            For Each lChunk In lChunks
                ' One query per chunk loads images for the distinct student ids. Students without
                ' an image simply have no match in l.
                Dim l = New ImagemCollection().Where(Imagem.Columns.Fk_Aluno, Comparison.In, lChunk.Select(Function(x) x.idAluno).Distinct).Load.GetList()

                For Each item In lChunk

                    Dim idAluno = item.idAluno

                    ' If a student has several images, Find takes the first one.
                    Dim img = l.Find(Function(x) x.Fk_Aluno = idAluno)

                    ' -1 means "not measured", covering both no image and an image read that
                    ' threw, since the empty Catch swallows the exception.
                    Dim pctg As Double = -1
                    Try
                        If img IsNot Nothing Then
                            pctg = img.ImagemX.ToImage().LuminosityPercentage
                        End If
                    Catch ex As Exception
                    End Try

                    ' A row is flagged when there is no image or no image data, or when luminosity
                    ' is outside 0.1 to 0.9. An unmeasured -1 is always outside: pctg 0.95 or -1
                    ' flags the row, while 0.5 does not.
                    If Not (img IsNot Nothing AndAlso img.ImagemX IsNot Nothing) OrElse Not pctg.IsBetween(0.1, 0.9) Then

                        ' Looks up name and process number by id in the identification database,
                        ' one query per flagged student.
                        Dim dtAluno As DataTable = SQL.Q(BdItem.Identificacao, "select " & IdentAluno.Columns.Nome & ", " & IdentAluno.Columns.NumeroProcesso & " from " & DALIDENT.Tables.IdentAluno &
                                                         " where " & IdentAluno.Columns.Pk_IdentAluno & " = @idAluno", SQL.Parameter("idAluno", item.idAluno))

                        Dim processo As String = DataRows.Try(dtAluno.Rows(0), IdentAluno.Columns.NumeroProcesso)
                        Dim nome As String = DataRows.Try(dtAluno.Rows(0), IdentAluno.Columns.Nome)

                        ' Damaged means a luminosity was measured but was out of range. Missing or
                        ' unreadable images leave this False.
                        item.foto_danificada = pctg <> -1
                        item.processo = processo
                        item.nome = nome

                        ' Only Ensino Básico rows get ano here, built from the level id.
                        ' Profissional and Recorrente rows get ano in their query helpers, and EFA
                        ' rows leave it empty.
                        If item.aplicacao = AppItem.EnsinoBasico Then
                            item.ano = tService.DaNomeAnoAlunoParaImpressao(item.idAno) & "º"
                        End If

                        list.Add(item)
                    End If
                Next
            Next


            Return (From x In list Order By x.nome Select x).ToList

        End Function

        Private Shared Function GetIdsAlunos(anoLetivo As Integer) As List(Of Result)

            ' Returns distinct enrolment rows for the school year, limited to the listed enrolment
            ' situation codes, each tagged with aplicacao 2.
            Return SQL.Q(BdItem.EnsinoBasico, "select distinct " & Matricula.Columns.Fk_Aluno & " idAluno, " & Matricula.Columns.Fk_Nivel & " idAno, " & Turma.Columns.Designacao & " turma, 2 aplicacao from " & DALENSINOBASICO.Tables.Matricula &
                         " join " & DALENSINOBASICO.Tables.Turma & " on " & Matricula.Columns.Fk_Turma & " = " & Turma.Columns.Pk_Turma &
                         " where " & Turma.Columns.AnoLectivo & " = @anoLetivo AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1,4,6,8)",
                         SQL.Parameter("anoLetivo", anoLetivo)).ToTypedList(Of Result)
        End Function

        Private Shared Function GetIdsProfissional(anoLetivo As Integer) As List(Of Result)
            Dim l = SQL.Q(BdItem.Profissional, "select distinct " & ProfissionalDAL.Matricula.Columns.Fk_Aluno & " idAluno, " & ProfissionalDAL.Turma.Columns.Fk_Ano & " idAno, " & ProfissionalDAL.Turma.Columns.Designacao & " turma, 1 aplicacao from " & ProfissionalDAL.Tables.Matricula &
                          " join " & ProfissionalDAL.Tables.LinhaMatricula & " on " & ProfissionalDAL.Matricula.Columns.Pk_Matricula & " = " & ProfissionalDAL.LinhaMatricula.Columns.Fk_Matricula &
                          " join " & ProfissionalDAL.Tables.OfertaTurno & " on " & ProfissionalDAL.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & ProfissionalDAL.OfertaTurno.Columns.Pk_OfertaTurno &
                          " join " & ProfissionalDAL.Tables.OfertaCurricular & " on " & ProfissionalDAL.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & ProfissionalDAL.OfertaCurricular.Columns.Pk_OfertaCurricular &
                          " join " & ProfissionalDAL.Tables.Turma & " on " & ProfissionalDAL.OfertaCurricular.Columns.Fk_Turma & " = " & ProfissionalDAL.Turma.Columns.Pk_Turma &
                          " where " & ProfissionalDAL.Turma.Columns.AnoLectivo & " = @anoLetivo AND " & ProfissionalDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1",
                          SQL.Parameter("anoLetivo", anoLetivo)).ToTypedList(Of Result)


            ' Builds the ano label from idAno with two offsets. For example, idAno 23 gives
            ' "10(19)".
            l.ForEach(Sub(x) x.ano = (x.idAno - 13) & "(" & (x.idAno - 4) & ")")
            Return l
        End Function

        Private Shared Function GetIdsRecorrente(anoLetivo As Integer) As List(Of Result)
            ' Uses the same join chain as the Profissional query, run against the Recorrente
            ' database, with each row tagged aplicacao 14.
            Dim l = SQL.Q(BdItem.Recorrente, "select distinct " & RecorrenteDAL.Matricula.Columns.Fk_Aluno & " idAluno, " & RecorrenteDAL.Turma.Columns.Fk_Ano & " idAno, " & RecorrenteDAL.Turma.Columns.Designacao & " turma, 14 aplicacao from " & RecorrenteDAL.Tables.Matricula &
                          " join " & RecorrenteDAL.Tables.LinhaMatricula & " on " & RecorrenteDAL.Matricula.Columns.Pk_Matricula & " = " & RecorrenteDAL.LinhaMatricula.Columns.Fk_Matricula &
                          " join " & RecorrenteDAL.Tables.OfertaTurno & " on " & RecorrenteDAL.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & RecorrenteDAL.OfertaTurno.Columns.Pk_OfertaTurno &
                          " join " & RecorrenteDAL.Tables.OfertaCurricular & " on " & RecorrenteDAL.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & RecorrenteDAL.OfertaCurricular.Columns.Pk_OfertaCurricular &
                          " join " & RecorrenteDAL.Tables.Turma & " on " & RecorrenteDAL.OfertaCurricular.Columns.Fk_Turma & " = " & RecorrenteDAL.Turma.Columns.Pk_Turma &
                          " where " & RecorrenteDAL.Turma.Columns.AnoLectivo & " = @anoLetivo AND " & ProfissionalDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " in (6,7)",
                          SQL.Parameter("anoLetivo", anoLetivo)).ToTypedList(Of Result)
            ' For example, idAno 14 gives "10º".
            l.ForEach(Sub(x) x.ano = (x.idAno - 4) & "º")
            Return l

        End Function

        Private Shared Function GetIdsEFA(dataInicio As DateTime) As List(Of Result)
            ' EFA rows carry no idAno, so it stays 0. An enrolment counts when Termo is null or 0
            ' and Fim is after the start date, and each row is tagged aplicacao 8.
            Dim l = SQL.Q(BdItem.Efa, "select distinct IdAluno idAluno, T.Designacao turma, 8 aplicacao from EFA_Matricula M " &
                          " join EFA_Turma T on M.IdTurma = T.Id " &
                          " where isnull(Termo, 0) = 0 and Fim > @dataInicio",
                          SQL.Parameter("dataInicio", dataInicio.ToSqlDate)).ToTypedList(Of Result)
            Return l

        End Function

    End Class

End Namespace
