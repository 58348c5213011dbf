' Holds one record's fields behind explicit properties, each reading and writing its own private
' m_ field without checks or conversion. The nine-argument constructor fills every field through
' those properties, so a record is complete as soon as it is created. Later changes go through the
' same setters, so any validation added to a setter also covers construction.
Namespace DALDTOs
  Public Class DTOSumariosAulasApoio
    Private m_PK_SumarioAulasApoio As Integer
    Private m_FK_Disciplina As Integer
    Private m_Nome_Disciplina As String
    Private m_FK_TempoLectivo As Integer
    ''' <summary>
    ''' The date is kept twice, as text here and as a Date in m_Data_Sumario. Nothing in the class
    ''' derives one from the other, so the caller must pass matching values or the two will
    ''' disagree.
    ''' </summary>
    Private m_Data_SumarioTexto As String
    Private m_Data_Sumario As Date
    Private m_Descricao_Sumario As String
    Private m_Numero_Sumario As Integer
    Private m_Grupo_Turmas As String

    Public Property PK_SumarioAulasApoio() As Integer
        Get
            Return m_PK_SumarioAulasApoio
        End Get
        Set(value As Integer)
            m_PK_SumarioAulasApoio = value
        End Set
    End Property

    Public Property FK_Disciplina() As Integer
        Get
            Return m_FK_Disciplina
        End Get
        Set(value As Integer)
            m_FK_Disciplina = value
        End Set
    End Property

    Public Property Nome_Disciplina() As String
        Get
            Return m_Nome_Disciplina
        End Get
        Set(value As String)
            m_Nome_Disciplina = value
        End Set
    End Property

    Public Property FK_TempoLectivo() As Integer
        Get
            Return m_FK_TempoLectivo
        End Get
        Set(value As Integer)
            m_FK_TempoLectivo = value
        End Set
    End Property


    Public Property Data_SumarioTexto() As String
        Get
            Return m_Data_SumarioTexto
        End Get
        Set(value As String)
            m_Data_SumarioTexto = value
        End Set
    End Property
    Public Property Data_Sumario() As Date
        Get
            Return m_Data_Sumario
        End Get
        Set(value As Date)
            m_Data_Sumario = value
        End Set
    End Property

    Public Property Descricao_Sumario() As String
        Get
            Return m_Descricao_Sumario
        End Get
        Set(value As String)
            m_Descricao_Sumario = value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given; no range or uniqueness is checked here, so 0 or a negative number passes
    ''' straight through.
    ''' </summary>
    Public Property Numero_Sumario() As Integer
        Get
            Return m_Numero_Sumario
        End Get
        Set(value As Integer)
            m_Numero_Sumario = value
        End Set
    End Property

    Public Property Grupo_Turmas() As String
        Get
            Return m_Grupo_Turmas
        End Get
        Set(value As String)
            m_Grupo_Turmas = value
        End Set
    End Property

    ''' <summary>
    ''' The parameter names differ from the property names by their underscores, so none of them
    ''' hides a property and each assignment runs the property's setter. Argument order matters:
    ''' five of the nine parameters are Integer, so passing FKTempoLectivo and NumeroSumario in each
    ''' other's places still compiles and silently stores them swapped.
    ''' </summary>
    Public Sub New(ByVal PKSumarioAulasApoio As Integer, ByVal FKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal FKTempoLectivo As Integer, ByVal DataSumarioTexto As String, ByVal DataSumario As Date, ByVal DescricaoSumario As String, ByVal NumeroSumario As Integer, ByVal GrupoTurmas As String)
            PK_SumarioAulasApoio = PKSumarioAulasApoio
            FK_Disciplina = FKDisciplina
            Nome_Disciplina = NomeDisciplina
            FK_TempoLectivo = FKTempoLectivo
            Data_SumarioTexto = DataSumarioTexto
            Data_Sumario = DataSumario
            Descricao_Sumario = DescricaoSumario
            Numero_Sumario = NumeroSumario
            Grupo_Turmas = GrupoTurmas
        End Sub
  End Class
End Namespace
