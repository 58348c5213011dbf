' Defines two data holders. Each DTOAlunoProfessorTeste instance keeps identifiers, three text
' fields from Nota1P to Nota3P, and a list of DTONotaAlunoProfessorTeste entries, and each entry
' ties a pair of keys to a Date and a text Nota. The outer object stores the list reference it is
' given, so changes made through either reference are visible through both.
Namespace DALDTOs

    Public Class DTOAlunoProfessorTeste
        ''' <summary>
        ''' Parameter order differs from the assignments below: pkTurma comes before pkDisciplina in
        ''' the list, and the turno argument fills NumeroTurno.
        ''' </summary>
        Public Sub New(
                ByVal numeroOrdem As Integer, ByVal numero As Integer, ByVal nome As String, ByVal fkSituacao As Integer, ByVal situacao As String,
                ByVal nota1P As String, ByVal nota2P As String, ByVal nota3P As String, ByVal notas As List(Of DTONotaAlunoProfessorTeste),
                ByVal pkTurma As Integer, ByVal pkDisciplina As Integer, ByVal pkGrupoOpcaoDisciplinar As Integer, ByVal turno As Integer)
            Me.NumeroOrdem = numeroOrdem
            Me.Numero = numero
            Me.Nome = nome
            Me.FK_Situacao = fkSituacao
            Me.Situacao = situacao
            Me.Nota1P = nota1P
            Me.Nota2P = nota2P
            Me.Nota3P = nota3P
            Me.Notas = notas
            Me.PK_Disciplina = pkDisciplina
            Me.PK_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar
            Me.PK_Turma = pkTurma
            Me.NumeroTurno = turno
        End Sub

        Public Property PK_Disciplina As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property PK_Turma As Integer
        Public Property NumeroTurno As Integer
        Public Property NumeroOrdem As Integer
        Public Property Numero As Integer
        Public Property Nome As String
        Public Property FK_Situacao As Integer
        Public Property Situacao As String
        Public Property Nota1P As String
        Public Property Nota2P As String
        Public Property Nota3P As String
        Public Property Notas As List(Of DTONotaAlunoProfessorTeste)

    End Class

    ''' <summary>
    ''' Nota is kept as a String, so an entry is stored exactly as given, with no numeric
    ''' conversion.
    ''' </summary>
    Public Class DTONotaAlunoProfessorTeste

        Public Sub New(ByVal pkProfessorTesteNota As Integer, ByVal pkProfessorTeste As Integer, ByVal data As Date, ByVal nota As String)
            Me.PK_ProfessorTesteNota = pkProfessorTesteNota
            Me.PK_ProfessorTeste = pkProfessorTeste
            Me.Data = data
            Me.Nota = nota
        End Sub

        Public Property PK_ProfessorTesteNota As Integer
        Public Property PK_ProfessorTeste As Integer
        Public Property Data As Date
        Public Property Nota As String

    End Class

End Namespace
