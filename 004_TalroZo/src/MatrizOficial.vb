' Holds one combination of course, subject, group, type, names and component, filled through the
' constructor, and compares two instances field by field.
Imports InovarDal.DALIDENT

Public Class MatrizOficial

    Public Property CodCurso As Integer
    Public Property IDDisciplina As Integer
    Public Property IDGrupo As Integer
    Public Property IDTipo As Integer
    Public Property NomeDisciplina As String
    Public Property NomeCurso As String
    Public Property Componente As String

    ''' <summary>
    ''' True only when all seven properties match; And evaluates every comparison, and VB's string =
    ''' treats Nothing and an empty string as equal.
    ''' </summary>
    Public Function IsEqualTo(c As MatrizOficial) As Boolean
        Return CodCurso = c.CodCurso And IDDisciplina = c.IDDisciplina And IDGrupo = c.IDGrupo And
                IDTipo = c.IDTipo And NomeDisciplina = c.NomeDisciplina And NomeCurso = c.NomeCurso And
                Componente = c.Componente
    End Function

    Sub New(CodCurso As Integer, IDDisciplina As Integer, IDGrupo As Integer, IDTipo As Integer,
            NomeDisciplina As String, NomeCurso As String, Componente As String)
        Me.CodCurso = CodCurso
        Me.IDDisciplina = IDDisciplina
        Me.IDGrupo = IDGrupo
        Me.IDTipo = IDTipo
        Me.NomeDisciplina = NomeDisciplina
        Me.NomeCurso = NomeCurso
        Me.Componente = Componente
    End Sub


End Class
