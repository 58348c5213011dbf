Imports MilaLia.Core.Shared

Namespace EnsinoBasico.MigracaoTurma
    ''' <summary>
    ''' What moving a class's students to the new school year carries over beside the enrolment: the
    ''' guardian's consents, the artistic subjects' grade (grau) and the regular-school year.
    ''' </summary>
    Public Class Service

        ' No record holds the guardians' consents (the RGPD consents the enrolment portal sends): they sit
        ' beside the guardians in the identity database, in a table named after the model, created when
        ' missing.
        Private Const CriaTabelaConsentimentos As String =
            "IF OBJECT_ID(N'dbo.ConsentimentoEncarregadoEducacao', N'U') IS NULL " &
            "CREATE TABLE dbo.ConsentimentoEncarregadoEducacao (Id INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
            "Fk_EncarregadoEducacao INT NOT NULL, Consentimento NVARCHAR(255) NOT NULL, ModifiedBy NVARCHAR(255) NULL, ModifiedOn DATETIME NULL)"

        ''' <summary>
        ''' Gives the guardian copied for a new enrolment the consents of the guardian it was copied
        ''' from (those it does not hold yet).
        ''' </summary>
        Public Shared Sub MigrarConsentimentosEE(idEncEduOrigem As Integer, idEncEduDestino As Integer, user As String)
            If idEncEduOrigem <= 0 OrElse idEncEduDestino <= 0 OrElse idEncEduOrigem = idEncEduDestino Then Exit Sub
            MilaLia.Core.SQL.X(BdItem.GalmelioIdentity, CriaTabelaConsentimentos, MilaLia.Core.SQL.EmptyParam)
            MilaLia.Core.SQL.X(BdItem.GalmelioIdentity,
                               "INSERT INTO dbo.ConsentimentoEncarregadoEducacao (Fk_EncarregadoEducacao, Consentimento, ModifiedBy, ModifiedOn) " &
                               "SELECT @destino, o.Consentimento, @user, GETDATE() FROM dbo.ConsentimentoEncarregadoEducacao o " &
                               "WHERE o.Fk_EncarregadoEducacao = @origem AND NOT EXISTS (SELECT 1 FROM dbo.ConsentimentoEncarregadoEducacao d " &
                               "WHERE d.Fk_EncarregadoEducacao = @destino AND d.Consentimento = o.Consentimento)",
                               MilaLia.Core.SQL.Parameter("origem", idEncEduOrigem), MilaLia.Core.SQL.Parameter("destino", idEncEduDestino),
                               MilaLia.Core.SQL.Parameter("user", If(user, "")))
        End Sub

        ''' <summary>
        ''' Whether the artistic course (by its internal code) grades its subjects by grau apart from the
        ''' class's year: the supplementary (supletivo) courses, which CursoArtisticoHelper lists.
        ''' </summary>
        Public Shared Function CursoArtisticoComGrau(codigoInternoCurso As Integer) As Boolean
            Return CursoArtisticoHelper.IsCursoArtisticoSupletivo(codigoInternoCurso)
        End Function

        ''' <summary>
        ''' The grau a subject takes in the new class: nothing (0) but for the class's own year
        ''' (anoDestino); there, the grau it had plus one, or, with none, the year's own grau
        ''' (ArtisticoServiceNew.GetGrauPeloIdAno), never above the year's.
        ''' </summary>
        Public Shared Function DaGrauMigrado(grauOrigem As Integer, anoDestino As Boolean, idAno As Integer) As Integer
            If Not anoDestino Then Return 0
            Dim grauDoAno = EnsinoArtistico.ArtisticoServiceNew.GetGrauPeloIdAno(idAno)
            If grauOrigem <= 0 Then Return grauDoAno
            If grauDoAno <= 0 Then Return grauOrigem + 1
            Return Math.Min(grauOrigem + 1, grauDoAno)
        End Function

        ''' <summary>
        ''' The regular-school year of an artistic student in the new class: with avanca, the year it
        ''' had moved on as many years as the class moved (at least one, a new school year); without,
        ''' the year it had. No year (0 or less) stays none.
        ''' </summary>
        Public Shared Function DaAnoRegularMigrado(fkAnoRegular As Integer, fkAnoTurmaOrigem As Integer, fkAnoTurmaDestino As Integer, avanca As Boolean) As Integer
            If fkAnoRegular <= 0 OrElse Not avanca Then Return fkAnoRegular
            Return fkAnoRegular + Math.Max(1, fkAnoTurmaDestino - fkAnoTurmaOrigem)
        End Function

    End Class
End Namespace
