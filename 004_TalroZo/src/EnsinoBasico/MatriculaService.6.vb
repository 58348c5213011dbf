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


        Partial Private Class AlterarAnosCrecheHelper
            ''' <summary>
            ''' Holds one nursery pupil's move between years; each Id stays 0 until set.
            ''' </summary>
            Public Property IdAnoAluno As Integer
            Public Property IdNivelAluno As Integer
            Public Property IdMatricula As Integer
            ''' <summary>
            ''' The target year, kept separate from the current IdAnoAluno.
            ''' </summary>
            Public Property IdNovoAnoAluno As Integer
        End Class

    End Class
End Namespace
