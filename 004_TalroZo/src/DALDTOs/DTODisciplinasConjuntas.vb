' Describes a subject as taught to one class, with flags and keys for joint lessons, the
' curricular option group and the matrix. Beyond the fields the constructor fills, it carries a
' display text written through AtribuiTexto and read through DaTexto. It also holds a list of
' class and offer-shift id pairs that grows one Add call at a time.
Namespace DALDTOs
    Public Class DTODisciplinasConjuntas
        Public Property PK_Disciplina As Integer
        Public Property Disciplina As String
        Public Property Grupo As Integer
        Public Property Turno As Integer
        Public Property ID_Turma As Integer
        Public Property Turma As String
        Public Property AulaConjunta As Boolean
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property FK_OfertaCurricular As Integer
        Public Property Fk_MatrizCurricular As Integer
        Public Property DisciplinaNomeReduzido As String

        ''' <summary>
        ''' FK_OfertaCurricular is not a parameter and stays 0 after construction. Every other
        ''' public property except the display text and the pair list is assigned here.
        ''' </summary>
        Public Sub New(ByVal PKDisciplina As Integer, _
                       ByVal Disciplina As String, _
                       ByVal Grupo As Integer, _
                       ByVal Turno As Integer, _
                       ByVal IDTurma As Integer, _
                       ByVal Turma As String, _
                       ByVal AulaConjunta As Boolean, _
                       ByVal fkGrupoOpcaoDisciplinar As Integer, _
                       ByVal fkMatrizCurricular As Integer, _
                       ByVal disciplinaNomeReduzido As String)
            Me.Fk_MatrizCurricular = fkMatrizCurricular
            Me.PK_Disciplina = PKDisciplina
            Me.Disciplina = Disciplina
            Me.Grupo = Grupo
            Me.Turno = Turno
            Me.ID_Turma = IDTurma
            Me.Turma = Turma
            Me.AulaConjunta = AulaConjunta
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.DisciplinaNomeReduzido = disciplinaNomeReduzido
        End Sub

        ''' <summary>
        ''' Private backing for DaTexto. It is Nothing until AtribuiTexto runs, and AtribuiTexto is
        ''' the only way to change it from outside the class.
        ''' </summary>
        Private Property TextoAparecer As String
        Public ReadOnly Property DaTexto() As String
            Get
                Return TextoAparecer
            End Get
        End Property

        Public Sub AtribuiTexto(Texto As String)
            TextoAparecer = Texto
        End Sub

        Public Property IDsTurmasEIDsOfertaTurno As List(Of Tuple(Of Integer, Integer))
        ''' <summary>
        ''' Creates the list on first use, so it stays Nothing on any instance where Add was never
        ''' called. Pairs keep insertion order, and duplicates are not filtered out. Example: Add(5,
        ''' 9) on a new instance leaves a one-item list holding (5, 9).
        ''' </summary>
        Public Sub Add(IDTurma As Integer, IDOfertaTurno As Integer)
            If IDsTurmasEIDsOfertaTurno Is Nothing Then
                IDsTurmasEIDsOfertaTurno = New List(Of Tuple(Of Integer, Integer))
            End If
            IDsTurmasEIDsOfertaTurno.Add(Tuple.Create(IDTurma, IDOfertaTurno))
        End Sub

    End Class
End Namespace
