' Builds, for each id in idsAlunos, a DataTable listing every Curso/Disciplina offered to the
' given Turma ids, with that aluno's contact and encarregado details repeated on each row. All
' data is loaded up front in a few bulk queries and turned into dictionaries. The loop over alunos
' then only does in-memory lookups, so every table shares the same Curso/Disciplina rows in the
' same order.
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL
Imports BriteRix.DALIDENT
Imports InovarDal.DALMISI
Imports SubSonic


Namespace Profissional
Public Class P119

    Public Shared Function Imprimir_P119(ByVal idsAlunos As List(Of Integer), ByVal idsTurmas As List(Of Integer)) As List(Of DataTable)
        Dim lstTables As New List(Of DataTable)

        ' Links Turma to Curso and Disciplina through OfertaCurricular, DistribuicaoCurricular and
        ' MatrizCurricular, and drops offers whose CargaHoraria is 0. The ordering by year, Turma
        ' designation, Curso name and MatrizCurricular order becomes the row order of every
        ' returned table.
        Dim dsTurmas = BriteRix.DAL.DB.Select(Curso.NomeColumn.QualifiedName, Disciplina.NomeExtensoColumn.QualifiedName, Turma.Fk_AnoColumn.QualifiedName).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).Where(Turma.Columns.Pk_Turma).In(idsTurmas).And(OfertaCurricular.Columns.CargaHoraria).IsNotEqualTo(0).OrderAsc(Turma.Columns.Fk_Ano, Turma.DesignacaoColumn.QualifiedName, Curso.Columns.Nome, MatrizCurricular.OrdemColumn.QualifiedName).ExecuteDataSet
        ' ToDictionary throws if the query returns two rows with the same Pk_IdentAluno.
        Dim alunosDictionary = BriteRix.DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(idsAlunos).ExecuteAsCollection(Of IdentAlunoCollection)().ToDictionary(Function(a) a.Pk_IdentAluno)
        Dim codigosPostais = UtilService.HashCodigoPostal((From a In alunosDictionary.Values Where a.Id_Codigo_PostalHasValue Select a.Id_Codigo_Postal))
        Dim alunoIdEncarregado As New Dictionary(Of Integer, Integer)
        ' Keeps only active Matricula rows with a non-zero EncarregadoEducacao, newest
        ' DataMatricula first, so the loop below keeps the most recent one for each aluno.
        Dim dsAluno = BriteRix.DAL.DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.EncarregadoEducacao).From(Matricula.Schema).Where(Matricula.Columns.Fk_Aluno).In(idsAlunos).And(Matricula.Columns.EncarregadoEducacao).IsNotEqualTo(0).And(Matricula.Columns.MatriculaActiva).IsNotEqualTo(0).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet()
        For Each rowM As DataRow In dsAluno.Tables(0).Rows
            Dim alunoId As Integer = CInt(rowM("FK_Aluno"))
            ' Later, older rows for an aluno already seen are ignored.
            If Not alunoIdEncarregado.ContainsKey(alunoId) Then
                alunoIdEncarregado.Item(alunoId) = CInt(rowM("EncarregadoEducacao"))
            End If
        Next
        ' Distinct keeps repeated encarregado ids out of the IN list, since several alunos can
        ' share one.
        Dim encarregados = BriteRix.DAL.DB.Select().From(EncarregadoEducacao.Schema).Where(EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(alunoIdEncarregado.Values.Distinct).ExecuteAsCollection(Of EncarregadoEducacaoCollection).ToDictionary(Function(e) e.Pk_EncarregadoEducacao)

        ' One table is produced per entry, including duplicates, a 0 id or an unknown id. In those
        ' cases the rows are still added but the aluno and encarregado columns stay empty.
        For Each idAluno In idsAlunos
            Dim tblAluno As New DataTable

            tblAluno.Columns.Add("Curso", GetType(String))
            tblAluno.Columns.Add("Disciplina", GetType(String))
            tblAluno.Columns.Add("NomeAluno", GetType(String))
            tblAluno.Columns.Add("MoradaAluno", GetType(String))
            tblAluno.Columns.Add("CodigoPostal", GetType(String))
            tblAluno.Columns.Add("Telefone", GetType(String))
            tblAluno.Columns.Add("Email", GetType(String))
            tblAluno.Columns.Add("NomeEE", GetType(String))
            tblAluno.Columns.Add("TelefoneEE", GetType(String))
            tblAluno.AcceptChanges()

            Dim alunoNome As String = ""
            Dim alunoMorada As String = ""
            Dim alunoCodigoPostal As String = ""
            Dim alunoTelefone As String = ""
            Dim alunoEmail As String = ""
            Dim encarregadoNome As String = ""
            Dim encarregadoTelefone As String = ""

            Dim aluno As IdentAluno = Nothing
            If idAluno <> 0 AndAlso alunosDictionary.TryGetValue(idAluno, aluno) Then
                alunoNome = aluno.Nome
                ' Line breaks in the address become spaces so it prints on one line.
                alunoMorada = Replace(aluno.Residencia, vbCrLf, " ")
                If aluno.Id_Codigo_PostalHasValue Then
                    Dim cp As InovarDal.DALMISI.T_Codigos_Postai = Nothing
                    If codigosPostais.TryGetValue(aluno.Id_Codigo_Postal, cp) Then
                        alunoCodigoPostal = cp.Codigo & " " & cp.CP3 & " " & cp.Localidade
                    End If
                End If
                ' Strings.Trim treats Nothing as "", so a missing or blank Telemovel falls back to
                ' TELEFONE1. The encarregado phone below follows the same rule with Telefone.
                alunoTelefone = If(Trim(aluno.Telemovel) <> "", aluno.Telemovel, aluno.TELEFONE1)
                alunoEmail = aluno.Email
                Dim idEncarregado As Integer = 0
                ' An aluno with no qualifying Matricula has no entry here and keeps empty
                ' encarregado fields.
                If alunoIdEncarregado.TryGetValue(idAluno, idEncarregado) Then
                    Dim encarregado As EncarregadoEducacao = Nothing
                    If encarregados.TryGetValue(idEncarregado, encarregado) Then
                        encarregadoNome = encarregado.Nome
                        encarregadoTelefone = If(Trim(encarregado.Telemovel) <> "", encarregado.Telemovel, encarregado.Telefone)
                    End If
                End If
            End If

            For Each rowT As DataRow In dsTurmas.Tables(0).Rows
                Dim turmaNome As String = rowT.Try(Of String)("Nome", "")
                Dim disciplinaNomeExtenso As String = rowT.Try(Of String)("NomeExtenso", "")
                Dim ano As Integer = rowT.Try("FK_Ano", 0)

                Dim strAno As String = ""
                ' Only FK_Ano 14, 15 and 16 get a year suffix. Any other value leaves strAno
                ' empty.
                Select Case ano
                    Case 14
                        strAno = " (10º Ano)"
                    Case 15
                        strAno = " (11º Ano)"
                    Case 16
                        strAno = " (12º Ano)"
                End Select

                ' Cuts the name at its first "(", case-insensitive, and trims it. For example,
                ' "Ciências (Geral)" with ano 15 becomes "Ciências (11º Ano)". A name with no
                ' parenthesis is only trimmed before the suffix is appended.
                Dim posParentese As Integer = InStr(turmaNome, "(", CompareMethod.Text)
                Dim cursoNome As String
                If posParentese > 0 Then
                    cursoNome = Trim(Mid(turmaNome, 1, posParentese - 1)) & strAno
                Else
                    cursoNome = Trim(turmaNome) & strAno
                End If

                tblAluno.Rows.Add(cursoNome, disciplinaNomeExtenso, alunoNome, alunoMorada, alunoCodigoPostal, alunoTelefone, alunoEmail, encarregadoNome, encarregadoTelefone)
            Next

            ' Marks the added rows as unchanged, so the table carries no pending row states.
            tblAluno.AcceptChanges()
            lstTables.Add(tblAluno)
        Next

        ' Tables are in the same order as idsAlunos, one per entry.
        Return lstTables
    End Function

End Class
End Namespace
