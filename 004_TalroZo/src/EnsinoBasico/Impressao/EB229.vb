' Gathers the data a class printout needs: the pupils of a class (turma), subject and module
' names, the training component of a subject and marks with their units. Every helper except
' GetNotaPretty first checks the application given to the constructor. On the Profissional path it
' reads through BriteRix.DAL and returns an empty result, or 0, when
' SubSistema.TemProfissional(False) is false. Any other application reads through the
' basic-education data layer. Results come back as dictionaries keyed by id or as lists of the
' nested AlunosTurma rows.
#Region " Imports "


Imports System.Collections.Generic
Imports System.Linq
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports InovarDal

#End Region

Namespace EnsinoBasico.Impressao
    Public Class EB229

#Region " Propriedades "

        ''' <summary>
        ''' Chooses the data layer for every query; it is assigned only in the constructor, so an
        ''' instance serves one application for its whole life.
        ''' </summary>
        Private _app As [Shared].AppItem

#End Region

#Region " Construtores "

        Public Sub New(app As [Shared].AppItem)
            _app = app
        End Sub

#End Region

        ''' <summary>
        ''' Maps the rows from either data layer into the common AlunosTurma shape, so callers never
        ''' see which layer supplied them, and returns them ordered by the shared sorting service.
        ''' </summary>
        Public Function GetAlunosTurma(
                    ByVal idTurma As Int32) As List(Of AlunosTurma)
            Dim alunos As IEnumerable(Of AlunosTurma)

            ' Passed on to the sort; any application other than Profissional is sent as
            ' Infantario.
            Dim app As [Shared].AppItem
            If _app = [Shared].AppItem.Profissional Then
                If Not SubSistema.TemProfissional(False) Then Return New List(Of AlunosTurma)

                Dim aux = (New BriteRix.DAL.TurmaService).DaListaAlunosTurma(idTurma)
                ' The professional layer exposes IDMatricula, NumOrdem and Processo where the
                ' basic layer uses FK_Matricula, NumeroOrdemTurma and NumeroProcesso.
                alunos = (From x In aux Select New AlunosTurma(x.FK_Aluno, x.IDMatricula, x.NomeAluno, x.NumOrdem, x.Processo))
                app = [Shared].AppItem.Profissional
            Else
                Dim aux = (New TurmaService).DaListaAlunosTurma(idTurma)
                alunos = (From x In aux Select New AlunosTurma(x.FK_Aluno, x.FK_Matricula, x.NomeAluno, x.NumeroOrdemTurma, x.NumeroProcesso))
                app = [Shared].AppItem.Infantario
            End If
            ' An empty source yields a new empty list, never Nothing.
            If alunos Is Nothing OrElse Not alunos.Any Then Return New List(Of AlunosTurma)

            ' The sorting service receives selectors for name, class order number and process
            ' number.
            API.Alunos.AlunosService.SetStudentsSorted(alunos, Function(x) x.NomeAluno, Function(x) x.NumeroOrdem, Function(x) x.NumeroProcesso, app, 1)

            Return alunos.ToList
        End Function

        ''' <summary>
        ''' Maps module id to Designacao for the professional application only; every other
        ''' application gets an empty dictionary without querying.
        ''' </summary>
        Private Function GetHashModulos(idsModulo As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim h As New Dictionary(Of Integer, String)

            If _app <> [Shared].AppItem.Profissional OrElse Not SubSistema.TemProfissional(False) Then Return h

            Dim d As DataTable =
                SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional,
                      "SELECT * " &
                      "FROM " & BriteRix.DAL.Tables.ModuloCurricular & " " &
                      "WHERE " & BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular & " IN(" & String.Join(Of Integer)(", ", idsModulo) & ")")
            For Each r As DataRow In d.Rows
                Dim idModulo As Integer = r.Try(BriteRix.DAL.ModuloCurricular.Columns.Pk_ModuloCurricular, 0)
                ' Rows with id 0 are skipped and the first row wins on repeats, so rows (5,"A"),
                ' (5,"B"), (0,"C") give {5: "A"}.
                If idModulo = 0 OrElse h.ContainsKey(idModulo) Then Continue For

                h(idModulo) = r.Try(BriteRix.DAL.ModuloCurricular.Columns.Designacao, "")
            Next
            Return h
        End Function

        ''' <summary>
        ''' Both branches fetch the subjects whose key is in the distinct id list and map
        ''' Pk_Disciplina to NomeExtenso. Distinct keeps repeated ids out of the IN clause.
        ''' </summary>
        Private Function GetHashDisciplinas(idsDisciplina As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim h As New Dictionary(Of Integer, String)

            If _app = [Shared].AppItem.Profissional Then
                If Not SubSistema.TemProfissional(False) Then Return h

                Dim d As BriteRix.DAL.DisciplinaCollection =
                        BriteRix.DAL.DB.Select() _
                            .From(BriteRix.DAL.Disciplina.Schema) _
                            .Where(BriteRix.DAL.Disciplina.Columns.Pk_Disciplina) _
                            .In(idsDisciplina.Distinct) _
                            .ExecuteAsCollection(Of BriteRix.DAL.DisciplinaCollection)()
                h = d.ToDictionary(Function(x) x.Pk_Disciplina, Function(x) x.NomeExtenso)
            Else
                Dim d As GalmelioDal.DALENSINOBASICO.DisciplinaCollection =
                           GalmelioDal.DALENSINOBASICO.DB.Select() _
                               .From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema) _
                               .Where(GalmelioDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina) _
                               .In(idsDisciplina.Distinct) _
                               .ExecuteAsCollection(Of GalmelioDal.DALENSINOBASICO.DisciplinaCollection)()
                h = d.ToDictionary(Function(x) x.Pk_Disciplina, Function(x) x.NomeExtenso)
            End If
            Return h
        End Function

        ''' <summary>
        ''' Appends a unit word chosen by assessment type, for example "50" with Percentagem gives
        ''' "50%" and "12" with Pontos gives "12 pontos". Other types, and Nothing or empty marks,
        ''' are returned unchanged.
        ''' </summary>
        Private Function GetNotaPretty(nota As String,
                                       idTipoAvaliacao As Integer) As String
            If String.IsNullOrEmpty(nota) Then Return nota

            Select Case idTipoAvaliacao
                Case TipoAvaliacaoInstrumentos.Percentagem.ID
                    nota &= "%"

                Case TipoAvaliacaoInstrumentos.Pontos.ID
                    ' Singular only when the text is exactly "1", so "1.0" still reads "1.0
                    ' pontos".
                    nota &= If(nota = "1", " ponto", " pontos")

                Case TipoAvaliacaoInstrumentos.Classificacao.ID
                    nota &= If(nota = "1", " valor", " valores")

            End Select

            Return nota
        End Function

        ''' <summary>
        ''' Resolves the curricular offer from class and subject, then the training component from
        ''' that offer; returns 0 outside the professional application.
        ''' </summary>
        Private Function GetIdComponenteFormacao(
                idTurma As Integer,
                idDisciplina As Integer) As Integer
            If _app <> [Shared].AppItem.Profissional OrElse Not SubSistema.TemProfissional(False) Then Return 0

            Dim oCursoService As New BriteRix.DAL.CursoService
            Dim idOferta As Integer = oCursoService.DaIDOfertaCurricularPelaTurmaDisciplina(idTurma, idDisciplina)

            Return oCursoService.DaIDComponenteFormacaoPelaOfertaCurricular(idOferta)
        End Function

#Region " Classes / Estruturas "

        ''' <summary>
        ''' One pupil of a class, filled the same way whichever data layer supplied it.
        ''' </summary>
        Public Class AlunosTurma
            Public Property IdAluno As Integer
            Public Property IdMatricula As Integer
            Public Property NomeAluno As String
            Public Property NumeroOrdem As Integer
            Public Property NumeroProcesso As Integer
            Public Sub New(idAluno As Integer, idMatricula As Integer, nomeAluno As String, numeroOrdem As Integer, numeroProcesso As Integer)
                Me.IdAluno = idAluno
                Me.IdMatricula = idMatricula
                Me.NomeAluno = nomeAluno
                Me.NumeroOrdem = numeroOrdem
                Me.NumeroProcesso = numeroProcesso
            End Sub
        End Class

        ''' <summary>
        ''' Pairs a subject's display name with its type, option-group and module ids, all set
        ''' through the constructor.
        ''' </summary>
        Public Class DisciplinasTurma
            Public Property Disciplina As String
            Public Property IdDisciplina As Integer
            Public Property IdTipoDisciplina As Integer
            Public Property IdGrupoOpcaoDisciplinar As Integer
            Public Property IdModulo As Integer

            Public Sub New(
                disciplina As String, idDisciplina As Integer,
                idTipoDisciplina As Integer,
                idGrupoOpcaoDisciplinar As Integer,
                idModulo As Integer)
                Me.Disciplina = disciplina
                Me.IdDisciplina = idDisciplina
                Me.IdTipoDisciplina = idTipoDisciplina
                Me.IdGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
                Me.IdModulo = idModulo
            End Sub
        End Class

#End Region

    End Class
End Namespace
