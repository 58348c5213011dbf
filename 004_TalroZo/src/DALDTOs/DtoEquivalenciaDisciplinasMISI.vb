' Carries one subject's MISI export mapping for a class: class, level and subject ids, codes, the
' curricular matrix, the option group, an export flag and a module code. The empty constructor
' leaves every property at its type default for callers to assign.
Imports System
Imports TalroZo.DALDTOs

Namespace DALDTOs
Public Class DTOEquivalenciaDisciplinasMISI

#Region "Propriedades"

    Public Property PK_DisciplinaTurmaMISI As Integer
    Public Property FK_Turma As Integer
    Public Property FK_Nivel As Integer
    Public Property PK_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Cod_Misi As Integer
    Public Property ParametroDisciplina As String
    Public Property FK_MatrizCurricular As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property ExportarDisciplina_MISI As Boolean
    Public Property Igefe As String
    Public Property AppItem As MilaLia.Core.Shared.AppItem
    Public Property CodigoModulo As String
#End Region

#Region "Construtor"

    Sub New()


    End Sub

#End Region

End Class
End Namespace
