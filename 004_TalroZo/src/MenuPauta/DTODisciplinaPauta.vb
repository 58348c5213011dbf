' Identifies a disciplina by ID, IDGrupo, IDTipo, Nome and IDMatrizCurricular, all set by the
' constructor, and defines = and <> for it.
Imports System.Web

Namespace MenuPauta
    Public Class DTODisciplinaPauta

        Public Property ID As Integer
        Public Property IDGrupo As Integer
        Public Property IDTipo As Integer
        Public Property Nome As String

        Public Property IDMatrizCurricular As Integer

        Public Sub New(ID As Integer, IDGrupo As Integer, IDTipo As Integer, Nome As String, ByVal idMatrizCurricular As Integer)
            Me.ID = ID
            Me.IDGrupo = IDGrupo
            Me.IDTipo = IDTipo
            Me.Nome = Nome
            Me.IDMatrizCurricular = idMatrizCurricular
        End Sub

        ''' <summary>
        ''' Equals is not overridden here, so this compares references: two instances with identical
        ''' values are unequal, and a Nothing left operand throws NullReferenceException.
        ''' </summary>
        Public Shared Operator =(obj1 As DTODisciplinaPauta, obj2 As DTODisciplinaPauta) As Boolean
            Return obj1.Equals(obj2)

        End Operator

        Public Shared Operator <>(obj1 As DTODisciplinaPauta, obj2 As DTODisciplinaPauta) As Boolean
            Return Not obj1.Equals(obj2)

        End Operator

    End Class
End Namespace
