' Looks up pupils' absences and sends SMS warnings about them to their guardians.
' GetAlunosComFaltasNoDia groups one class's absences on a single day by pupil, with one DTO per
' absence row. EnviarSMSFaltasAlunos takes a list of the same DTO type and runs three lookups:
' enrolment and discipline, guardian contact, and pupil name. It then sends one SMS per DTO and
' records every outcome against the summary.
' GetListaPksAlunosFaltaramDiasTemposLectivosDisciplinaAulasApoio groups support-lesson absences
' under a composite date, time-slot and summary key. The methods share no fields, and each creates
' its own UtilService.
Imports System.Web
Imports System.ServiceModel.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.IO.StringReader
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Shared
Imports MilaLia.Auxilio
Imports MilaLia.Utilizadores
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Reflection
Imports MilaLia.Core.SharedComponents
Imports MilaLia.Core.Extensions
Imports TalroZo.SMSs
Imports MilaLia.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports BriteRix.DALDTOs
Imports DAL = BriteRix.DAL

Namespace Profissional
    Public Class UtilsFaltasService

        ''' <summary>
        ''' Returns a dictionary keyed by pupil key, each holding one DTO per distinct absence row
        ''' for that pupil in the class on the date of DataFalta. An empty dictionary comes back
        ''' when no rows match.
        ''' </summary>
        Public Function GetAlunosComFaltasNoDia(FKTurma As Integer, FKDisciplina As Integer, DataFalta As DateTime) As Dictionary(Of Integer, List(Of DTOFaltasAlunoParaSumario))
            Dim toRet As New Dictionary(Of Integer, List(Of DTOFaltasAlunoParaSumario))

            Dim service As New GLOBAL_.UtilService()

            Dim query As String = ""

            ' The joins lead from the per-time absence type, through the summary and the absence
            ' and enrolment lines, to the enrolment. This ties each absence type to one pupil.
            ' DISTINCT removes repeated combinations of pupil, absence line, enrolment line and
            ' type.
            query = "SELECT DISTINCT " & DAL.Matricula.Columns.Fk_Aluno & ", " & DAL.LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn.QualifiedName & ", " & DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & ", " & DAL.TempoTipoFaltum.Fk_TipoFaltaColumn.QualifiedName & " "
            query &= "FROM " & DAL.Tables.TempoTipoFaltum & " INNER JOIN "
            query &= DAL.Tables.ProfessorSumario & " ON " & DAL.TempoTipoFaltum.Fk_ProfessorSumarioColumn.QualifiedName & " = " & DAL.ProfessorSumario.Pk_ProfessorSumarioColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.LinhaMatriculaFaltum & " ON " & DAL.LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn.QualifiedName & " = " & DAL.TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.LinhaMatricula & " ON " & DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & DAL.LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.Matricula & " ON " & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " "
            query &= "WHERE (" & DAL.ProfessorSumario.Columns.Fk_Turma & " = @FKTurma) AND (" & service.SQLDateEqual(DAL.ProfessorSumario.Columns.DataSumario, "@DataFalta") & ") "

            If (FKDisciplina <> 0) Then
                query &= "AND (" & DAL.ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = @FKDisciplina) "
            End If

            Dim dt As DataTable = SQL.Q(BdItem.Profissional, query, SQL.Parameter("FKTurma", FKTurma), SQL.Parameter("DataFalta", DataFalta.Date), SQL.Parameter("FKDisciplina", FKDisciplina))

            If dt.Rows.Count = 0 Then
                Return toRet
            End If

            Dim LAlunos As List(Of Integer) = dt.Distinct("FK_Aluno").ToList()

            For Each pkAluno As Integer In LAlunos
                If (toRet.ContainsKey(pkAluno)) Then
                Else

                    ' Takes every row of this pupil, so a pupil with absences in three time slots
                    ' gets a list of three DTOs.
                    Dim rows As DataRow() = dt.Select("FK_Aluno = " & pkAluno & "")

                    Dim LTudo As New List(Of DTOFaltasAlunoParaSumario)

                    For Each row As DataRow In rows
                        Dim Fj As Integer = 0
                        Dim Ic As Integer = 0
                        Dim Ji As Integer = 0
                        Dim Inj As Integer = 0
                        Dim atr As Integer = 0

                        ' Sets exactly one of the five counters to 1 for the known types. Any
                        ' other type, or a missing value read as 0, leaves all counters at 0, but
                        ' the DTO is still added. For example, a Justificada row gives Fj = 1 and
                        ' the rest 0.
                        Select Case row.Try("Fk_TipoFalta", 0)
                            Case TipoFaltaID.Injustificada
                                Inj = 1
                            Case TipoFaltaID.PorJustificar
                                Ji = 1
                            Case TipoFaltaID.InjustificadaDeAtraso
                                atr = 1
                            Case TipoFaltaID.Justificada
                                Fj = 1
                            Case TipoFaltaID.Participacao_ComFaltaMaterial
                                Ic = 1
                        End Select

                        ' The DTO receives the absence-line key, the enrolment-line key and the
                        ' pupil key, then an empty string and two zeros. The counters follow in
                        ' the order Inj, Fj, Ic, Ji, atr.
                        LTudo.Add(New DTOFaltasAlunoParaSumario(row.Try("Pk_LinhaMatriculaFalta", 0), row.Try("Pk_LinhaMatricula", 0), pkAluno, "", 0, 0, Inj, Fj, Ic, Ji, atr, False))

                    Next

                    toRet.Add(pkAluno, LTudo)

                End If


            Next

            Return toRet
        End Function

        ''' <summary>
        ''' Returns one status line per DTO in LAlunos, and each line is also saved through
        ''' SaveSumarioSMSEnviado against FKSumario. When none of the enrolment lines are found, it
        ''' returns an empty list and saves nothing.
        ''' </summary>
        Public Function EnviarSMSFaltasAlunos(FKSumario As Integer, LAlunos As List(Of DTOFaltasAlunoParaSumario), FKProfessor As Integer, FKUtilizador As Integer, NomeTipoUtilizador As String, EnderecoIP As String) As List(Of String)
            Dim retSMSEnviadoHTML As New List(Of String)
            Dim service As New GLOBAL_.UtilService()

            Dim pkProf As Integer = FKProfessor
            Dim Prof As New Professor(pkProf)

            ' Stays 0 unless the professor's NumeroContribuinte is present and numeric. This value
            ' goes to EnviaSMS.
            Dim NrCC_Professor As Integer = 0
            If Not Prof.NumeroContribuinte.NullOrEmpty() Then
                If IsNumeric(Prof.NumeroContribuinte) Then
                    NrCC_Professor = CInt(Prof.NumeroContribuinte)
                End If
            End If

            Dim Sumario_ABS As New DAL.ProfessorSumario(FKSumario)


            ' Builds the zero-padded day-month-year of the summary, then the start and end hours
            ' joined by a hyphen. This text is embedded in every message.
            Dim Hora As String = Sumario_ABS.DataSumario.To_ddmmyyyy_ZeroPadded & " " & Sumario_ABS.HoraInicio & "-" & Sumario_ABS.HoraFim

            Dim LPksLinhasMatriculas As List(Of Integer) = (From faltasAluno As DTOFaltasAlunoParaSumario In LAlunos Select faltasAluno.FK_LinhaMatricula).ToList()


            ' Follows the enrolment line through the shift offer, curricular offer, distribution
            ' and matrix to the discipline. This yields the discipline abbreviation, the guardian
            ' key and the class for each enrolment line.
            Dim query As String = "SELECT DISTINCT " & DAL.Matricula.Columns.Fk_Aluno & ", " & DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & ", " & DAL.Disciplina.SiglaColumn.QualifiedName & ", " & DAL.Matricula.EncarregadoEducacaoColumn.QualifiedName & ", "
            query &= DAL.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " "
            query &= "FROM " & DAL.Tables.LinhaMatricula & " INNER JOIN "
            query &= DAL.Tables.Matricula & " ON " & DAL.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DAL.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.OfertaTurno & " ON " & DAL.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & DAL.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.OfertaCurricular & " ON " & DAL.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & DAL.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.DistribuicaoCurricular & " ON " & DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn.QualifiedName & " = " & DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.MatrizCurricular & " ON " & DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & DAL.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " INNER JOIN "
            query &= DAL.Tables.Disciplina & " ON " & DAL.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & DAL.Disciplina.Pk_DisciplinaColumn.QualifiedName & " "
            ' The IN list is built from the key values themselves, which is why the query runs
            ' with SQL.EmptyParam.
            query &= "WHERE (" & DAL.LinhaMatricula.Columns.Pk_LinhaMatricula & " IN " & GLOBAL_.UtilService.BuildIN(LPksLinhasMatriculas, "") & ")  "

            Dim dtMatriculas As DataTable = SQL.Q(BdItem.Profissional, query, SQL.EmptyParam)
            If dtMatriculas.Rows.Count = 0 Then
                Return retSMSEnviadoHTML
            End If

            query = "SELECT " & DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & ", " & DAL.EncarregadoEducacao.TelemovelColumn.QualifiedName & ", " & DAL.EncarregadoEducacao.NomeColumn.QualifiedName & " "
            query &= "FROM " & DAL.Tables.EncarregadoEducacao & " "
            ' Loads only the guardians referenced by the EncarregadoEducacao column of the
            ' enrolment rows just read.
            query &= "WHERE (" & DAL.EncarregadoEducacao.Pk_EncarregadoEducacaoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(dtMatriculas.ColumnAsList("EncarregadoEducacao"), "") & ")"

            Dim dtEncarregadoES As DataTable = SQL.Q(BdItem.Profissional, query, SQL.EmptyParam)

            query = "SELECT " & GalmelioDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & ", " & GalmelioDal.DALIDENT.IdentAluno.NomeColumn.QualifiedName & " "
            query &= "FROM " & GalmelioDal.DALIDENT.Tables.IdentAluno & " "
            query &= "WHERE (" & GalmelioDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(LAlunos.Select(Function(x) x.FK_Aluno).ToList, "") & ")"
            ' Pupil names come from the separate identity database (BdItem.IdentPEI) rather than
            ' the Profissional one.
            Dim dtLista As DataTable = SQL.Q(BdItem.IdentPEI, query, SQL.EmptyParam)

            Dim SMSServ As New SMSService()

            ' Three checks stop a send: no enrolment row matches both the enrolment line and the
            ' pupil, the guardian row is missing, or the phone is not nine characters. Each
            ' failure adds a line and saves it with 0 in the place of the send result's number.
            For Each alunoLM In LAlunos
                ' Both conditions are required, so an enrolment line that belongs to a different
                ' pupil than the DTO claims counts as unregistered.
                Dim rowsMatricula As DataRow() = dtMatriculas.Select("PK_LinhaMatricula = " & alunoLM.FK_LinhaMatricula & " AND FK_Aluno = " & alunoLM.FK_Aluno & "")
                If rowsMatricula Is Nothing OrElse rowsMatricula.Count = 0 Then
                    retSMSEnviadoHTML.Add(alunoLM.Numero_Processo & " - Sem registo de aluno!")
                    SMSServ.SaveSumarioSMSEnviado(FKSumario, 0, AppItem.Profissional, alunoLM.Numero_Processo & " - Sem registo de aluno!", NomeTipoUtilizador, EnderecoIP)
                Else
                    Dim rowMatricula As DataRow = rowsMatricula(0)
                    ' A missing guardian key reads as 0, which then finds no guardian row and
                    ' reports the pupil as having no guardian.
                    Dim PKEE As Integer = rowMatricula.Try("EncarregadoEducacao", 0)


                    Dim rowsEE As DataRow() = dtEncarregadoES.Select("PK_EncarregadoEducacao  = " & PKEE & "")
                    If rowsEE Is Nothing OrElse rowsEE.Count = 0 Then
                        retSMSEnviadoHTML.Add(alunoLM.Numero_Processo & " - Sem registo de EE!")
                        SMSServ.SaveSumarioSMSEnviado(FKSumario, 0, AppItem.Profissional, alunoLM.Numero_Processo & " - Sem registo de EE!", NomeTipoUtilizador, EnderecoIP)
                    Else
                        Dim rowEE As DataRow = rowsEE(0)


                        ' All spaces are removed before the length check. A number stored in three
                        ' groups of three digits becomes nine characters and passes.
                        Dim Telefone As String = Trim(Replace(rowEE.Try(Of String)("Telemovel", ""), " ", ""))
                        Dim Nome As String = rowEE.Try(Of String)("Nome", "")


                        ' Only the length is checked here, not that every character is a digit.
                        If Telefone.Length <> 9 Then
                            retSMSEnviadoHTML.Add(alunoLM.Numero_Processo & " - Telemóvel do EE inválido (" & Telefone & ")")
                            SMSServ.SaveSumarioSMSEnviado(FKSumario, 0, AppItem.Profissional, alunoLM.Numero_Processo & " - Telemóvel do EE inválido (" & Telefone & ")", NomeTipoUtilizador, EnderecoIP)
                        Else

                            Dim rowsAluno As DataRow() = dtLista.Select("PK_IdentAluno = " & alunoLM.FK_Aluno & "")
                            ' NomeAluno is empty when the identity database has no row. It is
                            ' passed to EnviaSMS, while the message text uses Nome_Aluno from the
                            ' DTO.
                            Dim NomeAluno As String = If(rowsAluno.Length > 0, rowsAluno(0).Try(Of String)("Nome", ""), "")

                            Dim Message As String = "O seu educando proc. " & alunoLM.Numero_Processo & " teve falta: " & Hora & " > " & rowMatricula.Try(Of String)("Sigla", "") & " (" & alunoLM.Nome_Aluno & ")"

                            ' Item1 marks success, and Item3 is appended to the failure line.
                            ' Item2 is saved in the same slot where the failure branches above
                            ' save 0.
                            Dim res As Tuple(Of Boolean, Integer, String) = SMSServ.EnviaSMS("GALMELIO-ALUNOS-Profissional", alunoLM.FK_Aluno, NomeAluno, PKEE, rowMatricula.Try("FK_Turma", 0), NrCC_Professor, FKProfessor, Telefone, Nome, Message, New List(Of String), FKUtilizador, NomeTipoUtilizador, EnderecoIP)

                            Dim HMTL As String = ""

                            If Not res.Item1 Then
                                HMTL = alunoLM.Numero_Processo & " - Falhou envio" & vbNewLine & res.Item3
                            Else
                                HMTL = alunoLM.Numero_Processo & " - SMS enviado"
                            End If

                            retSMSEnviadoHTML.Add(HMTL)
                            SMSServ.SaveSumarioSMSEnviado(FKSumario, res.Item2, AppItem.Profissional, HMTL, NomeTipoUtilizador, EnderecoIP)
                        End If
                    End If
                End If
            Next

            Return retSMSEnviadoHTML
        End Function


        ''' <summary>
        ''' Returns pupil keys that missed support lessons of one discipline between the two dates.
        ''' They are grouped under a "date#time slot#summary" key, and a pupil appears once per
        ''' matching row.
        ''' </summary>
        Public Function GetListaPksAlunosFaltaramDiasTemposLectivosDisciplinaAulasApoio(dataInicio As DateTime, dataTermo As DateTime, pkDisciplina As Integer) As Dictionary(Of String, List(Of Integer))
            Dim toRet As New Dictionary(Of String, List(Of Integer))


            ' The columns are aliased so the loop below can read them by fixed names: Fk_Aluno,
            ' DataFalta, FK_Sumario and FK_Tempo.
            Dim query As String = DAL.DB.Select(DAL.SumarioFaltaApoioIndividual.Columns.Fk_Aluno & " Fk_Aluno", DAL.SumarioFaltaApoioIndividual.Columns.DataFalta & " DataFalta", DAL.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio & " FK_Sumario", DAL.SumarioFaltaApoioIndividual.Columns.Fk_TempoLectivo & " FK_Tempo").From(DAL.SumarioFaltaApoioIndividual.Schema).BuildSqlStatement()

            ' BETWEEN includes both ends, and both bounds are passed as dates with no time part.
            query &= " WHERE " & DAL.SumarioFaltaApoioIndividual.Columns.DataFalta & " BETWEEN @dataInicio AND @dataTermo  AND " & DAL.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina & " = @pkDisciplina "


            Dim service As New GLOBAL_.UtilService()

            Dim dt As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date), SQL.Parameter("pkDisciplina", pkDisciplina))

            For Each rowFaltaApoio As DataRow In dt.Rows
                ' A parseable date becomes zero-padded day-month-year. Anything else is kept as
                ' the raw string, so such rows still get a key.
                Dim DataFalta As String = service.TryGetValue(Of String)(rowFaltaApoio("DataFalta"), "")
                If IsDate(DataFalta) Then
                    DataFalta = CDate(DataFalta).To_ddmmyyyy_ZeroPadded()
                End If
                ' For example, an absence in time slot 3 of summary 17 yields "<date>#3#17". A
                ' missing slot gives "0" and a missing summary gives 0.
                Dim keyStr As String = DataFalta & "#" & rowFaltaApoio.Try(Of String)("FK_Tempo", "0") & "#" & rowFaltaApoio.Try("FK_Sumario", 0)

                Dim PkAluno As Integer = rowFaltaApoio("Fk_Aluno")
                ' Rows sharing a key add to one list, so two support pupils absent in the same
                ' slot and summary end up together.
                If (toRet.ContainsKey(keyStr)) Then
                    toRet(keyStr).Add(PkAluno)
                Else
                    toRet(keyStr) = {PkAluno}.ToList
                End If
            Next

            Return toRet
        End Function


    End Class
End Namespace
