' Extends MatriculaService with a check that reads an enrolment's Fk_Nivel, uses it as the key for
' a NomeAnoEscolar lookup, and compares that record's Fk_NivelEnsino with NivelEnsino.Uneca, plus
' a private holder for enrolment and year keys.
Option Strict On
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.EnsinoBasico.Turma
Imports TalroZo.Cursos
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports System.Linq.Expressions
Imports SubSonic.Extensions
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class MatriculaService

        ''' <summary>True when the school year of the enrolment belongs to the Uneca level.</summary>
        Public Function Check_IfUneca(pkMatricula As Integer) As Boolean
            Dim mat As New DALENSINOBASICO.Matricula(pkMatricula)
            ' CInt turns the enum member into its Integer value so it can be compared with the
            ' Integer key.
            Return New DALIDENT.NomeAnoEscolar(mat.Fk_Nivel).Fk_NivelEnsino = CInt(NivelEnsino.Uneca)
        End Function

        Partial Private Class AlterarAnosCrecheHelper
            ''' <summary>
            ''' Plain data holder for four integer keys, with no logic of its own.
            ''' </summary>
            Public Property IdAnoAluno As Integer
            Public Property IdNivelAluno As Integer
            Public Property IdMatricula As Integer
            Public Property IdNovoAnoAluno As Integer
        End Class

    End Class
End Namespace
