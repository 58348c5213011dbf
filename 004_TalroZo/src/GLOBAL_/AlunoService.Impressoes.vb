Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    ''' <summary>
    ''' What the print services read of a student: birthplace and residence, class of the year, process number.
    ''' </summary>
    Partial Public Class AlunoService

        ''' <summary>
        ''' The student's birthplace (parish Id_Naturalidade and country Id_NaturalidadePais) and residence (parish
        ''' Id_Freguesia_Residencia), each with its parish, municipality and district (MISI tables: a municipality's
        ''' code is the first 4 digits of its parishes', a district's the first 2).
        ''' </summary>
        Public Function Get_DadosMoradaNaturalidade(pkAluno As Integer) As DALDTOs.DTOMoradaNaturalidadeAluno
            Dim aluno As New DALIDENT.IdentAluno(pkAluno)
            Dim nat = Local(aluno.Id_Naturalidade)
            Dim pais As New DALMISI.Nacionalidade_Misi(aluno.Id_NaturalidadePais)
            Dim naturalidade As New DALDTOs.DTOMoradaNaturalidadeAluno_Naturalidade(aluno.Id_Naturalidade, aluno.Id_NaturalidadePais, If(pais.Nacionalidade, ""),
                nat.PK_Freguesia, nat.Cod_Freguesia, nat.Freguesia, nat.PK_Concelho, nat.Cod_Concelho, nat.Concelho, nat.PK_Distrito, nat.Cod_Distrito, nat.Distrito)
            Dim res = Local(aluno.Id_Freguesia_Residencia)
            Dim residencia As New DALDTOs.DTOMoradaNaturalidadeAluno_Residencia(aluno.Id_Freguesia_Residencia,
                res.PK_Freguesia, res.Cod_Freguesia, res.Freguesia, res.PK_Concelho, res.Cod_Concelho, res.Concelho, res.PK_Distrito, res.Cod_Distrito, res.Distrito)
            Return New DALDTOs.DTOMoradaNaturalidadeAluno(naturalidade, residencia)
        End Function

        ''' <summary>
        ''' The parish of id pkFreguesia with its municipality and district; empty names and zero codes for what is not found.
        ''' </summary>
        Private Shared Function Local(pkFreguesia As Integer) As DALDTOs.DTOMoradaNaturalidadeAluno_Comum
            Dim f As New DALMISI.Freguesias_Misi(pkFreguesia)
            Dim codFreg = If(f.CodFreg, "").Trim
            Dim c = If(codFreg.Length >= 4, New DALMISI.Concelhos_Misi(DALMISI.Concelhos_Misi.Columns.CodConc, codFreg.Substring(0, 4)), New DALMISI.Concelhos_Misi())
            Dim d = If(codFreg.Length >= 2, New DALMISI.Distritos_Misi(DALMISI.Distritos_Misi.Columns.CodDist, codFreg.Substring(0, 2)), New DALMISI.Distritos_Misi())
            Return New DALDTOs.DTOMoradaNaturalidadeAluno_Comum(f.Pk_FreguesiasMISI, Codigo(f.CodFreg), If(f.Freguesia, ""),
                                                               c.Pk_Concelhos_Misi, Codigo(c.CodConc), If(c.Concelho, ""),
                                                               d.Pk_Distritos_Misi, Codigo(d.CodDist), If(d.Distrito, ""))
        End Function

        Private Shared Function Codigo(cod As String) As Integer
            Dim n As Integer
            Return If(Integer.TryParse(If(cod, "").Trim, n), n, 0)
        End Function

        ''' <summary>
        ''' The class of the student's latest enrolment of the school year, as "year#class#class id#school year
        ''' number" (e.g. "10.º Ano#A#123#10"); empty when he has none that year.
        ''' </summary>
        Public Function DaAnoTurmaAluno(pkAluno As Integer, anoLectivo As Integer) As List(Of String)
            Dim lista As New List(Of String)
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Designacao, DALENSINOBASICO.Turma.Columns.Fk_Ano) _
                     .From(DALENSINOBASICO.Matricula.Schema) _
                     .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                     .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
                     .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                     .OrderDesc(DALENSINOBASICO.Matricula.Columns.DataMatricula).ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return lista
            Dim r = dt.Rows(0)
            Dim ano As New DALIDENT.NomeAnoEscolar(r.Try(DALENSINOBASICO.Turma.Columns.Fk_Ano, 0))
            lista.Add(If(ano.Designacao, "") & "#" & r.Try(DALENSINOBASICO.Turma.Columns.Designacao, "") & "#" &
                      r.Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0) & "#" & ano.PK_AnoEscolar)
            Return lista
        End Function

        ''' <summary>
        ''' The id of the student of process number processo in the school idEscola; 0 when there is none.
        ''' </summary>
        Public Function DaIDAlunoPeloProcesso(processo As Integer, idEscola As Integer) As Integer
            Return New BriteRix.DAL.AlunoService().DaIdAlunoPeloProcesso(processo, idEscola)
        End Function

        ''' <summary>
        ''' The id of the student of process number processo in the default school; 0 when there is none.
        ''' </summary>
        Public Function DaIDPeloProcesso(processo As Integer) As Integer
            Return DaIDAlunoPeloProcesso(processo, MilaLia.Core.Shared.Estabelecimento.IDEstabelecimentoDefault)
        End Function

        ''' <summary>
        ''' The id of the student whose tax number is nif; 0 when none (or nif is no number).
        ''' </summary>
        Public Function DaIDAlunoSeNIFAlunoJaExiste(nif As String) As Integer
            Dim n As Integer
            If Not Integer.TryParse(If(nif, "").Trim, n) OrElse n <= 0 Then Return 0
            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).From(DALIDENT.IdentAluno.Schema) _
                     .Where(DALIDENT.IdentAluno.Columns.NFiscal).IsEqualTo(n).ExecuteDataSet().Tables(0)
            Return If(dt.Rows.Count = 0, 0, dt.Rows(0).Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0))
        End Function

        ''' <summary>
        ''' How many other students share the student's father or mother (by tax number), as text.
        ''' </summary>
        Public Shared Function GetTotalIrmaos(pkAluno As Integer) As String
            Dim aluno As New DALIDENT.IdentAluno(pkAluno)
            Dim nifs = {aluno.NFiscalPAI, aluno.NFiscalMAE}.Where(Function(x) x > 0).ToList
            If nifs.Count = 0 Then Return "0"
            Dim dt = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.NFiscalPAI, DALIDENT.IdentAluno.Columns.NFiscalMAE) _
                     .From(DALIDENT.IdentAluno.Schema) _
                     .Where(DALIDENT.IdentAluno.Columns.NFiscalPAI).In(nifs).Or(DALIDENT.IdentAluno.Columns.NFiscalMAE).In(nifs).ExecuteDataSet().Tables(0)
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) r.Try(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, 0)).Where(Function(id) id <> pkAluno).Distinct.Count.ToString
        End Function

        ''' <summary>
        ''' The marks of a secondary qualification in the order of the course's subjects (MatrizCurricular.Ordem of
        ''' the course fkCurso); subjects not in the course follow, in the order given.
        ''' </summary>
        Public Function OrdenaListadisciplinasPelaOrdemCurso(notas As List(Of DALIDENT.HabilitacoesSecundarioNota), fkCurso As Integer) As List(Of DALIDENT.HabilitacoesSecundarioNota)
            Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.MatrizCurricular.Columns.Ordem) _
                     .From(DALENSINOBASICO.MatrizCurricular.Schema).Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(fkCurso).ExecuteDataSet().Tables(0)
            Dim ordem As New Dictionary(Of Integer, Integer)
            For Each r As DataRow In dt.Rows
                Dim idDisc = r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0)
                Dim o = r.Try(DALENSINOBASICO.MatrizCurricular.Columns.Ordem, Integer.MaxValue)
                If Not ordem.ContainsKey(idDisc) OrElse o < ordem(idDisc) Then ordem(idDisc) = o
            Next
            Return notas.OrderBy(Function(n) If(ordem.ContainsKey(n.Fk_Disciplina), 0, 1)) _
                        .ThenBy(Function(n) If(ordem.ContainsKey(n.Fk_Disciplina), ordem(n.Fk_Disciplina), 0)).ToList
        End Function

        ''' <summary>
        ''' The student's name and date of birth.
        ''' </summary>
        Public Function DaNomeEDataNascimentoAluno(pkAluno As Integer) As Tuple(Of String, Date?)
            Dim aluno As New DALIDENT.IdentAluno(pkAluno)
            Return Tuple.Create(aluno.Nome, If(aluno.NascimentoHasValue, CType(aluno.Nascimento, Date?), Nothing))
        End Function

        ''' <summary>
        ''' The student's date of birth; Nothing when it is not recorded.
        ''' </summary>
        Public Function DaDataNascimentoAlunoNullable(pkAluno As Integer) As Date?
            Dim aluno As New DALIDENT.IdentAluno(pkAluno)
            Return If(aluno.NascimentoHasValue, CType(aluno.Nascimento, Date?), Nothing)
        End Function

        ''' <summary>
        ''' Id, name and process number of one student.
        ''' </summary>
        Public Function GetIdentificacaoSimples(idAluno As Integer) As DALDTOs.DTOAlunoIdentSimples
            Return If(GetIdentificacoesSimples({idAluno}).FirstOrDefault, New DALDTOs.DTOAlunoIdentSimples With {.IdAluno = idAluno, .Nome = ""})
        End Function

        ''' <summary>
        ''' The ids of the students enrolled in a class of the school year.
        ''' </summary>
        Public Shared Function GetPKAlunos(anoLectivo As Integer) As List(Of Integer)
            Dim dt = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(DALENSINOBASICO.Matricula.Schema) _
                     .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                     .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) r.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)).ToList
        End Function

        ''' <summary>
        ''' The student's enrolments of regular education, year by year (009's reading of them, in its order).
        ''' </summary>
        Public Function DaListaPercursoEscolarAluno(pkAluno As Integer) As List(Of DTOPercursoEscolarAluno)
            Dim lista As New List(Of DTOPercursoEscolarAluno)
            Dim servico As New BriteRix.DAL.AlunoService()
            servico.DaListaPercursoEscolarAluno_InovarAlunos(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, BriteRix.DAL.UtilService.DaConnectionStringInovarMISI(), pkAluno, lista)
            lista.Sort(New BriteRix.ComparadorDTOPercursoEscolarAluno())
            Return lista
        End Function

    End Class
End Namespace
