' Holds one student accident report as a flat set of properties, filled in one step by the
' constructor and read afterwards. The class does no validation, parsing or calculation, so every
' value keeps exactly the form the caller supplied.
Namespace DALDTOsSASE
Public Class DTOReportsSinistro

    ''' <summary>
    ''' The constructor does not assign this property, so it stays Nothing until a caller sets it
    ''' after construction.
    ''' </summary>
    Public Property NomeSubEscola As String

    Public Property NomeAluno As String
    Public Property Sexo As String
    Public Property Idade As Integer
    Public Property NumBeneficiarioSistemaSaude As String
    Public Property Curso As String
    Public Property AnoEscolar As String
    Public Property Turma As String
    Public Property NumAluno As Integer

    Public Property Morada As String
    Public Property NumAcidente As Integer

    ''' <summary>
    ''' The start and end of the accident-day schedule are plain text. Nothing checks their format
    ''' or that the start comes before the end.
    ''' </summary>
    Public Property HorarioDiaAcidente_HoraInicio As String
    Public Property HorarioDiaAcidente_HoraFim As String
    Public Property DistanciaEntreMoradaAluno_Escola As String

    ''' <summary>
    ''' Date and time are stored as strings rather than DateTime, so sorting or comparing them
    ''' relies on whatever text format the caller used.
    ''' </summary>
    Public Property DataAcidente As String
    Public Property HoraAcidente As String

    Public Property Responsabilidade As String
    Public Property DocentePresente As String
    Public Property NomeTestemunhaProfessor As String
    Public Property NomeTestemunhaAluno As String
    Public Property NomeTestemunhaOutro As String

    Public Property LocalAcidente As String
    Public Property CausaAcidente As String
    Public Property Transgressao As String
    Public Property DescricaoAcidente As String

    Public Property ParecerEscola As String
    Public Property LocalizacaoLesao As String
    Public Property LocalParaOndeFoiEnviado As String
    Public Property LocalTratamento As String

    Public Property Escola As String
    Public Property Observacoes As String

    ''' <summary>
    ''' Every argument is positional and untyped beyond String or Integer, so swapped arguments
    ''' compile silently. Note that the three witness names come last, after observacoes, not in
    ''' property declaration order.
    ''' </summary>
    Public Sub New(NomeAluno As String, Sexo As String, Idade As Integer, NumBeneficiariosistemaSaude As String,
                   Curso As String, AnoEscolar As String, Turma As String, NumAluno As Integer, Morada As String, NumAcidente As Integer,
                   HorarioDiaAcidente_HoraInicio As String, HorarioDiaAcidente_HoraFim As String, DistanciaEntreMoradaAluno_Escola As String,
                   DataAcidente As String, HoraAcidente As String, Responsabilidade As String, DocentePresente As String, Testemunhas As String,
                   LocalAcidente As String, CausaAcidente As String, Transgressao As String, DescricaoAcidente As String,
                   ParecerEscola As String, LocalizacaoLesao As String, LocalParaOndeFoiEnviado As String, LocalTratamento As String, Escola As String, observacoes As String,
                   NomeTestProfessor As String, NomeTestAluno As String, NomeTestOutro As String)

        ' The constructor writes the underscore backing fields because each parameter shadows its
        ' property name. Writing NomeAluno = NomeAluno here would only assign the parameter to
        ' itself.
        _NomeAluno = NomeAluno
        _Sexo = Sexo
        _Idade = Idade
        _NumBeneficiarioSistemaSaude = NumBeneficiariosistemaSaude

        _Curso = Curso
        _AnoEscolar = AnoEscolar
        _Turma = Turma
        _NumAluno = NumAluno
        _Morada = Morada

        _NumAcidente = NumAcidente

        _HorarioDiaAcidente_HoraInicio = HorarioDiaAcidente_HoraInicio
        _HorarioDiaAcidente_HoraFim = HorarioDiaAcidente_HoraFim
        _DistanciaEntreMoradaAluno_Escola = DistanciaEntreMoradaAluno_Escola

        _DataAcidente = DataAcidente
        _HoraAcidente = HoraAcidente

        _Responsabilidade = Responsabilidade
        _DocentePresente = DocentePresente

        _LocalAcidente = LocalAcidente
        _CausaAcidente = CausaAcidente
        _Transgressao = Transgressao
        _DescricaoAcidente = DescricaoAcidente

        _ParecerEscola = ParecerEscola
        _LocalizacaoLesao = LocalizacaoLesao
        _LocalParaOndeFoiEnviado = LocalParaOndeFoiEnviado
        _LocalTratamento = LocalTratamento

        _Escola = Escola

        _Observacoes = observacoes

        ' These take the final three constructor arguments, so adding a parameter before them
        ' shifts every call site.
        _NomeTestemunhaProfessor = NomeTestProfessor
        _NomeTestemunhaAluno = NomeTestAluno
        _NomeTestemunhaOutro = NomeTestOutro

    End Sub

End Class
End Namespace
