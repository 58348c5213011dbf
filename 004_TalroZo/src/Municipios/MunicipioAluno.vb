Namespace Municipios

''' <summary>
''' One student's record of the municipality export (ExportacaoMunicipioService); the fields are the ones
''' its three builders and FillIdentificacao assign, as Strings ("S"/"N" flags, dates as dd/mm/yyyy).
''' </summary>
Public Class MunicipioAluno

    ''' <summary>
    ''' The only field held as a number. Every other value, codes and counts included, is text, so
    ''' sorting or comparing them is textual: "10" orders before "9".
    ''' </summary>
    Public Property IDAluno As Integer
    ''' <summary>
    ''' This property and the next four part properties have no initializer. Each is Nothing on a
    ''' new MunicipioAluno until a caller assigns an instance of the matching class below, so code
    ''' reading a part's fields must check for that first.
    ''' </summary>
    Public Property _AlunoASE As MunicipioAlunoAse
    Public Property _AlunoASEAlergias As MunicipioAlunoAseAlergias
    Public Property _AlunoAutorizacaoSaida As MunicipioAlunoAutSaida
    Public Property _AlunoEncarregadoEducacao As MunicipioAlunoEncEdu
    Public Property _AlunoOpcao As MunicipioAlunoOpcao
    Public Property _AnoEscolaridade As String
    Public Property _AnosdeEscolaridadenoPreEscolar As String
    ''' <summary>
    ''' The name is spelt with ç, unlike its companion _DataArquivoIdentificacao, so code referring
    ''' to it must use that exact spelling.
    ''' </summary>
    Public Property _ArquivoIdentificação As String
    ''' <summary>
    ''' _CodigoAgrupamento, _CodigoEscola, _CodigoTurma and _CodigoProcesso are kept as text.
    ''' Leading zeros or letters in a code stay exactly as given, and no numeric range is checked.
    ''' </summary>
    Public Property _CodigoAgrupamento As String
    Public Property _CodigoEscola As String
    ''' <summary>
    ''' This field and the student's _Freguesia, _Localidade, _Morada, _Telefone and _Telemovel have
    ''' namesakes in MunicipioAlunoEncEdu. They are independent properties, so filling the
    ''' guardian's address does not fill the student's, whatever _MoradaIgualaoAlunoSN holds.
    ''' </summary>
    Public Property _CodigoPostal43 As String
    Public Property _CodigoProcesso As String
    Public Property _CodigoTurma As String
    Public Property _ContatoEmail As String
    Public Property _CurriculoAlternativo As String
    Public Property _DataArquivoIdentificacao As String
    Public Property _DataNascimento As String
    ''' <summary>
    ''' The parents' details are flat fields of the student, separate from
    ''' _AlunoEncarregadoEducacao. Nothing in these classes links a parent here to the guardian
    ''' part.
    ''' </summary>
    Public Property _DatadeNascimentodopai As String
    Public Property _Datadenascimentodamae As String
    Public Property _DesignacaoTurma As String
    Public Property _EscolaridadePreEscolarSN As String
    Public Property _Freguesia As String
    Public Property _Genero As String
    Public Property _HabilitacoesLiterariasdopai As String
    Public Property _LinguaEstrangeira As String
    Public Property _Localidade As String
    Public Property _MeioTransporteutilizadopercursoCasaEscola As String
    Public Property _Morada As String
    Public Property _Moradadamae As String
    Public Property _Moradadopai As String
    ''' <summary>
    ''' Independent of MunicipioAlunoAse._NEE. The two are set separately, and nothing here keeps
    ''' them equal.
    ''' </summary>
    Public Property _NEE As String
    Public Property _Nacionalidade As String
    Public Property _Nacionalidadedamae As String
    Public Property _Nacionalidadedopai As String
    Public Property _Naturalidade As String
    Public Property _Naturalidadedamae As String
    Public Property _Naturalidadedopai As String
    Public Property _Ncontribuinte As String
    Public Property _NomeAluno As String
    Public Property _NomeMae As String
    Public Property _NomePai As String
    Public Property _NumeroDocumentoIdentificacao As String
    Public Property _Profissaodamae As String
    Public Property _Profissaodopai As String
    Public Property _Regimedeensino As String
    Public Property _Situacaofaceaoempregomae As String
    Public Property _Situacaofaceaoempregopai As String
    Public Property _Telefone As String
    Public Property _Telemovel As String
    Public Property _TemComputador As String
    Public Property _TemInternet As String
    Public Property _TempodeslocacaodespendidonopercursoCasaEscola As String
    Public Property _TipodeDocumentoIdentificacao As String

End Class

''' <summary>
''' The student's school social support (ASE) part; the builders pass its 27 fields in this order. Fields passed only as "" are named by position (Campo<n>), as no file names them; the beneficiary entity and number are set by FillIdentificacao.
''' </summary>
Public Class MunicipioAlunoAse

    ''' <summary>
    ''' A CampoN field matches the Nth constructor argument: Campo21 is the 21st, just before
    ''' UsaTransporte as the 22nd. The numbering skips 3, 7 and 22, the positions taken by the named
    ''' fields.
    ''' </summary>
    Public Property Campo1 As String
    Public Property Campo2 As String
    Public Property _Escalao As String
    Public Property Campo4 As String
    Public Property Campo5 As String
    Public Property Campo6 As String
    Public Property _NEE As String
    Public Property Campo8 As String
    Public Property Campo9 As String
    Public Property Campo10 As String
    Public Property Campo11 As String
    Public Property Campo12 As String
    Public Property Campo13 As String
    Public Property Campo14 As String
    Public Property Campo15 As String
    Public Property Campo16 As String
    Public Property Campo17 As String
    Public Property Campo18 As String
    Public Property Campo19 As String
    Public Property Campo20 As String
    Public Property Campo21 As String
    Public Property _UsaTransporte As String
    Public Property Campo23 As String
    Public Property Campo24 As String
    Public Property Campo25 As String
    Public Property Campo26 As String
    Public Property Campo27 As String
    ''' <summary>
    ''' This property and _NumeroBeneficiario are the two properties without a constructor
    ''' parameter, so on a new instance they are Nothing until assigned afterwards.
    ''' </summary>
    Public Property _EntidadeBeneficiaria As String
    Public Property _NumeroBeneficiario As String

    ''' <summary>
    ''' All 27 arguments are Strings and none is Optional, so every call must pass all of them in
    ''' order. Escalao is the 3rd, NEE the 7th and UsaTransporte the 22nd. A call that shifts one
    ''' argument by a position still compiles and moves, for example, the Escalao value into the 4th
    ''' slot.
    ''' </summary>
    Public Sub New(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Escalao As String, ByVal Campo4 As String, ByVal Campo5 As String, ByVal Campo6 As String, ByVal NEE As String, ByVal Campo8 As String, ByVal Campo9 As String, ByVal Campo10 As String, ByVal Campo11 As String, ByVal Campo12 As String, ByVal Campo13 As String, ByVal Campo14 As String, ByVal Campo15 As String, ByVal Campo16 As String, ByVal Campo17 As String, ByVal Campo18 As String, ByVal Campo19 As String, ByVal Campo20 As String, ByVal Campo21 As String, ByVal UsaTransporte As String, ByVal Campo23 As String, ByVal Campo24 As String, ByVal Campo25 As String, ByVal Campo26 As String, ByVal Campo27 As String)
        Campo1 = Campo1
        Campo2 = Campo2
        _Escalao = Escalao
        Campo4 = Campo4
        Campo5 = Campo5
        Campo6 = Campo6
        _NEE = NEE
        Campo8 = Campo8
        Campo9 = Campo9
        Campo10 = Campo10
        Campo11 = Campo11
        Campo12 = Campo12
        Campo13 = Campo13
        Campo14 = Campo14
        Campo15 = Campo15
        Campo16 = Campo16
        Campo17 = Campo17
        Campo18 = Campo18
        Campo19 = Campo19
        Campo20 = Campo20
        Campo21 = Campo21
        _UsaTransporte = UsaTransporte
        Campo23 = Campo23
        Campo24 = Campo24
        Campo25 = Campo25
        Campo26 = Campo26
        Campo27 = Campo27
    End Sub

End Class

''' <summary>
''' The student's allergies part of ASE; every builder passes its 17 fields as "", so they are named by position.
''' </summary>
Public Class MunicipioAlunoAseAlergias

    Public Property Campo1 As String
    Public Property Campo2 As String
    Public Property Campo3 As String
    Public Property Campo4 As String
    Public Property Campo5 As String
    Public Property Campo6 As String
    Public Property Campo7 As String
    Public Property Campo8 As String
    Public Property Campo9 As String
    Public Property Campo10 As String
    Public Property Campo11 As String
    Public Property Campo12 As String
    Public Property Campo13 As String
    Public Property Campo14 As String
    Public Property Campo15 As String
    Public Property Campo16 As String
    Public Property Campo17 As String

    ''' <summary>
    ''' All 17 parameters are required Strings. A call with 16 or 18 arguments fails to compile, but
    ''' one that puts them in the wrong order does not.
    ''' </summary>
    Public Sub New(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Campo3 As String, ByVal Campo4 As String, ByVal Campo5 As String, ByVal Campo6 As String, ByVal Campo7 As String, ByVal Campo8 As String, ByVal Campo9 As String, ByVal Campo10 As String, ByVal Campo11 As String, ByVal Campo12 As String, ByVal Campo13 As String, ByVal Campo14 As String, ByVal Campo15 As String, ByVal Campo16 As String, ByVal Campo17 As String)
        Campo1 = Campo1
        Campo2 = Campo2
        Campo3 = Campo3
        Campo4 = Campo4
        Campo5 = Campo5
        Campo6 = Campo6
        Campo7 = Campo7
        Campo8 = Campo8
        Campo9 = Campo9
        Campo10 = Campo10
        Campo11 = Campo11
        Campo12 = Campo12
        Campo13 = Campo13
        Campo14 = Campo14
        Campo15 = Campo15
        Campo16 = Campo16
        Campo17 = Campo17
    End Sub

