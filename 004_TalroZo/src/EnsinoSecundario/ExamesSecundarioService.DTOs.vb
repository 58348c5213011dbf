' Declares private property-bag classes nested in ExamesSecundarioService, visible only within
' that class's partial files, which hold row values as typed properties with no logic.
Imports InovarDal
Imports InovarDal.Utils
Imports InovarDal.Excecoes
Imports InovarDal.DALCORE
Imports InovarDal.DALEXTERNAL
Imports InovarDal.InovarDB
Imports InovarDal.InovarUtils
Imports InovarDal.DALGLOBAL
Imports i9.Services.Tasks
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports i9.Services
Imports System.Web.HttpContext
Imports i9.Services.Domain.EnsinoSecundario.Exames
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Auxilio.Utils.Auxilio
Imports MilaLia.Auxilio.Enumerados

Namespace EnsinoSecundario
Partial Public Class ExamesSecundarioService

#Region "DTOs"

#Region "DataSet rows extensions"

    ''' <summary>
    ''' Every property is auto-implemented, so an unassigned Integer reads 0 and an unassigned
    ''' String reads Nothing, indistinguishable from a stored zero or null.
    ''' </summary>
    Private Class ExameComLigacaoRow
        Public Property Pk_ExameSecundario As Integer
        Public Property CodExame As String
        Public Property CodDisciplina As String
        Public Property Fase As Integer
        Public Property ExamePontos As Integer
        Public Property Reapreciação As String
        Public Property Fk_DisciplinaENES As Integer
    End Class

    ''' <summary>
    ''' Holds integer keys only, with no reference to DisciplinaRow, so relating the two rests on
    ''' matching key values.
    ''' </summary>
    Private Class DisciplinaENERow
        Public Property Pk_DisciplinaEnes As Integer
        Public Property Codigo As String
        Public Property Fk_Disciplina As Integer
    End Class

    Private Class DisciplinaRow
        Public Property Pk_Disciplina As Integer
        Public Property NomeExtenso As String
    End Class

#End Region

#Region "Classes privadas de transferência de dados"
    Private Class TmpLinhaMatricula
        Public Property FK_Ano As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_Curso As Integer
        Public Property Fk_TipoDisciplina As Integer
        ''' <summary>
        ''' Nota3P is text rather than a number, so any numeric use needs a conversion that handles
        ''' Nothing or non-numeric content.
        ''' </summary>
        Public Property Nota3P As String
        Public Property ComplementoCurricular As Boolean
        Public Property FK_SituacaoMatricula As Integer
        Public Property codigo_interno As Integer
    End Class

#End Region

#End Region

End Class
End Namespace
