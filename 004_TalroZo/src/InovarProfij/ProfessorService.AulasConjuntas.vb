Imports InovarDal.DALENSINOBASICO

Namespace InovarProfij
    Partial Public Class ProfessorService

        ''' <summary>
        ''' Removes the class's subject offer from its joint-lesson group (GrupoAulasConjuntas row
        ''' pkGrupoAulasConjuntas) and separates its summaries: the teacher's summaries of that shift lose
        ''' the joint key (SumarioAulasConjuntas) they shared with the group's other classes, so each
        ''' stands alone. The other classes' summaries are left as they are.
        ''' </summary>
        Public Sub ApagaGrupoAulaConjuntaESeparaSumarios(pkGrupoAulasConjuntas As Integer)
            Dim grupo As New GrupoAulasConjunta(pkGrupoAulasConjuntas)
            If grupo.IsNew Then Return
            Dim oferta As New OfertaProfessor(grupo.Fk_OfertaProfessor)
            Dim sumarios = DB.Select().From(ProfessorSumario.Schema) _
                .Where(ProfessorSumario.Fk_OfertaTurnoColumn).IsEqualTo(oferta.Fk_OfertaTurno) _
                .And(ProfessorSumario.Fk_ProfessorColumn).IsEqualTo(oferta.Fk_Professor) _
                .And(ProfessorSumario.SumarioAulasConjuntasColumn).IsNotNull() _
                .ExecuteAsCollection(Of ProfessorSumarioCollection)()
            For Each s As ProfessorSumario In sumarios
                s.SumarioAulasConjuntas = Nothing
                s.Save()
            Next
            GrupoAulasConjunta.Delete(pkGrupoAulasConjuntas)
        End Sub

        ''' <summary>
        ''' ApagaGrupoAulaConjuntaESeparaSumarios for a module offer (GrupoAulasConjuntasModulos row and
        ''' the teacher's module summaries of that shift).
        ''' </summary>
        Public Sub ApagaGrupoAulaConjuntaESeparaSumariosModulos(pkGrupoAulasConjuntasModulos As Integer)
            Dim grupo As New GrupoAulasConjuntasModulo(pkGrupoAulasConjuntasModulos)
            If grupo.IsNew Then Return
            Dim oferta As New OfertaModuloProfessor(grupo.Fk_OfertaModuloProfessor)
            Dim sumarios = DB.Select().From(ProfessorSumarioModulo.Schema) _
                .Where(ProfessorSumarioModulo.Fk_OfertaTurnoModuloColumn).IsEqualTo(oferta.Fk_OfertaTurnoModulo) _
                .And(ProfessorSumarioModulo.Fk_ProfessorColumn).IsEqualTo(oferta.Fk_Professor) _
                .And(ProfessorSumarioModulo.SumarioAulasConjuntasColumn).IsNotNull() _
                .ExecuteAsCollection(Of ProfessorSumarioModuloCollection)()
            For Each s As ProfessorSumarioModulo In sumarios
                s.SumarioAulasConjuntas = Nothing
                s.Save()
            Next
            GrupoAulasConjuntasModulo.Delete(pkGrupoAulasConjuntasModulos)
        End Sub

    End Class
End Namespace
