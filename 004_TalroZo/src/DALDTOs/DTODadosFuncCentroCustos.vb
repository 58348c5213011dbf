' Carries one record as eleven auto-implemented properties whose names all start with an
' underscore. The constructor below fills every one of them, so an instance is complete once
' built. The class has no behaviour beyond holding these values.
Namespace DALDTOs
    Public Class DTODadosFuncCentroCustos
        Property _PKPessoalCentroCustos As Integer
        Property _FKPessoal As Integer
        Property _AnoCivil As Integer
        Property _AnoLetivo As Integer
        Property _FKTurma As Integer
        Property _DescricaoTurma As String
        Property _TurmaRegular As Boolean
        Property _TurmaProfissional As Boolean
        Property _TurmaEfa As Boolean
        Property _PercentagemAfetacao As Double
        Property _RegistoCriadoAlterado As Boolean

        ''' <summary>
        ''' Copies each argument into the property of the same name plus a leading underscore. No
        ''' value is checked, so a Nothing DescricaoTurma or a negative PercentagemAfetacao is
        ''' stored as given. Because this is the only constructor, callers can't write New without
        ''' arguments.
        ''' </summary>
        Sub New(PKPessoalCentroCustos As Integer, FKPessoal As Integer, AnoCivil As Integer,
                AnoLetivo As Integer, FKTurma As Integer, DescricaoTurma As String, TurmaRegular As Boolean,
                TurmaProfissional As Boolean, TurmaEfa As Boolean,
                PercentagemAfetacao As Double, RegistoCriadoAlterado As Boolean)
            _PKPessoalCentroCustos = PKPessoalCentroCustos
            _FKPessoal = FKPessoal
            _AnoCivil = AnoCivil
            _AnoLetivo = AnoLetivo
            _FKTurma = FKTurma
            _DescricaoTurma = DescricaoTurma
            _TurmaRegular = TurmaRegular
            _TurmaProfissional = TurmaProfissional
            _TurmaEfa = TurmaEfa
            _PercentagemAfetacao = PercentagemAfetacao
            _RegistoCriadoAlterado = RegistoCriadoAlterado

        End Sub
    End Class
End Namespace
