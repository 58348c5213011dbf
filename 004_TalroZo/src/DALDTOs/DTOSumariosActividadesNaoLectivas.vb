' Holds the fields of one record as plain auto-properties with no behaviour of their own. Values
' come in two ways: all at once through the fourteen-argument constructor, or one at a time after
' the empty constructor. Neither constructor sets the five Boolean flags, so callers assign those
' afterwards.
Namespace DALDTOs
Public Class DTOSumariosActividadesNaoLectivas
    Public Property PK_SumarioActividadeNaoLectiva As Integer
    Public Property DataSumario As Date
    Public Property NumeroSumario As Integer
    Public Property DescricaoSumario As String
    Public Property DataGravacao As Date
    Public Property DataSumarioTexto As String
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property FK_ActividadeNaoLectiva As Integer
    Public Property FK_Professor As Integer
    Public Property FK_Turma As Integer
    Public Property AlunosInscritos As String
    ''' <summary>
    ''' The initializer runs in both constructors, so this flag starts False whichever one is used.
    ''' NovoLimite and the other flags below also start False, as the Boolean default.
    ''' </summary>
    Public Property AtividadeAberta As Boolean = False
    Public Property Aplicacao As MilaLia.Core.Shared.AppItem
    Public Property FK_ProfessorActividadeNaoLectiva As Integer
    Public Property NovoLimite As Boolean
    Public Property faltas As Boolean
    Public Property sumarioSemNumeracao As Boolean
    Public Property sumarioSemNumeracaoPelaGestao As Boolean
    ''' <summary>
    ''' Assigns the backing fields rather than the properties. Visual Basic names are
    ''' case-insensitive, so parameters such as horaInicio and Aplicacao hide the properties of the
    ''' same name, and HoraInicio = horaInicio would only reassign the parameter.
    ''' </summary>
    Public Sub New(ByVal PKSumarioActividadeNaoLectiva As Integer, ByVal Data As Date, ByVal DataTexto As String, ByVal NumSumario As Integer, ByVal Sumario As String, ByVal Gravacao As Date, ByVal horaInicio As String, ByVal horaTermo As String, fkActividadeNaoLectiva As Integer, ByVal fkProfessor As Integer, ByVal fkTurma As Integer, ByVal alunos As String, ByVal fkProfessorActividadeNaoLectiva As Integer, ByVal Aplicacao As MilaLia.Core.Shared.AppItem)
        _PK_SumarioActividadeNaoLectiva = PKSumarioActividadeNaoLectiva
        _DataSumario = Data
        _DataSumarioTexto = DataTexto
        _NumeroSumario = NumSumario
        _DescricaoSumario = Sumario
        _DataGravacao = Gravacao
        _HoraInicio = horaInicio
        _HoraTermo = horaTermo
        _FK_ActividadeNaoLectiva = fkActividadeNaoLectiva
        _FK_Professor = fkProfessor
        _FK_Turma = fkTurma
        _AlunosInscritos = alunos
        _FK_ProfessorActividadeNaoLectiva = fkProfessorActividadeNaoLectiva
        _Aplicacao = Aplicacao
    End Sub
    ''' <summary>
    ''' Leaves every integer at 0, every string at Nothing and both dates at Date's default, so
    ''' callers must fill in the properties themselves.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
End Namespace
