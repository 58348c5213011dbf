' Pairs a subject and its type with a list of school years; the list instance passed in is kept,
' not copied.
Imports System.Collections.Generic

Namespace DALDTOs
Public Class DTOAnosDisciplinaNaoTem

#Region "Variaveis"
    Public Property Pk_Disciplina As Integer
    Public Property Pk_TipoDisciplina As Integer
    Public Property ListaAnos As List(Of Integer)
#End Region

    Public Sub New(idDisciplina As Integer, idTipo As Integer, lAnos As List(Of Integer))
        Pk_Disciplina = idDisciplina
        Pk_TipoDisciplina = idTipo
        ListaAnos = lAnos
    End Sub

End Class

End Namespace
