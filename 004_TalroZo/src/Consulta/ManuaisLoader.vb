' Builds, for one class, the school textbooks grouped by subject as Manuais objects holding
' ManualDisc rows. LoadFromAll resolves the class's course and collects its active curriculum
' subject names. It then loads the manuals for the class's school year and school, and keeps those
' for the class's year and course whose subject starts with an active subject name. ToFlat turns
' one group into rows that repeat the subject on each book.
Option Strict Off
Imports System.Data.Common
Imports MilaLia.Core
Imports MilaLia.Core.Web.UI
Imports System.Data

Imports InovarDal
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Collections.Generic
Imports System.Linq





Namespace Consulta
Public Class ManuaisLoader
    Public Class Manuais
        Public Class ManualDisc

            Public Property Autores As String
            Public Property Editora As String
            Public Property ISBN As String
            Public Property Preco As Decimal
            Public Property Titulo As String
        End Class
        Public Class ManuaisFlat
            Public Property Disciplina As String
            Public Property Autores As String
            Public Property Editora As String
            Public Property ISBN As String
            Public Property Preco As Decimal
            Public Property Titulo As String
        End Class
        Public Property Disciplina As String
        Public ManuaisDisc As New List(Of ManualDisc)

        ''' <summary>
        ''' Gives one row per ManualDisc, in list order, each copying the group's Disciplina; an
        ''' empty ManuaisDisc gives an empty list.
        ''' </summary>
        Public Function ToFlat() As List(Of ManuaisFlat)
            Dim i As New List(Of ManuaisFlat)
            For Each ma As ManualDisc In ManuaisDisc
                i.Add(New ManuaisFlat With {
                                            .Autores = ma.Autores,
                .Disciplina = Me.Disciplina,
                .Editora = ma.Editora,
                .ISBN = ma.ISBN,
                .Preco = ma.Preco,
                .Titulo = ma.Titulo
                      }
                     )
            Next
            Return i
        End Function
    End Class

    Public Function LoadFromAll(idTurma As Integer) As List(Of Manuais)
        Dim ret As New List(Of Manuais)
        Dim t = New GalmelioDal.DALENSINOBASICO.Turma(idTurma)

        ' The course comes from this class's curricular offer joined to its matrix; ExecuteScalar
        ' takes Fk_Curso from the first matching row.
        Dim idcurso = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso) _
            .From(DALENSINOBASICO.OfertaCurricular.Schema) _
            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .ExecuteScalar(Of Integer)

        Dim cur = New TalroZo.EnsinoBasico.CurriculosService().DaListaDisciplinasDoCurriculo(idcurso, False)
        Dim notas = (From x In cur Where x.Activo Select x.NomeDisciplina).ToList()

        Dim manuais = New ManuaisEscolaresService().DaManuaisDisciplinasDoCursoAnoPorAnoLectivo(t.AnoLectivo, t.Fk_Escola)
        ' The loaded list spans the school's years and courses, so it is narrowed to this class's
        ' year and course.
        Dim tmpManuais = (From x In manuais Where x.IDAno = t.Fk_Ano AndAlso x.IDCurso = idcurso).ToList()

            ' Prefix match: the active name "Matemática" keeps both "Matemática" and "Matemática
            ' A", and an entry matching several names is still kept once.
            tmpManuais = tmpManuais.FindAll(Function(x) notas.Any(Function(z) x.NomeDisciplina.StartsWith(z)))


        For Each i As ManuaisEscolares In tmpManuais
            Dim num = New Manuais With
{
.Disciplina = i.NomeDisciplina
}

            For Each man As ManuaisEscolares.Manual In i.Manuais
                num.ManuaisDisc.Add(New Consulta.ManuaisLoader.Manuais.ManualDisc With {
                                    .Autores = man.Autores,
                                    .Editora = man.Editora,
                                    .ISBN = man.ISBN,
                                    .Preco = man.Preco,
                                    .Titulo = man.Titulo
                                    })


            Next
            ' One group is added per kept entry, even one with no manuals.
            ret.Add(num)

        Next
        Return ret
    End Function

End Class
End Namespace
