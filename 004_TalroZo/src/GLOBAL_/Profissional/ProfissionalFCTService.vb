' Serves the FCT views of a class through the shared data-access services. One function turns the
' class's course, plan and level into per-year hour totals. Another chooses which students a
' teacher may grade, and a third builds one internship row per student. Admins and course
' directors see the whole class, while other teachers see only what they supervise.
Imports BriteRix
Imports BriteRix.DALDTOs
Imports TalroZo.GLOBAL_.DALDTOsProfissional

Namespace GLOBAL_.Profissional
Public Class ProfissionalFCTService
    Private Shared ServicoCurso As New DAL.CursoService
    Private Shared ServicoTurma As New DAL.TurmaService
    Private Shared ServicoTurmaWeb As New DAL.TurmaWebService

    Public Shared Function GetTotalHorasPorAnoLectivo(ByVal idTurma As Integer, ByVal idEscola As Integer) As DTODisciplinasCurso
        Dim idCurso As Integer = 0
        Dim idPlano As Integer = 0
        Dim idNivel As Integer = 0
        Dim r As DTODisciplinasCurso = Nothing

        ' The list is read by position as course, plan and level ids; an empty result yields an
        ' all-zero DTO instead.
        Dim IDs As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(idTurma, idEscola)

        If IDs.Count = 0 Then
            Return New DTODisciplinasCurso(0, 0, "", 0, 0, 0, 0, 0, 0, "", 0, "", "")
        End If
        idCurso = IDs(0)
        idPlano = IDs(1)
        idNivel = IDs(2)

        Dim CHFct As List(Of DTODisciplinasCurso) = ServicoCurso.DaCargaHorariaDisciplinaFCT(idCurso, idPlano, idNivel, True)

        ' Each pass overwrites r, so only the last row's hours are returned, and no rows means
        ' Nothing is returned; only the three per-year hour fields are copied.
        For Each ca In CHFct
            r = New DTODisciplinasCurso(0, 0, "", 0, 0, ca.Horas1Ano, ca.Horas2Ano, ca.Horas3Ano, 0, "", 0, "", "")
        Next

        Return r
    End Function


    Public Shared Function GetLista(ByVal idTurma As Integer, ByVal IDProfessor As Integer, ByVal LAlunosProfFCT As List(Of DTOAlunosFCT), ByVal E_admin As Boolean, ByVal IDEscola As Integer) As List(Of DTOAlunoParaAvaliacaoFCT)
        Dim IDsAlunos As New List(Of Integer)
        ' Admins and course directors of the class pass an empty id list; any other teacher passes
        ' the student ids from LAlunosProfFCT.
        If Not E_admin And Not ServicoTurma.VerificaDirectorCursoDaTurma(idTurma, IDProfessor) Then
            'Vai entregar só os orientados
            For Each p In LAlunosProfFCT
                IDsAlunos.Add(p.FK_Aluno)
            Next
            ' A restricted teacher with no supervised students still sends one id, -1, so the list
            ' handed on is never empty for a restricted caller.
            If IDsAlunos.Count = 0 Then IDsAlunos.Add(-1)
        End If
        Return ServicoTurmaWeb.DaListaAlunosParaAvaliacaoFCT(idTurma, IDEscola, IDsAlunos, True)
    End Function

    Public Shared Function GetListaEstagios(ByVal IDTurma As Integer, ByVal E_docente As Boolean, ByVal E_diretorCurso As Boolean, ByVal E_DiretorTurma As Boolean, ByVal E_admin As Boolean, ByVal IDProfessor As Integer, ByVal NumPautaTurmaProcesso As Boolean) As List(Of DTOEstagio)

        Dim RetornoEstagio As List(Of DTOEstagio) = New List(Of DTOEstagio)
        Dim AlunosFCT As List(Of DTOAlunosFCT) = ServicoTurma.DaListaAlunosFCT(IDTurma, NumPautaTurmaProcesso)
        Dim dadosEstagio As DTOEstagio
        Dim estagio As DTOAlunosFCTEstagio

        ' Only a plain teacher, holding none of the director or admin roles, is limited to
        ' students with an internship supervised by IDProfessor; every other caller gets one row
        ' per student.
        If E_docente = True And E_diretorCurso = False And E_DiretorTurma = False And E_admin = False Then
            For Each aaa In AlunosFCT
                If aaa._Estagio Is Nothing Then
                    Continue For
                Else
                    If aaa._Estagio.Exists(Function(x) x._FKOrientador = IDProfessor) = False Then
                        Continue For
                    Else
                        Dim dadosEmpresa As String = ""
                        Dim dadosMonitor As String = ""
                        Dim dadosOrientador As String = ""
                        Dim plus As String = ""

                        ' The marker flags extra internships, e.g. two internships at company X
                        ' show "X (+)".
                        If aaa._Estagio.Count > 1 Then plus = " (+)"

                        ' Cannot be Nothing here, because Exists above found a match; the row
                        ' shows this teacher's internship, not necessarily the first.
                        estagio = aaa._Estagio.FirstOrDefault(Function(x) x._FKOrientador = IDProfessor)

                        If Not estagio Is Nothing Then
                            dadosEmpresa = estagio._NomeEmpresa & plus
                            dadosMonitor = estagio._NomeMonitor & plus
                            dadosOrientador = estagio._NomeOrientador & plus
                        End If

                        dadosEstagio = New DTOEstagio With {.idMatriculaAlunoFCT = aaa.PK_MatriculaAlunoFCT, .IDAluno = aaa.FK_Aluno, .Processo = aaa.Processo, .NumeroOrdem = aaa.NumOrdemTurma, .NomeAluno = aaa.Nome, .NomeEmpresa = dadosEmpresa, .NomeMonitor = dadosMonitor, .ProfessorOrientador = dadosOrientador}
                        RetornoEstagio.Add(dadosEstagio)
                    End If
                End If
            Next
        Else
            For Each aaa In AlunosFCT

                Dim est As List(Of DTOAlunosFCTEstagio) = aaa._Estagio
                Dim dadosEmpresa As String = ""
                Dim dadosMonitor As String = ""
                Dim dadosOrientador As String = ""
                Dim plus As String = ""

                ' Students without internships still get a row with empty company, monitor and
                ' supervisor text; otherwise the first internship is shown.
                If est IsNot Nothing AndAlso est.Count > 1 Then plus = " (+)"

                If Not est Is Nothing Then
                    If est.Count > 0 Then
                        dadosEmpresa = est(0)._NomeEmpresa & plus
                        dadosMonitor = est(0)._NomeMonitor & plus
                        dadosOrientador = est(0)._NomeOrientador & plus
                    End If
                End If

                dadosEstagio = New DTOEstagio With {.idMatriculaAlunoFCT = aaa.PK_MatriculaAlunoFCT, .IDAluno = aaa.FK_Aluno, .Processo = aaa.Processo, .NumeroOrdem = aaa.NumOrdemTurma, .NomeAluno = aaa.Nome, .NomeEmpresa = dadosEmpresa, .NomeMonitor = dadosMonitor, .ProfessorOrientador = dadosOrientador}

                RetornoEstagio.Add(dadosEstagio)

            Next
        End If

        Return RetornoEstagio

    End Function
End Class
End Namespace
