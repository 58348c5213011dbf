' Builds a DataTable that prints a class roster as a grid of six students per row, each with
' number, photo, short name and situation code. The class's students are loaded once, along with
' their extra enrolment records for this class and their images, and each becomes a DTO filled
' from those lookups. The list is then sorted and cut into groups of six, with empty slots padded
' so every row carries all 24 values.
Imports TalroZo.GLOBAL_
Imports Relatorios.Alunos
Imports InovarDal


Namespace EnsinoBasico.Impressao
    Public Class EB019Profij
        ''' <summary>
        ''' If ordemAlfabetica is true, it wins over ordemProcesso for sorting. ordemProcesso still
        ''' decides whether the printed number is the process number or the class number, even when
        ''' sorting is alphabetical.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, ordemProcesso As Boolean, ordemAlfabetica As Boolean) As DataTable
            Dim alunosTurma As New List(Of DALDTOs.DTOAlunoRelacaoTurma)
            Dim DT As New DataTable
            ' Columns are added in four blocks of six (numbers, photos, names, situations), and
            ' the positional Rows.Add below depends on exactly this order.
            For i As Integer = 1 To 6
                DT.Columns.Add("NumAluno_" & i, GetType(Integer))
            Next
            For i As Integer = 1 To 6
                DT.Columns.Add("Foto_" & i, GetType(Byte()))
            Next
            For i As Integer = 1 To 6
                DT.Columns.Add("NomeAluno_" & i, GetType(String))
            Next
            For i As Integer = 1 To 6
                DT.Columns.Add("SituacaoAluno_" & i, GetType(String))
            Next

            DT.AcceptChanges()
            Dim listaAlunos As List(Of DALDTOs.DTOAlunosTurma) = New TurmaService().DaListaAlunosTurma(pkTurma)
            Dim listaMatriculas = listaAlunos.Select(Function(x) x.FK_Matricula).ToList
            Dim hash = UtilService.HashMatricula(listaMatriculas)
            ' Extra enrolment records and images are each fetched in one query for the whole list,
            ' so the loop below filters them in memory instead of querying per student.
            Dim listaMatExtra = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema).Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).In(listaMatriculas).And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of DALENSINOBASICO.MatriculaSecundarioExtraCollection)
            Dim _ImagemList = DALIMAGENS.DB.Select.From(DALIMAGENS.Imagem.Schema).Where(DALIMAGENS.Imagem.Columns.Fk_Aluno).In(listaAlunos.Select(Function(x) x.FK_Aluno)).ExecuteAsCollection(Of DALIMAGENS.ImagemCollection)
            For Each alunoRelacao In listaAlunos
                Dim aluno As New DALDTOs.DTOAlunoRelacaoTurma
                Dim fketurma = alunoRelacao.FK_Matricula
                Dim fkAluno = alunoRelacao.FK_Aluno
                Dim numTurma = alunoRelacao.NumeroOrdemTurma

                ' When an extra enrolment record exists for this enrolment, its Numeracao replaces
                ' the class order number, and the first one is used if there are several.
                Dim matExt = listaMatExtra.Where(Function(x) x.Fk_Matricula = fketurma)
                If matExt.Count > 0 Then
                    numTurma = matExt.First.Numeracao
                End If
                aluno.Numero = numTurma
                aluno.Processo = alunoRelacao.NumeroProcesso
                Dim imagens = _ImagemList.Where(Function(x) x.Fk_Aluno = fkAluno)
                If imagens.Count > 0 Then
                    aluno.Foto = imagens.First.ImagemX
                Else
                    aluno.Foto = Nothing
                End If
                aluno.Nome = alunoRelacao.NomeAluno
                ' Situation ids 2, 3, 4 and 7 map to two-letter codes, and any other id prints as
                ' "X".
                Select Case alunoRelacao.FK_SituacaoMatricula
                    Case 2
                        aluno.Situacao = "AM"
                    Case 3
                        aluno.Situacao = "TR"
                    Case 4
                        aluno.Situacao = "EF"
                    Case 7
                        aluno.Situacao = "MT"
                    Case Else
                        aluno.Situacao = "X"
                End Select
                alunosTurma.Add(aluno)
            Next

            ' Accents are stripped only for the sort key, so accented and plain names sort
            ' together while the stored name is unchanged.
            If ordemAlfabetica Then
                Dim UtilService As New UtilService
                alunosTurma = alunosTurma.OrderBy(Function(x) UtilService.StripAccents(x.Nome)).ToList
            ElseIf ordemProcesso Then
                alunosTurma = alunosTurma.OrderBy(Function(x) x.Processo).ToList
            Else
                alunosTurma = alunosTurma.OrderBy(Function(x) x.Numero).ToList
            End If

            ' Each pass fills one row from six consecutive students. For example, 14 students give
            ' passes at 0, 6 and 12, and the last row holds students 12 and 13 plus four blank
            ' slots.
            For x As Integer = 0 To alunosTurma.Count - 1 Step 6
                Dim Numeros As New List(Of Integer)
                Dim fotos As New List(Of Byte())
                Dim nome As New List(Of String)
                Dim situacao As New List(Of String)
                Dim i0 = x
                Dim i5 = x + 5
                For i As Integer = i0 To i5
                    ' Slots past the end get number 0, no photo and empty strings, so the four
                    ' lists always have six entries for the indexed Rows.Add.
                    If i > alunosTurma.Count - 1 Then
                        Numeros.Add(0)
                        fotos.Add(Nothing)
                        nome.Add("")
                        situacao.Add("")
                    Else
                        Dim aluno = alunosTurma(i)
                        ' The name is shortened only after sorting, so ordering used the full
                        ' name, and "Ana Maria Silva" prints as "Ana Silva".
                        Dim byname() As String = Split(Trim(aluno.Nome))
                        aluno.Nome = byname.First & " " & byname.Last
                        If ordemProcesso Then
                            Numeros.Add(aluno.Processo)
                        Else
                            Numeros.Add(aluno.Numero)
                        End If

                        If aluno.Foto Is Nothing Then
                            fotos.Add(Nothing)
                        Else
                            ' The photo bytes are kept only if a MemoryStream can be created over
                            ' them. If that throws, the slot gets no photo.
                            Try
                                Dim ms As IO.MemoryStream = New IO.MemoryStream(aluno.Foto)
                                fotos.Add(aluno.Foto)
                            Catch
                                fotos.Add(Nothing)
                            End Try
                        End If
                        nome.Add(aluno.Nome)
                        situacao.Add(aluno.Situacao)
                    End If
                Next
                DT.Rows.Add(Numeros(0),
                          Numeros(1),
                          Numeros(2),
                          Numeros(3),
                          Numeros(4),
                          Numeros(5),
                          fotos(0),
                          fotos(1), fotos(2), fotos(3),
                          fotos(4), fotos(5),
                          nome(0), nome(1), nome(2),
                          nome(3), nome(4),
                          nome(5),
                          situacao(0), situacao(1), situacao(2), situacao(3), situacao(4), situacao(5))
            Next
            DT.AcceptChanges()
            Return DT
        End Function

    End Class
End Namespace
