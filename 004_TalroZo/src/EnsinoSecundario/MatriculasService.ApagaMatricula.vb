' Deletes a secondary-school enrolment, or only the part of it tied to one class, and lists grade
' rows from a qualification record for a given school year. ApagaMatriculaSecundario compares the
' enrolment's own class with the class it is given. When they match, the whole enrolment and its
' dependents are removed; otherwise only the lines whose curricular offering belongs to that class
' go. Both paths pass the affected line keys to FaltasService before deleting, and always remove
' grade and absence rows before the lines that own them.
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports System.Data.Common
Imports InovarDal.DALIDENT
Imports System.Runtime.CompilerServices
Imports TalroZo.EnsinoBasico
Imports System.Linq
Imports MilaLia.Core
Imports InovarDal
Imports MilaLia.Core.Validos
Imports Acesso = InovarDal.UserProfileManager
Imports MilaLia.Core.Extensions.DateTimes
Imports CrystalDecisions.CrystalReports.Engine
Imports galnevex.Services
Imports galnevex.Services.Dados
Imports galnevex.Services.Enumeracoes
Namespace EnsinoSecundario

    Partial Public Class MatriculasService


        ''' <summary>
        ''' The ordering inside each branch matters: keys are gathered first, dependents are deleted
        ''' next, and parent rows are deleted last.
        ''' </summary>
        Public Sub ApagaMatriculaSecundario(idAluno As Integer, idTurma As Integer, anoLectivo As Integer,
                                            apagaEncEducacao As Boolean, nomeTurma As String, idMatricula As Integer, user As String, ip As String)
            Dim mat As New Matricula(idMatricula)
            Dim turma As New Turma(idTurma) 'idTurma vem do botão apaga inscricoes

            ' A mismatch means the enrolment belongs to another class and only has lines in
            ' offerings of idTurma, so the enrolment itself must survive.
            If mat.Fk_Turma = idTurma Then  ' apaga linhas de matricula das ofertas tambem associadas ao if apaga enc educacao pode se juntar
                'guarda o historico da matricula
                Dim logService = New LogService(user, ip)
                ' History is stored before any deletion, while the enrolment rows still exist.
                logService.GuardarHistoricoDaMatricula(idMatricula)
                If apagaEncEducacao Then
                    ' The guardian key is read from a fresh load of the same enrolment and deleted
                    ' before the enrolment row itself.
                    Dim idEnc = New Matricula(mat.Pk_Matricula).Fk_EncarregadoEducacao
                    EncarregadoEducacao.Delete(idEnc)
                End If

                Dim linhasamatricula As LinhaMatriculaCollection
                ' Every line of the enrolment is loaded here, with no class filter, because the
                ' whole enrolment is going.
                linhasamatricula = New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_Matricula, mat.Pk_Matricula).Load()
                Dim listaLinhas = linhasamatricula.Select(Function(x) x.Pk_LinhaMatricula).ToList()

                FaltasService.GuardaFaltasENotasQuandoApagaMatricula(listaLinhas, anoLectivo, idAluno, nomeTurma, turma.Fk_Ano, user, ip)


                ' Grades and absences reference lines through Fk_LinhaMatricula, so they are
                ' removed before the lines are deleted below.
                DB.Delete().From(LinhaMatriculaNota.Schema).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).In(listaLinhas).Execute()
                DB.Delete().From(MatriculaFaltum.Schema).Where(MatriculaFaltum.Columns.Fk_LinhaMatricula).In(listaLinhas).Execute()

                MatriculaDadosExtraService.DeleteMatriculaDadosExtra(mat.Pk_Matricula, MilaLia.Core.Shared.AppItem.EnsinoSecundario)

                'apaga da matricula na linha primeiro
                LinhaMatricula.Delete(LinhaMatricula.Columns.Fk_Matricula, mat.Pk_Matricula)


                'guardar faltas matricula e declaração de matricula apagadas
                FaltasService.GuardaMatriculaQuandoApagada(mat.Pk_Matricula, anoLectivo)

                ' apaga a matricula
                Matricula.Delete(mat.Pk_Matricula)

                ' Apaga a escola de origem
                MatriculaSecundarioExtra.Delete(MatriculaSecundarioExtra.Columns.Fk_Matricula, mat.Pk_Matricula)

            Else
                Dim dts As DataTable

                ' This joins each line to its OfertaTurno and then to its OfertaCurricular,
                ' keeping only lines of this enrolment whose offering is in idTurma. For example,
                ' an enrolment in class 5 with lines in class 8 offerings, called with idTurma 8,
                ' loses only those lines.
                dts = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(LinhaMatricula.Schema).
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(mat.Pk_Matricula).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

                ' Distinct yields each line key once even if the joins repeat a row.
                Dim lstLinhas As List(Of Integer) = dts.Distinct(Of Integer)(LinhaMatricula.Columns.Pk_LinhaMatricula).ToList()

                FaltasService.GuardaFaltasENotasQuandoApagaMatricula(lstLinhas, anoLectivo, idAluno, nomeTurma, turma.Fk_Ano, user, ip)


                ' Elimina dados extra matricula
                MatriculaDadosExtraService.DeleteMatriculaDadosExtra(mat.Pk_Matricula, MilaLia.Core.Shared.AppItem.EnsinoSecundario)

                'apaga todas as dependencias da matricula
                DB.Delete().From(LinhaMatriculaNota.Schema).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).In(lstLinhas).Execute()
                ' Lines of the enrolment in other classes are untouched because only keys in
                ' lstLinhas are deleted.
                DB.Delete().From(MatriculaFaltum.Schema).Where(MatriculaFaltum.Columns.Fk_LinhaMatricula).In(lstLinhas).Execute()

                'apaga as linhas da matriula
                DB.Delete().From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).In(lstLinhas).Execute()


                '  Apaga as escolas de origem
                DB.Delete().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(mat.Pk_Matricula).And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(idTurma).Execute()

            End If


        End Sub

        ''' <summary>
        ''' Each grade row of the record is checked against anoComparar, and the rows whose grade
        ''' for that year is neither numeric nor marked E are returned.
        ''' </summary>
        Public Function DaListaDeDisciplinaReprovadasNoAnoAnterior(ByVal idHab As Integer, anoComparar As Integer) As List(Of HabilitacoesSecundarioNota)
            Dim hab As New HabilitacoesSecundario(idHab)
            Dim lstNotas As HabilitacoesSecundarioNotaCollection = New HabilitacoesSecundarioNotaCollection().Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, idHab).Load()
            Dim listConteudos As New List(Of HabilitacoesSecundarioNota)

            For Each n As HabilitacoesSecundarioNota In lstNotas
                ' Disciplines 11 and 12 are never returned.
                If n.Fk_Disciplina = 11 Then Continue For
                If n.Fk_Disciplina = 12 Then Continue For
                ' The years this discipline lacks in the curriculum are used to skip rows for a
                ' year the discipline does not have.
                Dim lista = New SecundarioService().DaListaAnosQueDisciplinaNaoTem(hab.Fk_Curriculo, n.Fk_Disciplina, n.Fk_TipoDisciplina)
                Dim nota As String = ""
                ' For anoComparar 11, the Nota11Ano column is read, and the row is skipped if the
                ' list contains 15.
                Select Case anoComparar
                    Case 10
                        nota = n.Nota10Ano
                        If lista.Contains(14) Then Continue For
                    Case 11
                        nota = n.Nota11Ano
                        If lista.Contains(15) Then Continue For
                    Case 12
                        nota = n.Nota12Ano
                        If lista.Contains(16) Then Continue For
                End Select
                If {"E", "E)"}.Contains(nota) Then Continue For
                ' Any numeric grade is skipped whatever its value, so "9" is dropped just like
                ' "15".
                If IsNumeric(nota) Then Continue For
                listConteudos.Add(n)

            Next

            ' Rows come back in the order the collection loaded them.
            Return listConteudos
        End Function

    End Class

End Namespace
