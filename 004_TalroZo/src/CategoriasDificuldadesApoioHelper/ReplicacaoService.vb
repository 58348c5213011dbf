' Copies categories of difficulty, and the difficulties under them, from one discipline of a
' source course to chosen disciplines of a destination course for one school year. GetDisciplinas
' wraps the destination course's disciplines for selection. GetCategoriasAReplicar reads the
' source as flat category/difficulty pairs. SaveCategoriasEDificultadesEntreDisciplinas compares
' those pairs with what already exists in the destination and inserts only what is missing,
' matching names case-insensitively.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace CategoriasDificuldadesApoioHelper
    Public Class ReplicacaoService


        ''' <summary>
        ''' Classe para trazer as "categorias de dificuldades"
        ''' que estão no âmbito de apoio do GalmelioWeb
        ''' </summary>
        Public Class CategoriaEDificuldade
            Public Property Categoria As String
            Public Property Dificuldade As String
        End Class

        ''' <summary>
        ''' Supplies the wrapped discipline rows that GetDisciplinas returns and that the save
        ''' method reads idDisciplina from.
        ''' </summary>
        Public Class DisciplinaApoio
            Inherits TalroZo.EnsinoBasico.ReplicaDominiosEParametrosServices.rDisciplinaParametro

            ''' <summary>
            ''' Builds the wrapper by copying the five identifying fields of the given row, so each
            ''' wrapper starts from a copy of those fields.
            ''' </summary>
            Public Sub New(ByVal base As TalroZo.EnsinoBasico.ReplicaDominiosEParametrosServices.rDisciplinaParametro)
                idDisciplina = base.idDisciplina
                idGrupo = base.idGrupo
                idMatriz = base.idMatriz
                idTipo = base.idTipo
                disciplina = base.disciplina
            End Sub

        End Class

        ''' <summary>
        ''' Obtém as categorias/dificuldade que é preciso replicar para uma coluna
        ''' de uma determinada matriz curricular (bloco, ano, disciplina e curso)
        ''' </summary>
        Public Shared Function GetCategoriasAReplicar(ByVal fkDisciplina As Int32, ByVal fkCurso As Int32, ByVal AnoLectivo As Int32) As IEnumerable(Of CategoriaEDificuldade)
            Dim lista As New List(Of CategoriaEDificuldade)

            ' A zero key means nothing is selected, so an empty list is returned without querying.
            If fkCurso = 0 OrElse fkDisciplina = 0 Then
                Return lista
            End If

            ' Obter as categorias já existentes para este Curso e Disciplina

            Dim qResults As DataTable =
                    DB.Select(CategoriasDificuldade.DescricaoColumn.QualifiedName + " Categoria",
                              Dificuldade.DescricaoColumn.QualifiedName + " Dificuldade") _
                    .From(CategoriasDificuldade.Schema) _
                    .LeftOuterJoin(Dificuldade.Fk_CategoriaDificuldadeColumn, CategoriasDificuldade.Pk_CategoriaDificuldadeColumn) _
                    .Where(CategoriasDificuldade.Columns.Fk_Disciplina).IsEqualTo(fkDisciplina) _
                    .And(CategoriasDificuldade.Columns.Fk_Curso).IsEqualTo(fkCurso) _
                    .And(CategoriasDificuldade.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                    .ExecuteDataSet().Tables(0)

            ' The left outer join gives one row per difficulty, plus one row for a category with
            ' no difficulties. For example, category A with X and Y, and category B with none,
            ' yields (A,X), (A,Y), (B,empty).
            If qResults.Rows.Count = 0 Then Return lista

            For Each line As DataRow In qResults.Rows
                Dim item As New CategoriaEDificuldade()

                ' Try is given an empty string as the fallback, so callers test for blanks rather
                ' than Nothing.
                item.Categoria = line.Try("Categoria", "")
                item.Dificuldade = line.Try("Dificuldade", "")

                lista.Add(item)
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Returns an empty list for a zero course key, otherwise one wrapper per discipline of
        ''' that course.
        ''' </summary>
        Public Shared Function GetDisciplinas(ByVal pkCurso As Int32) As IEnumerable(Of DisciplinaApoio)
            Dim lista As New List(Of DisciplinaApoio)

            If pkCurso = 0 Then
                Return lista
            End If

            For Each disp In TalroZo.EnsinoBasico.ReplicaDominiosEParametrosServices.GetDisciplinas(pkCurso)
                lista.Add(New DisciplinaApoio(disp))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Returns False only when a key is zero or no disciplines are given. Otherwise it returns
        ''' True even if nothing had to be inserted. Each insert is saved right away under nomeUser,
        ''' with no enclosing transaction shown.
        ''' </summary>
        Public Shared Function SaveCategoriasEDificultadesEntreDisciplinas(ByVal fkDisciplinaOrigem As Int32,
                                                                           ByVal fkCursoOrigem As Int32,
                                                                           ByVal fkCursoDestino As Int32,
                                                                           ByVal AnoLectivo As Int32,
                                                                           ByVal nomeUser As String,
                                                                           ByVal lDisciplinasParaReplicar As IEnumerable(Of DisciplinaApoio)) As Boolean


            If fkDisciplinaOrigem = 0 OrElse fkCursoOrigem = 0 OrElse fkCursoDestino = 0 OrElse AnoLectivo = 0 OrElse
               Not lDisciplinasParaReplicar.Any() Then
                Return False
            End If

            ' Obter as categorias já existentes para este Curso e Disciplina a replicar
            Dim CategoriasAReplicar As IEnumerable(Of CategoriaEDificuldade) =
                    GetCategoriasAReplicar(fkDisciplinaOrigem, fkCursoOrigem, AnoLectivo)

            ' Obter as categorias e dificuldades já configuradas no destino
            Dim lstCategoriasDestino As CategoriasDificuldadeCollection =
                    CategoriasDificuldadesApoio.GetCategoriasExistentes(fkCursoDestino, AnoLectivo)
            ' Loads the destination difficulties only for the categories already found in the
            ' destination course and year. These feed the duplicate check further down.
            Dim lstDificuldadesDestino As DificuldadeCollection =
                    CategoriasDificuldadesApoio.GetDificuldadesExistentes(lstCategoriasDestino.Distinct(Of Int32)(
                        Function(x) x.Pk_CategoriaDificuldade))

            ' Obter as disciplinas na matriz curricular deste curso
            Dim dtDisciplinasDestino As DataTable =
                    DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Fk_Disciplina,
                              MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                    .From(MatrizCurricular.Schema) _
                    .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(fkCursoDestino) _
                    .ExecuteDataSet().Tables(0)

            ' Distinct stops a discipline listed twice from being processed twice, and zero ids
            ' are skipped.
            For Each idDisciplina As Int32 In lDisciplinasParaReplicar.Select(Function(x) x.idDisciplina).Distinct()
                If idDisciplina = 0 Then Continue For

                Dim foundDisciplinas() As DataRow = dtDisciplinasDestino.Select(MatrizCurricular.Columns.Fk_Disciplina & " = " & idDisciplina)

                ' A discipline that is not in the destination course's curriculum matrix gets
                ' nothing.
                If foundDisciplinas.Length = 0 Then Continue For

                ' Blank category names are dropped and duplicates merged. The destination lists
                ' are not refreshed after inserts, so the Distinct is what stops the same category
                ' from being inserted twice for one discipline.
                For Each categoria As String In CategoriasAReplicar.Where(Function(x) Not String.IsNullOrWhiteSpace(x.Categoria)) _
                                                                    .Distinct(Function(x) x.Categoria)
                    Dim foundCatDest As CategoriasDificuldade =
                        lstCategoriasDestino.FirstOrDefault(Function(x) x.Fk_Disciplina = idDisciplina AndAlso
                                                                        String.Equals(x.Descricao, categoria, StringComparison.InvariantCultureIgnoreCase))
                    ' Marks a category created in this pass. Its difficulties cannot exist yet, so
                    ' the per-difficulty lookup is skipped for it.
                    Dim hasChanges As Boolean = False

                    ' Não existe a categoria, insere
                    If IsNothing(foundCatDest) Then
                        ' The new category takes the destination course, the current discipline
                        ' and the year. The difficulties below are linked through its
                        ' Pk_CategoriaDificuldade, which is read after this Save.
                        foundCatDest = New CategoriasDificuldade
                        foundCatDest.AnoLectivo = AnoLectivo
                        foundCatDest.Fk_Curso = fkCursoDestino
                        foundCatDest.Fk_Disciplina = idDisciplina
                        foundCatDest.Descricao = categoria
                        foundCatDest.Save(nomeUser)

                        hasChanges = True
                    End If

                    ' Picks the source difficulties of this category by exact name, skipping
                    ' blanks such as the one from a category with no difficulties.
                    For Each dificuldade As String In CategoriasAReplicar.Where(Function(x) x.Categoria = categoria AndAlso Not String.IsNullOrWhiteSpace(x.Dificuldade)) _
                                                                        .Distinct(Function(x) x.Dificuldade)

                        ' For example, if destination discipline 7 already has category A with X,
                        ' then A/X is skipped, A/Y is inserted, and a missing B is created with no
                        ' difficulties.
                        If hasChanges OrElse Not lstDificuldadesDestino.Any(Function(x) x.Fk_CategoriaDificuldade = foundCatDest.Pk_CategoriaDificuldade AndAlso
                                                                                        String.Equals(x.Descricao, dificuldade, StringComparison.InvariantCultureIgnoreCase)) Then
                            Dim difInstance As New Dificuldade
                            difInstance.Fk_CategoriaDificuldade = foundCatDest.Pk_CategoriaDificuldade
                            difInstance.Descricao = dificuldade
                            difInstance.Save(nomeUser)
                        End If

                    Next
                Next
            Next

            Return True
        End Function

    End Class
End Namespace
