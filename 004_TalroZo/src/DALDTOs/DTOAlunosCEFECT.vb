' Holds one student enrolment row together with its company, monitor and orientador, each given as
' a foreign key plus a name, and the monitor and orientador also in a reduced form. All fourteen
' properties are filled positionally by the single constructor and remain writable afterwards;
' nothing is derived or checked.
Namespace DALDTOs
Public Class DTOAlunosCEFECT

    Public Property PK_MatriculaAlunoECT As Integer

    Public Property Processo As Integer

    Public Property NumOrdemTurma As Integer

    Public Property FK_Aluno As Integer

    Public Property Nome As String

    Public Property FK_Empresa As Integer

    Public Property Empresa As String

    Public Property FK_Monitor As Integer

    Public Property Monitor As String

    Public Property MonitorReduzido As String

    Public Property FK_Orientador As Integer

    Public Property Orientador As String

    Public Property OrientadorReduzido As String

    Public Property PK_Matricula As Integer

    ''' <summary>
    ''' Arguments map one to one onto the properties in declaration order; many neighbours share the
    ''' type Integer or String, so swapping two of them still compiles and silently stores the wrong
    ''' value.
    ''' </summary>
    Public Sub New(PKMAtriculaAlunoECT As Integer, NumeroProcesso As Integer, OrdemNaTurma As Integer,
                   FKALuno As Integer, NomeAluno As String, FKEmpresa As Integer, NomeEmpresa As String,
                   FKMonitor As Integer, NomeMonitor As String, NomeMonitorReduzido As String,
                   FKOrientador As Integer, NomeOrientador As String, NomeOrientadorReduzido As String, pkMatricula As Integer)
        ' Writes the underscore-prefixed backing fields that Visual Basic creates for each
        ' auto-property, so renaming a property also means renaming its assignment here.
        _PK_MatriculaAlunoECT = PKMAtriculaAlunoECT
        _Processo = NumeroProcesso
        _NumOrdemTurma = OrdemNaTurma
        _FK_Aluno = FKALuno
        _Nome = NomeAluno
        _FK_Empresa = FKEmpresa
        _Empresa = NomeEmpresa
        _FK_Monitor = FKMonitor
        _Monitor = NomeMonitor
        _MonitorReduzido = NomeMonitorReduzido
        _FK_Orientador = FKOrientador
        _Orientador = NomeOrientador
        _OrientadorReduzido = NomeOrientadorReduzido
        _PK_Matricula = pkMatricula
    End Sub
End Class
End Namespace
