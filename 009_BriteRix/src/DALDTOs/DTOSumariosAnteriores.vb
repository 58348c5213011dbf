' Holds the fields of one earlier summary record, mostly behind explicit properties over private
' m_ fields, plus two auto-properties. The ten-argument constructor sets every stored value except
' Observacoes. The six-argument constructor sets only the key, professor, header text, summary,
' joint-lessons text and Observacoes. Values the shorter constructor skips keep their type
' defaults, so a reader cannot tell an unset number from a stored 0.
Namespace DALDTOs
    ''' <summary>
    ''' Classe de Dados para armazenar os Sumários
    ''' </summary>
  Public Class DTOSumariosAnteriores
    ''' <summary>
    ''' Holds whatever text the constructors receive as DataSumarioEGravacao. It is not derived from
    ''' m_Data_Sumario, so the two can disagree.
    ''' </summary>
    Private m_Datas As String
    Private m_Sumario As String
    Private m_FK_Professor As Integer
    Private m_Data_Sumario As Date
    Private m_FK_TempoLectivo As Integer
    Private m_FK_ProfessorSubstituto As Integer
    Private m_FK_DisciplinaSubstituida As Integer
    Private m_Sumario_AulasConjuntos As String
    Private m_Numero_Sumario As Integer

        ''' <summary>
        ''' An auto-property with a compiler-generated field instead of an m_ field; both
        ''' constructors set it through the property.
        ''' </summary>
        Public Property Pk_ProfessorSumario As Integer
    Public Property Datas() As String
        Get
            Return m_Datas
        End Get
        Set(value As String)
            m_Datas = value
        End Set
    End Property
    Public Property Sumario() As String
        Get
            Return m_Sumario
        End Get
        Set(value As String)
            m_Sumario = value
        End Set
    End Property
    Public Property FK_Professor() As Integer
        Get
            Return m_FK_Professor
        End Get
        Set(value As Integer)
            m_FK_Professor = value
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
    Public Property FK_TempoLectivo() As Integer
        Get
            Return m_FK_TempoLectivo
        End Get
        Set(value As Integer)
            m_FK_TempoLectivo = value
        End Set
    End Property
    Public Property FK_ProfessorSubstituto() As Integer
        Get
            Return m_FK_ProfessorSubstituto
        End Get
        Set(value As Integer)
            m_FK_ProfessorSubstituto = value
        End Set
    End Property
    Public Property FK_DisciplinaSubstituida() As Integer
        Get
            Return m_FK_DisciplinaSubstituida
        End Get
        Set(value As Integer)
            m_FK_DisciplinaSubstituida = value
        End Set
    End Property
    Public Property Sumario_AulasConjuntos() As String
        Get
            Return m_Sumario_AulasConjuntos
        End Get
        Set(value As String)
            m_Sumario_AulasConjuntos = value
        End Set
    End Property
    ''' <summary>
    ''' Set only by the ten-argument constructor or by callers afterwards; the shorter constructor
    ''' leaves it at 0.
    ''' </summary>
    Public Property Numero_Sumario() As Integer
    Get
      Return m_Numero_Sumario
    End Get
    Set(value As Integer)
      m_Numero_Sumario = value
    End Set
  End Property
  ''' <summary>
  ''' Observacoes stays Nothing with this constructor. Every parameter differs from its property by
  ''' underscores or spelling, so each assignment goes through the setter rather than reassigning
  ''' the parameter.
  ''' </summary>
  Public Sub New(ByVal PKProfessorSumario As Integer, ByVal FKProfessor As Integer, ByVal DataSumarioEGravacao As String, ByVal DescricaoSumario As String, ByVal DataSumario As Date, ByVal FKTempoLectivo As Integer, ByVal FKProfessorSubsituto As Integer, ByVal FKDisciplinaSubstituida As Integer, ByVal SumarioAulasConjuntas As String, ByVal NumeroSumario As Integer)
    Pk_ProfessorSumario = PKProfessorSumario
    FK_Professor = FKProfessor
    Datas = DataSumarioEGravacao
    Sumario = DescricaoSumario
    Data_Sumario = DataSumario
    FK_TempoLectivo = FKTempoLectivo
    FK_ProfessorSubstituto = FKProfessorSubsituto
    FK_DisciplinaSubstituida = FKDisciplinaSubstituida
    Sumario_AulasConjuntos = SumarioAulasConjuntas
    Numero_Sumario = NumeroSumario
  End Sub

  ''' <summary>A further note of the summary (observation, turn or joint-lesson text) that some lists show.</summary>
  Public Property Observacoes As String

  ''' <summary>The form the lists of part 009 use: header text, summary, joint lessons and a further note.</summary>
  Public Sub New(ByVal PKProfessorSumario As Integer, ByVal FKProfessor As Integer, ByVal DataSumarioEGravacao As String, ByVal DescricaoSumario As String, ByVal SumarioAulasConjuntas As String, ByVal Observacao As String)
    ' Data_Sumario stays at Date's default, and FK_TempoLectivo, FK_ProfessorSubstituto,
    ' FK_DisciplinaSubstituida and Numero_Sumario stay 0. Code that reads them from a record built
    ' this way gets those defaults rather than an error.
    Pk_ProfessorSumario = PKProfessorSumario
    FK_Professor = FKProfessor
    Datas = DataSumarioEGravacao
    Sumario = DescricaoSumario
    Sumario_AulasConjuntos = SumarioAulasConjuntas
    Observacoes = Observacao
  End Sub

  End Class
End Namespace
