' Lists, for each student and subject of a class, the vocational modules that are overdue: modules
' that at least one classmate already has a grade for while this student does not.
' ListarDadosMaximos gathers every active module of every active enrolment line in the turma of
' the first requested matricula, and flags whether each one has a grade. Listar derives the set of
' graded modules from that class-wide list, keeps only the ungraded entries of those modules, and
' writes one row per enrolment line of the requested matriculas. The whole class is read because
' "graded for someone" must look at classmates who are outside the request.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.EnsinoBasico.Vocacional.DTO
Imports TalroZo.GLOBAL_
Imports LinhaMatricula = InovarDal.DALENSINOBASICO.LinhaMatricula


Namespace EnsinoBasico.Impressao
    Public Class EB167
    
        ''' <summary>
        ''' Fixed number of ModuloAtraso columns; an enrolment line with more overdue modules shows
        ''' only the first 13 in sort order.
        ''' </summary>
        Private Const NUM_MODULOS_ATRASADOS As Integer = 13

        ''' <summary>
        ''' One active module of one student's enrolment line, with the student's identity copied in
        ''' so rows can be built without further lookups.
        ''' </summary>
        Private Structure AlunoModulo
            Public Property NumProcesso As Integer
            Public Property Nome As String
            Public Property Disciplina As String
            Public Property NumModulo As String
            Public Property TemNota As Boolean
            Public Property MatrizModuloId As Integer
            Public Property LinhaMatriculaId As Integer
            Public Property MatriculaId As Integer
        End Structure

        ''' <summary>
        ''' Returns rows ordered by NumProcesso, each with NumProcesso, Nome, Disciplina and up to
        ''' 13 overdue module numbers; isCEF only changes how module numbers are shown. Example: if
        ''' module M is graded for student A but not for B, and module N is graded for nobody, B
        ''' gets a row listing M, A gets no row for that line, and N appears for no one.
        ''' </summary>
        Public Function Listar(pkMatriculas As IEnumerable(Of Integer), isCEF As Boolean) As DataTable

            'Validado de acordo com INO-166

            'Criar DataTable com os módulos em atraso de cada aluno
            Dim dtReturn As New DataTable

            'Colunas de identificação do aluno e da disciplina
            dtReturn.Columns.Add("NumProcesso", GetType(Integer))
            dtReturn.Columns.Add("Nome", GetType(String))
            dtReturn.Columns.Add("Disciplina", GetType(String))

            ' Creates columns ModuloAtraso1 to ModuloAtraso13, which Rows.Add fills by position
            ' after the three identity columns.
            For i As Integer = 1 To NUM_MODULOS_ATRASADOS
                dtReturn.Columns.Add(String.Concat("ModuloAtraso", i), GetType(String))
            Next

            dtReturn.AcceptChanges()

            'Linha de matrícula + Nº Módulo
            Dim dadosMaximo As List(Of AlunoModulo) = ListarDadosMaximos(pkMatriculas, isCEF)

            'Lista de matriz_modulo que já têm nota em pelo menos um aluno
            Dim lstMatrizModuloId As List(Of Integer) = ( _
                From alunos In dadosMaximo _
                Where alunos.TemNota _
                Select alunos.MatrizModuloId).Distinct.ToList

            'Remover os módulos que ainda nenhum aluno tem com nota
            'Remover os módulos que o aluno já tem com nota, ficando apenas os atrasados
            dadosMaximo.RemoveAll(Function(x) Not lstMatrizModuloId.Contains(x.MatrizModuloId) OrElse x.TemNota)

            ' Filters back to the requested matriculas, since the list holds the whole class. The
            ' anonymous type uses Key fields so Distinct collapses the many module entries of one
            ' enrolment line into a single row; LinhaMatriculaId is part of the key, so two
            ' subjects of the same student give separate rows.
            For Each registo In (From item In dadosMaximo _
                                  Where pkMatriculas.Contains(item.MatriculaId) _
                                  Order By item.NumProcesso _
                                  Select New With {Key .NumProcesso = item.NumProcesso, _
                                                   Key .Nome = item.Nome, _
                                                   Key .Disciplina = item.Disciplina, _
                                                   Key .LinhaMatriculaId = item.LinhaMatriculaId}).Distinct

                'Nova linha
                Dim newLinha As New List(Of String)
                newLinha.Add(registo.NumProcesso.ToString)
                newLinha.Add(registo.Nome)
                newLinha.Add(registo.Disciplina)

                'Preencher o Nº módulos com máximo 13, pois são as colunas existentes no DataTable
                Dim lstModulos As IEnumerable(Of String) = (From y In dadosMaximo _
                                                            Where y.LinhaMatriculaId = registo.LinhaMatriculaId _
                                                            Order By y.NumModulo _
                                                            Take NUM_MODULOS_ATRASADOS _
                                                            Select y.NumModulo)

                ' NumModulo is a string, so modules sort as text, for example "10" before "2", and
                ' Take stops at the column count.
                For Each numModulo In lstModulos
                    newLinha.Add(numModulo)
                Next

                ' A shorter array leaves the remaining ModuloAtraso columns without a value; the
                ' process number string is converted into the Integer column.
                dtReturn.Rows.Add(newLinha.ToArray)
            Next

            dtReturn.AcceptChanges()
            Return dtReturn
        End Function


        ''' <summary>
        ''' Builds the class-wide list that Listar filters. Only the turma of the first id in
        ''' pkMatriculas is read, so ids belonging to other turmas produce no entries.
        ''' </summary>
        Private Function ListarDadosMaximos(pkMatriculas As IEnumerable(Of Integer), isCEF As Boolean) As List(Of AlunoModulo)

            Dim dadosMaximos As New List(Of AlunoModulo)

            'Serviços
            Dim srvMatricula As New MatriculaService

            Dim srvMatriculaVocacional As New TalroZo.EnsinoBasico.Vocacional.MatriculaService()
            Dim srvUtil As New TalroZo.GLOBAL_.UtilService
            Dim matriculaAtual As New InovarDal.DALENSINOBASICO.Matricula(pkMatriculas.FirstOrDefault)

            'Importar dados com base na turma da matricula

            Using dt As DataTable = DB.Select(Matricula.Columns.Fk_Aluno, _
                                              LinhaMatricula.Columns.Pk_LinhaMatricula, _
                                              Matricula.Columns.Pk_Matricula) _
                                               .From(Matricula.Schema) _
                                               .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                               .Where(Matricula.Columns.Fk_Turma).IsEqualTo(matriculaAtual.Fk_Turma) _
                                               .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).ExecuteDataSet.Tables(0)

                'Com base nos alunos da turma obter os seus modulos e respetivas notas
                Dim _DicAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(dt.Distinct(Matricula.Columns.Fk_Aluno))

                ' Each row is one enrolment line with situation 1 of a student in the turma. A
                ' student missing from the dictionary falls back to a new IdentAluno, so the entry
                ' keeps that object's default name and number.
                For Each linha As DataRow In dt.Rows

                    'Primeira posição no select. Obter o aluno correto
                    Dim aluno As IdentAluno = _DicAlunos.Try(linha.Try(Matricula.Columns.Fk_Aluno, 0), New IdentAluno)

                    'Obter todos os modulos e respetivas notas do aluno
                    For Each modulo As ModuloAlunoDisciplina In srvMatriculaVocacional.ListarModulosENotasDoAlunoEDisciplina(linha.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0), False)

                        ' Only modules with situation 1 are kept, so other modules count neither
                        ' as graded nor as overdue.
                        If modulo.FK_Situacao = 1 Then
                            Dim numModulo As String = If(isCEF, modulo.CodigoModulo, modulo.NumeroModuloVocacional.ToString())

                            ' TemNota is true only when the trimmed grade is non-empty, so a
                            ' missing or whitespace-only grade counts as ungraded. MatriculaId
                            ' comes from the query row so Listar can filter by the requested ids.
                            dadosMaximos.Add(New AlunoModulo() With {.NumProcesso = aluno.NumeroProcesso, _
                                                                     .Nome = aluno.Nome, _
             .Disciplina = modulo.Disciplina, _
             .LinhaMatriculaId = modulo.Fk_LinhaMatricula, _
             .MatrizModuloId = modulo.Fk_MatrizModuloVocacional, _
             .NumModulo = numModulo, _
             .TemNota = srvUtil.TryGetValue(modulo.Nota, "").Trim <> "", _
             .MatriculaId = linha.Try(Matricula.Columns.Pk_Matricula, 0)})

                        End If

                    Next

                Next
            End Using

            Return dadosMaximos

        End Function

    End Class

End Namespace
