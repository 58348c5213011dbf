' Holds one accident record as a flat set of 100 values, 99 of them String and one Boolean, with
' no behaviour beyond construction. Data enters once through the constructor, which copies every
' argument into the property of the same name. It can then be read or replaced through the public
' auto-properties. Nothing is validated, converted, trimmed or defaulted, so each String keeps
' exactly what the caller passed, including Nothing or an empty string.
Namespace DALDTOsSASE

    ''' <summary>
    ''' Declaring a Sub New with parameters stops Visual Basic from generating a parameterless
    ''' constructor. So New DTOAcidenteEscolarPrint() does not compile, and any code that creates an
    ''' instance must supply all 100 arguments.
    ''' </summary>
    Public Class DTOAcidenteEscolarPrint

        ''' <summary>
        ''' Every property here is auto-implemented with a public getter and setter and raises no
        ''' change notification. A value set through the constructor can therefore be overwritten
        ''' later by any code holding the instance, and readers see the latest assignment with no
        ''' history.
        ''' </summary>
        Public Property AcompFamiliar As String
        Public Property AcompMaior As String
        ''' <summary>
        ''' Acores is the only Boolean among the 100 properties. Its default is False, but that
        ''' default never applies after construction because the constructor requires the argument.
        ''' Every other property is String, whatever kind of value its name suggests.
        ''' </summary>
        Public Property Acores As Boolean
        Public Property Agrupamento As String
        Public Property Ano As String
        Public Property AnoLectivo As String
        Public Property CAE As String
        Public Property ChoqueOfensaCorporalnv As String
        Public Property ComVeiculoHab As String
        Public Property Cranio As String
        Public Property Curso As String
        ''' <summary>
        ''' DataAcidente and HoraAcidente are kept as text with no parsing. Their format is whatever
        ''' the caller built, and comparing them as strings works character by character: "10/01"
        ''' sorts before "9/01" because "1" precedes "9".
        ''' </summary>
        Public Property DataAcidente As String
        Public Property DefInstal As String
        Public Property DefInstalQuais As String
        Public Property Dentes As String
        Public Property DescricaoAcidente As String
        Public Property DesportoEscolar As String
        ''' <summary>
        ''' DistAlunoEscola, DistanciaEscola and DistanciaResidencia are three independent values.
        ''' None is computed from another here, so a caller that changes one must update any related
        ''' value itself.
        ''' </summary>
        Public Property DistAlunoEscola As String
        Public Property DistanciaEscola As String
        Public Property DistanciaResidencia As String
        Public Property DRE As String
        Public Property EnderecoEscola As String
        Public Property EnderecoTerceiro As String
        Public Property EscadasCorredores As String
        Public Property Face As String
        Public Property FaltaVigil As String
        Public Property Fax As String
        Public Property GinasioEF As String
        Public Property Homem As String
        Public Property HoraAcidente As String
        ''' <summary>
        ''' HorAlunoDas and HorAlunoAs are stored as given, and nothing checks that one is earlier
        ''' than the other or that either is filled.
        ''' </summary>
        Public Property HorAlunoAs As String
        Public Property HorAlunoDas As String
        Public Property Hospital As String
        ''' <summary>
        ''' The leading underscore is part of the public property name, so readers must write
        ''' _TipoParaOndeFoiLevado. The matching constructor parameter has no underscore, so a named
        ''' argument is written TipoParaOndeFoiLevado:=. This is the only property whose parameter
        ''' name differs from it.
        ''' </summary>
        Public Property _TipoParaOndeFoiLevado As String
        Public Property Idade As String
        Public Property IdadeTerceiro As String
        Public Property Inquerito As String
        Public Property InstalacoesSanitarias As String
        Public Property Intoxicacao As String
        Public Property IntroducaoCorposEstranhos As String
        Public Property Laboratorio As String
        Public Property LocalidadeEscola As String
        Public Property MedidasDePrevencao As String
        Public Property MembrosInferiores As String
        Public Property MembrosSuperiores As String
        Public Property Morada As String
        Public Property Mulher As String
        Public Property Multiplas As String
        Public Property NaoTrangressoes As String
        Public Property Nariz As String
        Public Property Nome As String
        Public Property NomeEscola As String
        Public Property NomeTerceiro As String
        Public Property NomeTestAluno As String
        Public Property NomeTestOutro As String
        Public Property NomeTestProf As String
        ''' <summary>
        ''' NumAcidente, NumBenef and NumProcesso are Strings rather than numbers. Leading zeros
        ''' survive ("007" stays "007" rather than becoming 7), and non-digit characters are
        ''' accepted without error.
        ''' </summary>
        Public Property NumAcidente As String
        Public Property NumBenef As String
        Public Property NumCaracteres As String
        Public Property NumProcesso As String
        Public Property ObjQuedaManipulacoesEntaloes As String
        Public Property OfensasCorporalVoluntaria As String
        Public Property Oficinas As String
        Public Property Olhos As String
        Public Property OutrasCausas As String
        Public Property OutrasCausasQuais As String
        Public Property OutroLocalActiv As String
        Public Property OutroLocalEscola As String
        Public Property Outros As String
        Public Property ParecerEstEnsino As String
        Public Property PercNormal As String
        Public Property PercPerigo As String
        Public Property PerigoTexto As String
        Public Property ProfNaoPresente As String
        Public Property ProfPresente As String
        Public Property QuedaSinistrado As String
        Public Property Queimaduras As String
        Public Property RecreioPatio As String
        Public Property ResponsabilidadeIndeterminada As String
        Public Property ResponsabilidadeProprio As String
        Public Property ResponsabilidadeTerceiro As String
        Public Property SalaDeAula As String
        ''' <summary>
        ''' SemDefInst, SemFaltaVigil, SemPercNormal and SemPercPerigo are set separately from
        ''' DefInstal, FaltaVigil, PercNormal and PercPerigo. The class keeps no rule that relates
        ''' the members of these sets, so both, one or neither may hold text.
        ''' </summary>
        Public Property SemDefInst As String
        Public Property SemFaltaVigil As String
        Public Property SemPercNormal As String
        Public Property SemPercPerigo As String
        Public Property SenVeiculoHab As String
        Public Property Sozinho As String
        Public Property Telefone As String
        Public Property TestemunhaAluno As String
        Public Property TestemunhaOutro As String
        Public Property TestemunhaProf As String
        Public Property TrajectoNormal As String
        Public Property TransgressaoTexto As String
        Public Property Transgressoes As String
        Public Property Tronco As String
        Public Property Turma As String
        Public Property VisitaEstudoExcursoes As String
        ''' <summary>
        ''' Observacoes and OcorreuOutros are declared last, and the constructor parameters follow
        ''' this exact declaration order. Inserting a new property in the middle of the parameter
        ''' list shifts every later position for callers that pass arguments by position.
        ''' </summary>
        Public Property Observacoes As String
        Public Property OcorreuOutros As String

        ''' <summary>
        ''' All 100 parameters are ByVal and appear in the same order as the property declarations.
        ''' Because 99 of them are String, swapping two adjacent String arguments at a call site
        ''' still compiles. For example, passing AnoLectivo's value where Ano is expected silently
        ''' stores each in the other's property. Named arguments such as Nome:=value remove the
        ''' dependence on position.
        ''' </summary>
        Public Sub New(ByVal AcompFamiliar As String,
                       ByVal AcompMaior As String,
                       ByVal Acores As Boolean,
                       ByVal Agrupamento As String,
                       ByVal Ano As String,
                       ByVal AnoLectivo As String,
                       ByVal CAE As String,
                       ByVal ChoqueOfensaCorporalnv As String,
                       ByVal ComVeiculoHab As String,
                       ByVal Cranio As String,
                       ByVal Curso As String,
                       ByVal DataAcidente As String,
                       ByVal DefInstal As String,
                       ByVal DefInstalQuais As String,
                       ByVal Dentes As String,
                       ByVal DescricaoAcidente As String,
                       ByVal DesportoEscolar As String,
                       ByVal DistAlunoEscola As String,
                       ByVal DistanciaEscola As String,
                       ByVal DistanciaResidencia As String,
                       ByVal DRE As String,
                       ByVal EnderecoEscola As String,
                       ByVal EnderecoTerceiro As String,
                       ByVal EscadasCorredores As String,
                       ByVal Face As String,
                       ByVal FaltaVigil As String,
                       ByVal Fax As String,
                       ByVal GinasioEF As String,
                       ByVal Homem As String,
                       ByVal HoraAcidente As String,
                       ByVal HorAlunoAs As String,
                       ByVal HorAlunoDas As String,
                       ByVal Hospital As String,
                       ByVal TipoParaOndeFoiLevado As String,
                       ByVal Idade As String,
                       ByVal IdadeTerceiro As String,
                       ByVal Inquerito As String,
                       ByVal InstalacoesSanitarias As String,
                       ByVal Intoxicacao As String,
                       ByVal IntroducaoCorposEstranhos As String,
                       ByVal Laboratorio As String,
                       ByVal LocalidadeEscola As String,
                       ByVal MedidasDePrevencao As String,
                       ByVal MembrosInferiores As String,
                       ByVal MembrosSuperiores As String,
                       ByVal Morada As String,
                       ByVal Mulher As String,
                       ByVal Multiplas As String,
                       ByVal NaoTrangressoes As String,
                       ByVal Nariz As String,
                       ByVal Nome As String,
                       ByVal NomeEscola As String,
                       ByVal NomeTerceiro As String,
                       ByVal NomeTestAluno As String,
                       ByVal NomeTestOutro As String,
                       ByVal NomeTestProf As String,
                       ByVal NumAcidente As String,
                       ByVal NumBenef As String,
                       ByVal NumCaracteres As String,
                       ByVal NumProcesso As String,
                       ByVal ObjQuedaManipulacoesEntaloes As String,
                       ByVal OfensasCorporalVoluntaria As String,
                       ByVal Oficinas As String,
                       ByVal Olhos As String,
                       ByVal OutrasCausas As String,
                       ByVal OutrasCausasQuais As String,
                       ByVal OutroLocalActiv As String,
                       ByVal OutroLocalEscola As String,
                       ByVal Outros As String,
                       ByVal ParecerEstEnsino As String,
                       ByVal PercNormal As String,
                       ByVal PercPerigo As String,
                       ByVal PerigoTexto As String,
                       ByVal ProfNaoPresente As String,
                       ByVal ProfPresente As String,
                       ByVal QuedaSinistrado As String,
                       ByVal Queimaduras As String,
                       ByVal RecreioPatio As String,
                       ByVal ResponsabilidadeIndeterminada As String,
                       ByVal ResponsabilidadeProprio As String,
                       ByVal ResponsabilidadeTerceiro As String,
                       ByVal SalaDeAula As String,
                       ByVal SemDefInst As String,
                       ByVal SemFaltaVigil As String,
                       ByVal SemPercNormal As String,
                       ByVal SemPercPerigo As String,
                       ByVal SenVeiculoHab As String,
                       ByVal Sozinho As String,
                       ByVal Telefone As String,
                       ByVal TestemunhaAluno As String,
                       ByVal TestemunhaOutro As String,
                       ByVal TestemunhaProf As String,
                       ByVal TrajectoNormal As String,
                       ByVal TransgressaoTexto As String,
                       ByVal Transgressoes As String,
                       ByVal Tronco As String,
                       ByVal Turma As String,
                       ByVal VisitaEstudoExcursoes As String,
                       ByVal Observacoes As String,
                       ByVal OcorreuOutros As String)
            ' Visual Basic names are case-insensitive, so each parameter shadows the property of
            ' the same name inside this constructor. The Me. prefix is what makes the left side
            ' the property. Without it, AcompFamiliar = AcompFamiliar would assign the parameter
            ' to itself and leave the property Nothing.
            Me.AcompFamiliar = AcompFamiliar
            Me.AcompMaior = AcompMaior
            Me.Acores = Acores
            Me.Agrupamento = Agrupamento
            Me.Ano = Ano
            Me.AnoLectivo = AnoLectivo
            Me.CAE = CAE
            Me.ChoqueOfensaCorporalnv = ChoqueOfensaCorporalnv
            Me.ComVeiculoHab = ComVeiculoHab
            Me.Cranio = Cranio
            Me.Curso = Curso
            Me.DataAcidente = DataAcidente
            Me.DefInstal = DefInstal
            Me.DefInstalQuais = DefInstalQuais
            Me.Dentes = Dentes
            Me.DescricaoAcidente = DescricaoAcidente
            Me.DesportoEscolar = DesportoEscolar
            Me.DistAlunoEscola = DistAlunoEscola
            Me.DistanciaEscola = DistanciaEscola
            Me.DistanciaResidencia = DistanciaResidencia
            Me.DRE = DRE
            Me.EnderecoEscola = EnderecoEscola
            Me.EnderecoTerceiro = EnderecoTerceiro
            Me.EscadasCorredores = EscadasCorredores
            Me.Face = Face
            Me.FaltaVigil = FaltaVigil
            Me.Fax = Fax
            Me.GinasioEF = GinasioEF
            Me.Homem = Homem
            Me.HoraAcidente = HoraAcidente
            Me.HorAlunoAs = HorAlunoAs
            Me.HorAlunoDas = HorAlunoDas
            Me.Hospital = Hospital
            ' This is the one assignment where the parameter and the property names differ: the
            ' underscore-free parameter feeds the underscore-prefixed property.
            Me._TipoParaOndeFoiLevado = TipoParaOndeFoiLevado
            Me.Idade = Idade
            Me.IdadeTerceiro = IdadeTerceiro
            Me.Inquerito = Inquerito
            Me.InstalacoesSanitarias = InstalacoesSanitarias
            Me.Intoxicacao = Intoxicacao
            Me.IntroducaoCorposEstranhos = IntroducaoCorposEstranhos
            Me.Laboratorio = Laboratorio
            Me.LocalidadeEscola = LocalidadeEscola
            Me.MedidasDePrevencao = MedidasDePrevencao
            Me.MembrosInferiores = MembrosInferiores
            Me.MembrosSuperiores = MembrosSuperiores
            Me.Morada = Morada
            Me.Mulher = Mulher
            Me.Multiplas = Multiplas
            Me.NaoTrangressoes = NaoTrangressoes
            Me.Nariz = Nariz
            Me.Nome = Nome
            Me.NomeEscola = NomeEscola
            Me.NomeTerceiro = NomeTerceiro
            Me.NomeTestAluno = NomeTestAluno
            Me.NomeTestOutro = NomeTestOutro
            Me.NomeTestProf = NomeTestProf
            Me.NumAcidente = NumAcidente
            Me.NumBenef = NumBenef
            Me.NumCaracteres = NumCaracteres
            Me.NumProcesso = NumProcesso
            Me.ObjQuedaManipulacoesEntaloes = ObjQuedaManipulacoesEntaloes
            Me.OfensasCorporalVoluntaria = OfensasCorporalVoluntaria
            Me.Oficinas = Oficinas
            Me.Olhos = Olhos
            Me.OutrasCausas = OutrasCausas
            Me.OutrasCausasQuais = OutrasCausasQuais
            Me.OutroLocalActiv = OutroLocalActiv
            Me.OutroLocalEscola = OutroLocalEscola
            Me.Outros = Outros
            Me.ParecerEstEnsino = ParecerEstEnsino
            Me.PercNormal = PercNormal
            Me.PercPerigo = PercPerigo
            Me.PerigoTexto = PerigoTexto
            Me.ProfNaoPresente = ProfNaoPresente
            Me.ProfPresente = ProfPresente
            Me.QuedaSinistrado = QuedaSinistrado
            Me.Queimaduras = Queimaduras
            Me.RecreioPatio = RecreioPatio
            Me.ResponsabilidadeIndeterminada = ResponsabilidadeIndeterminada
            Me.ResponsabilidadeProprio = ResponsabilidadeProprio
            Me.ResponsabilidadeTerceiro = ResponsabilidadeTerceiro
            Me.SalaDeAula = SalaDeAula
            Me.SemDefInst = SemDefInst
            Me.SemFaltaVigil = SemFaltaVigil
            Me.SemPercNormal = SemPercNormal
            Me.SemPercPerigo = SemPercPerigo
            Me.SenVeiculoHab = SenVeiculoHab
            Me.Sozinho = Sozinho
            Me.Telefone = Telefone
            Me.TestemunhaAluno = TestemunhaAluno
            Me.TestemunhaOutro = TestemunhaOutro
            Me.TestemunhaProf = TestemunhaProf
            Me.TrajectoNormal = TrajectoNormal
            Me.TransgressaoTexto = TransgressaoTexto
            Me.Transgressoes = Transgressoes
            Me.Tronco = Tronco
            Me.Turma = Turma
            Me.VisitaEstudoExcursoes = VisitaEstudoExcursoes
            Me.Observacoes = Observacoes
            ' Once this last assignment runs, every property holds the value passed for it. String
            ' is immutable, so the caller cannot later change the text these properties refer to;
            ' it can only assign a new value through the setters.
            Me.OcorreuOutros = OcorreuOutros
        End Sub

    End Class
End Namespace
