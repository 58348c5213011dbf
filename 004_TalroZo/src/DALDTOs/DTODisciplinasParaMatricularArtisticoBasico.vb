' Describes a subject that can be enrolled in, linked to its option group, course and grade
' through integer keys held in backing fields. The parameterless constructor sets all four keys to
' 0, which is also their default value. The other constructor assigns course, subject, option
' group and grade from its arguments and does not store idTipoDisciplina.
Namespace DALDTOs
Public Class DTODisciplinasParaMatricularArtisticoBasico
    Private _Pk_Disciplina As Integer
    ''' <summary>
    ''' Pk da Tabela Disciplina
    ''' </summary>
    Public Property PK_Disciplina As Integer
        Get
            Return _Pk_Disciplina
        End Get
        Set(value As Integer)
            _Pk_Disciplina = value
        End Set
    End Property


    Private _Fk_GrupoOpcaoDisciplinar As Integer
    ''' <summary>
    ''' Pk da tabela: GalmelioProfissionalModels.GrupoOpcaoDisciplinar
    ''' </summary>
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
        Get
            Return _Fk_GrupoOpcaoDisciplinar
        End Get
        Set(value As Integer)
            _Fk_GrupoOpcaoDisciplinar = value
        End Set
    End Property
    Private _Fk_Curso As Integer
    Public Property Fk_Curso As Integer
        Get
            Return _Fk_Curso
        End Get
        Set(value As Integer)
            _Fk_Curso = value
        End Set
    End Property
    Private _Grau As Integer
    Public Property Grau As Integer
        Get
            Return _Grau
        End Get
        Set(value As Integer)
            _Grau = value
        End Set
    End Property
    ''' <summary>
    ''' idTipoDisciplina is accepted but kept in no property.
    ''' </summary>
    Public Sub New(ByVal idDisciplina As Integer, ByVal idGrupoOpcaoDisciplinar As Integer, ByVal idTipoDisciplina As Integer, ByVal idCurso As Integer, ByVal idGrau As Integer)
        Fk_Curso = idCurso
        PK_Disciplina = idDisciplina
        Fk_GrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar
        Grau = idGrau
    End Sub

    Public Sub New()
        Fk_Curso = 0
        PK_Disciplina = 0
        Fk_GrupoOpcaoDisciplinar = 0
        Grau = 0
    End Sub


End Class
End Namespace
