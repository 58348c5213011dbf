' Gathers the shared Instance of each artistic music course into a catalogue and looks courses up
' in it by ID to return their artistic disciplines. The catalogue is rebuilt on every call, so a
' course can be found only once its Instance is added here or in the articulated/supletive list.
Namespace Cursos
    Public Class CursoArtisticoAntigoBase
        Inherits Curso
        Public Shadows Function ListaCursos() As List(Of CursoArtisticoAntigoBase)
            Return ListaCursosArtisticos()
        End Function


        Shadows Function CursoByID(ByVal idCurso As Integer) As CursoArtisticoAntigoBase

            ' Find returns the first course whose ID matches, or Nothing, so IDs within the
            ' catalogue must be distinct or later courses become unreachable.
            Dim curso As CursoArtisticoAntigoBase = ListaCursos().Find(Function(x) x.ID = idCurso)
            Return curso
        End Function

        Public Function GetDisciplinasArtisticoByCodigoInterno(idCurso As Integer) As List(Of Curso.Disciplina)
            Dim curso = CursoByID(idCurso)
            ' An unknown ID yields an empty list rather than Nothing, so callers can iterate the
            ' result without a null check.
            If curso Is Nothing Then
                Return New List(Of Curso.Disciplina)()
            End If
            Return curso.DisciplinasArtistico
        End Function

        Public Shadows Function ListaCursosArtisticos() As List(Of CursoArtisticoAntigoBase)

            Dim l As New List(Of CursoArtisticoAntigoBase)

            l.Add(CursoBasicoDeMusica2Ciclo_225_2012.Instance)
            l.Add(CursoBasicoDeMusica2Ciclo_225_2012.Instance)
            l.Add(CursoBasicoDeMusica3Ciclo_225_2012.Instance)
            l.AddRange(ListaCursosArtisticosArticuladosSupletivos())
            Return l

        End Function
        Public Shadows Function ListaCursosArtisticosArticuladosSupletivos() As List(Of CursoArtisticoAntigoBase)
            Dim l As New List(Of CursoArtisticoAntigoBase)
            l.Add(CursoBasicoDeMusica2CicloArticuladoSupletivo_225_2012.Instance)
            l.Add(CursoBasicoDeMusica3CicloArticuladoSupletivo_225_2012.Instance)
            Return l
        End Function

    End Class
End Namespace
