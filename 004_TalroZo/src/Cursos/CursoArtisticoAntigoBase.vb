Namespace Cursos
    Public Class CursoArtisticoAntigoBase
        Property ID As Integer
        Property Nome As String
        Property Nivel As NivelEnsinoAN
        Property Disciplinas As New List(Of Curso.Disciplina)
        Property AnoFinalCurso As Integer
        Property AreaFormacao As String
        Property TipoEnsino As TipoEnsinoArtistico
        Property DecretoLei As String

        ''' <summary>
        ''' Years are derived from Nivel, so Nivel must be set before any ConstroiDisciplina call,
        ''' since each call checks its cargas against these years.
        ''' </summary>
        Public Function ListaAnosCurso() As AnoEscolar()
            Return AnoEscolar.AnosNivel(Nivel)
        End Function

        ''' <summary>
        ''' Builds a new list on every call, but the courses in it are the shared Instance of each
        ''' course class.
        ''' </summary>
        Public Function ListaCursos() As List(Of CursoArtisticoAntigoBase)
            Return ListaCursosArtisticos()
        End Function


        ''' <summary>
        ''' Returns the first course whose ID matches, or Nothing when none does.
        ''' </summary>
        Function CursoByID(ByVal idCurso As Integer) As CursoArtisticoAntigoBase

            Dim curso As CursoArtisticoAntigoBase = ListaCursos().Find(Function(x) x.ID = idCurso)
            Return curso
        End Function

        ''' <summary>
        ''' An unknown id yields an empty list rather than Nothing, so callers can iterate without a
        ''' null check.
        ''' </summary>
        Public Function GetDisciplinasArtisticoByCodigoInterno(idCurso As Integer) As List(Of Curso.Disciplina)
            Dim curso = CursoByID(idCurso)
            If curso Is Nothing Then
                Return New List(Of Curso.Disciplina)()
            End If
            Return curso.DisciplinasArtistico
        End Function

        Public Property DisciplinasArtistico As New List(Of Curso.Disciplina)

        Public Function ListaCursosArtisticos() As List(Of CursoArtisticoAntigoBase)

            Dim l As New List(Of CursoArtisticoAntigoBase)

            l.Add(CursoBasicoDeMusica2Ciclo_225_2012.Instance)
            l.Add(CursoBasicoDeMusica2Ciclo_225_2012.Instance)
            l.Add(CursoBasicoDeMusica3Ciclo_225_2012.Instance)
            l.AddRange(ListaCursosArtisticosArticuladosSupletivos())
            Return l

        End Function
        Public Function ListaCursosArtisticosArticuladosSupletivos() As List(Of CursoArtisticoAntigoBase)
            Dim l As New List(Of CursoArtisticoAntigoBase)
            l.Add(CursoBasicoDeMusica2CicloArticuladoSupletivo_225_2012.Instance)
            l.Add(CursoBasicoDeMusica3CicloArticuladoSupletivo_225_2012.Instance)
            Return l
        End Function

        ''' <summary>
        ''' cargas holds one weekly load per school year, in the order AnosNivel returns the years.
        ''' For example, {3, 3, 2} on a three-year level gives 3, 3 and 2 hours. Any other length
        ''' throws.
        ''' </summary>
        Protected Function ConstroiDisciplina(ByVal idDisciplina As Integer, ByVal cargas() As Double, ByVal comp As Componente) As Curso.Disciplina
            If ListaAnosCurso.Count <> cargas.Count Then
                Throw New Exception("Numero de cargas inválidas, " & ListaAnosCurso.Count & " cargas esperadas. IDDisciplina " & idDisciplina)
            End If
            Dim rL As New List(Of Curso.Disciplina.RegrasLectivas)
            For i = 1 To ListaAnosCurso.Count
                rL.Add(New Curso.Disciplina.RegrasLectivas() With {.Ano = ListaAnosCurso()(i - 1), .Carga = cargas(i - 1), .Componentes = {comp}})
            Next
            ConstroiDisciplina = New Curso.Disciplina() With {.IDDisciplina = idDisciplina, .IDGrupo = Grupo.SemGrupo, .Distribuicao = rL}
        End Function
        Protected Function ConstroiDisciplina(ByVal idDisciplina As Integer, ByVal cargas() As Double, group As Grupo, ByVal comp As Componente) As Curso.Disciplina
            If ListaAnosCurso.Count <> cargas.Count Then
                Throw New Exception("Numero de cargas inválidas, " & ListaAnosCurso.Count & " cargas esperadas. IDDisciplina " & idDisciplina)
            End If
            Dim rL As New List(Of Curso.Disciplina.RegrasLectivas)
            For i = 1 To ListaAnosCurso.Count
                rL.Add(New Curso.Disciplina.RegrasLectivas() With {.Ano = ListaAnosCurso()(i - 1), .Carga = cargas(i - 1), .Componentes = {comp}})
            Next
            ConstroiDisciplina = New Curso.Disciplina() With {.IDDisciplina = idDisciplina, .IDGrupo = group, .Distribuicao = rL}
        End Function
        ''' <summary>
        ''' Numbers Ordem 1, 2, 3 and so on, following the order in which subjects were added to
        ''' Disciplinas.
        ''' </summary>
        Protected Sub SetOrdemOnDisciplinasByIndex()
            Dim idx As Integer = 1
            For Each d In Disciplinas
                d.Ordem = idx
                idx += 1
            Next
        End Sub
    End Class
End Namespace