End Class

''' <summary>
''' The student's leave-school authorisation part; every builder passes its 9 fields as "", so they are named by position.
''' </summary>
Public Class MunicipioAlunoAutSaida

    Public Property Campo1 As String
    Public Property Campo2 As String
    Public Property Campo3 As String
    Public Property Campo4 As String
    Public Property Campo5 As String
    Public Property Campo6 As String
    Public Property Campo7 As String
    Public Property Campo8 As String
    Public Property Campo9 As String

    ''' <summary>
    ''' Nine required String parameters; a call must supply all nine, as none is Optional.
    ''' </summary>
    Public Sub New(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Campo3 As String, ByVal Campo4 As String, ByVal Campo5 As String, ByVal Campo6 As String, ByVal Campo7 As String, ByVal Campo8 As String, ByVal Campo9 As String)
        Campo1 = Campo1
        Campo2 = Campo2
        Campo3 = Campo3
        Campo4 = Campo4
        Campo5 = Campo5
        Campo6 = Campo6
        Campo7 = Campo7
        Campo8 = Campo8
        Campo9 = Campo9
    End Sub

End Class

''' <summary>
''' The student's guardian part; the builders pass its 28 fields in this order, named after the guardian columns they pass. Fields passed only as "" or the constant "S" (4th) are named by position; FillIdentificacao sets _MoradaIgualaoAlunoSN.
''' </summary>
Public Class MunicipioAlunoEncEdu

    Public Property Campo1 As String
    Public Property Campo2 As String
    Public Property _Email As String
    Public Property Campo4 As String
    Public Property _Telemovel As String
    Public Property _NIF As String
    Public Property _FormacaoAcademica As String
    Public Property _SituacaoEmprego As String
    Public Property _Profissao As String
    Public Property _ClasseProfissao As String
    Public Property _Telefone As String
    Public Property _Freguesia As String
    Public Property _CodigoPostal43 As String
    Public Property _Localidade As String
    Public Property _Morada As String
    ''' <summary>
    ''' Campo16 to Campo26 lie between _Morada and _Nome, so in a constructor call the 11 arguments
    ''' after Morada come before Nome, which is the 27th.
    ''' </summary>
    Public Property Campo16 As String
    Public Property Campo17 As String
    Public Property Campo18 As String
    Public Property Campo19 As String
    Public Property Campo20 As String
    Public Property Campo21 As String
    Public Property Campo22 As String
    Public Property Campo23 As String
    Public Property Campo24 As String
    Public Property Campo25 As String
    Public Property Campo26 As String
    Public Property _Nome As String
    Public Property _Parentesco As String
    ''' <summary>
    ''' The one property the constructor has no parameter for, so it stays Nothing on a new instance
    ''' until it is assigned after construction.
    ''' </summary>
    Public Property _MoradaIgualaoAlunoSN As String

    ''' <summary>
    ''' Takes 28 required Strings: Email is 3rd, Telemovel 5th, NIF 6th, FormacaoAcademica to Morada
    ''' 7th to 15th, Nome 27th and Parentesco 28th. Because all are Strings, a misplaced argument
    ''' compiles and lands in the wrong field.
    ''' </summary>
    Public Sub New(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Email As String, ByVal Campo4 As String, ByVal Telemovel As String, ByVal NIF As String, ByVal FormacaoAcademica As String, ByVal SituacaoEmprego As String, ByVal Profissao As String, ByVal ClasseProfissao As String, ByVal Telefone As String, ByVal Freguesia As String, ByVal CodigoPostal43 As String, ByVal Localidade As String, ByVal Morada As String, ByVal Campo16 As String, ByVal Campo17 As String, ByVal Campo18 As String, ByVal Campo19 As String, ByVal Campo20 As String, ByVal Campo21 As String, ByVal Campo22 As String, ByVal Campo23 As String, ByVal Campo24 As String, ByVal Campo25 As String, ByVal Campo26 As String, ByVal Nome As String, ByVal Parentesco As String)
        Campo1 = Campo1
        Campo2 = Campo2
        _Email = Email
        Campo4 = Campo4
        _Telemovel = Telemovel
        _NIF = NIF
        _FormacaoAcademica = FormacaoAcademica
        _SituacaoEmprego = SituacaoEmprego
        _Profissao = Profissao
        _ClasseProfissao = ClasseProfissao
        _Telefone = Telefone
        _Freguesia = Freguesia
        _CodigoPostal43 = CodigoPostal43
        _Localidade = Localidade
        _Morada = Morada
        Campo16 = Campo16
        Campo17 = Campo17
        Campo18 = Campo18
        Campo19 = Campo19
        Campo20 = Campo20
        Campo21 = Campo21
        Campo22 = Campo22
        Campo23 = Campo23
        Campo24 = Campo24
        Campo25 = Campo25
        Campo26 = Campo26
        _Nome = Nome
        _Parentesco = Parentesco
    End Sub

End Class

''' <summary>
''' The student's options part; every builder passes its 7 fields as "", so they are named by position.
''' </summary>
Public Class MunicipioAlunoOpcao

    Public Property Campo1 As String
    Public Property Campo2 As String
    Public Property Campo3 As String
    Public Property Campo4 As String
    Public Property Campo5 As String
    Public Property Campo6 As String
    Public Property Campo7 As String

    ''' <summary>
    ''' Seven required positional String parameters; none is Optional, so each call spells out all
    ''' seven.
    ''' </summary>
    Public Sub New(ByVal Campo1 As String, ByVal Campo2 As String, ByVal Campo3 As String, ByVal Campo4 As String, ByVal Campo5 As String, ByVal Campo6 As String, ByVal Campo7 As String)
        Campo1 = Campo1
        Campo2 = Campo2
        Campo3 = Campo3
        Campo4 = Campo4
        Campo5 = Campo5
        Campo6 = Campo6
        Campo7 = Campo7
    End Sub

End Class

End Namespace
