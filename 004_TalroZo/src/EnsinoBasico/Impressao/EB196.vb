' Prints one page for each given teacher, listing the pupils of their classes who are in
' non-teaching activities, with activity, class and attendance counts. The pages are collected in
' one report book and exported in the requested format. Teacher names are fetched once for the
' whole list and looked up by ID inside the loop.
Imports i9.Services
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports TalroZo.DALDTOs
Imports InovarDal

Namespace EnsinoBasico.Impressao

Public Class EB196
    Public Class Input
        Public Property FK_Professores As List(Of Integer)
        Public Property AnoLetivo As Integer
        Public Property UsaProfissional As Boolean
        Public Property AnoLectivo123 As Boolean
        Public Property Formato As DownloadContentType
    End Class

    Public Function Imprime(input As Input) As Byte()
        Dim r As New Telerik.Reporting.ReportBook

        'Professor
        Dim daoProfessor = UtilService.DaIdentProfs(input.FK_Professores)

        For Each idProf In input.FK_Professores

            Dim _professorId As Integer = idProf

            Dim _dadosATN As List(Of DTOAlunosEmActividade) = AtividadesNaoLetivasService.DaAlunosDaTurmaEmAtividadesDosProfessores(_professorId, input.AnoLetivo, input.AnoLectivo123)
            Dim _relatorio As New Relatorios.Alunos.EB196.Formula

            _relatorio.DadosAlunos = New List(Of Relatorios.Alunos.EB196.Formula.Dados)
            ' A teacher missing from the name lookup gets an empty name instead of causing an
            ' error.
            _relatorio.NomeProfessor = If(daoProfessor.ContainsKey(_professorId), daoProfessor(_professorId).Nome, "")
            For Each _atn In _dadosATN
                Dim _da = New Relatorios.Alunos.EB196.Formula.Dados
                _da.NomeActividade = _atn.NomeActividade
                _da.NomeAluno = _atn.NomeAluno
                ' A process number of 0 is shown as blank instead of "0".
                _da.NumProcesso = If(_atn.NumProcesso <> 0, _atn.NumProcesso.ToString(), "")
                _da.TDados = _atn.TDadas.ToString
                _da.TFaltas = _atn.TFaltas.ToString
                _da.Termo = _atn.Termo
                _da.Inicio = _atn.Inicio
                _da.Turma = _atn.NomeTurma
                _da.Ano = _atn.Ano
                _relatorio.DadosAlunos.Add(_da)

            Next
            ' Each teacher still gets a page when no activity rows were found, since DadosAlunos
            ' starts as an empty list.
            Dim Pg As New Relatorios.Alunos.EB196.RelatorioEB196
            Pg.SetToReport(_relatorio)
            r.AddPage(Pg)

        Next

        Return Export(r, input.Formato)

    End Function


End Class

End Namespace
