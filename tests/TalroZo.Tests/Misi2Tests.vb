' Exercises the MISI staff export builders and a few neighbouring routines by building export DTOs
' in memory and reading back the XElements they return through VB XML axis properties. Exportacao
' and Funcionario assemble the inputs: a header with fixed school values and the lists under test,
' and staff records filled by reflection. The XML tests cover which staff and amounts are written,
' how a budget classification depends on the year, nil and optional elements, and the moment-zero
' root. The last tests cover the E360 enrolment messages and the updater's database guard.
Imports System.Reflection
Imports System.Xml.Linq
Imports TalroZo.DALDTOs
Imports TalroZo.E360

Public Class Misi2Tests

    ''' <summary>
    ''' Only the non-teaching list, budget lines, other amounts and observations vary between calls;
    ''' the teacher list is always a new empty list and the other lists are Nothing.
    ''' </summary>
    Private Shared Function Exportacao(Optional naoDocentes As List(Of DTOExpPessoalMISIFuncionario) = Nothing,
                                       Optional verbas As List(Of DTOExpPessoalMISIBalancete) = Nothing,
                                       Optional outros As List(Of DTOExpPessoalMISIOutrosMontantes) = Nothing,
                                       Optional observacoes As String = "") As DTOExpPessoalMISI
        Return New DTOExpPessoalMISI(1, "123456", "", "2023/2024", 2024, 3, "500000000", "Ana", "ana@escola.pt", "", "", observacoes,
                                     Nothing, New List(Of DTOExpPessoalMISIFuncionario), naoDocentes, Nothing, verbas, outros)
    End Function

    ''' <summary>
    ''' A staff record through its full constructor, every argument at its type's default (empty lists
    ''' and texts), then the few fields the builders need.
    ''' </summary>
    Private Shared Function Funcionario(nome As String) As DTOExpPessoalMISIFuncionario
        ' The constructor with the most parameters is taken so that every field goes through the
        ' full constructor; First throws if the type exposes no public constructor.
        Dim ctor = GetType(DTOExpPessoalMISIFuncionario).GetConstructors().OrderByDescending(Function(c) c.GetParameters().Length).First()
        Dim args = ctor.GetParameters().Select(Function(p) As Object
                                                   ' String is tested first because it is a reference
                                                   ' type; generic types such as List(Of T) get a new
                                                   ' empty instance, other value types their default
                                                   ' (0, False), and anything else Nothing.
                                                   If p.ParameterType Is GetType(String) Then Return ""
                                                   If p.ParameterType.IsGenericType Then Return Activator.CreateInstance(p.ParameterType)
                                                   If p.ParameterType.IsValueType Then Return Activator.CreateInstance(p.ParameterType)
                                                   Return Nothing
                                               End Function).ToArray()
        Dim f = CType(ctor.Invoke(args), DTOExpPessoalMISIFuncionario)
        f.Nome_Funcionario = nome
        f.Data_Nascimento = "1990-05-04"
        f.Exportar_Funcionario = True
        Return f
    End Function

    <Fact>
    Public Sub TheNonTeachingStaffAreWrittenByTheTeacherLayoutAsNaoDocente()
        Dim d = Exportacao(naoDocentes:=New List(Of DTOExpPessoalMISIFuncionario) From {Funcionario("Rui"), Funcionario("Eva")})
        ' Turning off Eva's export flag is why the result below holds a single element, Rui's.
        d.Pessoal_NaoDocente(1).Exportar_Funcionario = False

        Dim l = InfoPessoalNDocente.XMLPessoal_NDocente_2014(d)

        Assert.Single(l)
        Assert.Equal("NaoDocente", l(0).Name.LocalName)
        Assert.Equal("Rui", l(0).<Identificacao>.<Nome>.Value)
        ' The header's own teacher list is not touched.
        Assert.Empty(d.Pessoal_Docente)
    End Sub

    <Fact>
    Public Sub BudgetLinesTakeAlinea00ForClass010308Before2020AndKeepItFrom2020()
        Dim verbas As New List(Of DTOExpPessoalMISIBalancete) From {New DTOExpPessoalMISIBalancete(1, "010308", "A0", "00", "Subsídio", 10, 5, 1234.5)}
        Dim d = Exportacao(verbas:=verbas)

        ' The second argument is the year: for 2019 the alinea A0 is replaced by 00, giving 010308
        ' + 00 + 00 = 0103080000, while for 2020 it is kept, giving 010308A000.
        Dim antes = InfoFinanceira.XMLPessoal_Financeira_2022(d, 2019)(0).<Rubrica>.First()
        Dim depois = InfoFinanceira.XMLPessoal_Financeira_2022(d, 2020)(0).<Rubrica>.First()

        Assert.Equal("0103080000", antes.@Classificacao)
        Assert.Equal("010308A000", depois.@Classificacao)
        Assert.Equal("1234.5", depois.<LiquidarMes>.Value)
    End Sub

    <Fact>
    Public Sub OnlyThe2022LayoutWritesTheOtherAmountsAndARecordWithoutNIFHasNoNIF()
        ' The first record has NIF 0 and FFinanc 3110, and its expected output has no NIF
        ' attribute and FFinanc 311; the second keeps its NIF 123456789.
        Dim outros As New List(Of DTOExpPessoalMISIOutrosMontantes) From {New DTOExpPessoalMISIOutrosMontantes(0, "3110", "010101", "Campo30", 12.34), New DTOExpPessoalMISIOutrosMontantes(123456789, "311", "010101", "", 1)}
        Dim d = Exportacao(verbas:=New List(Of DTOExpPessoalMISIBalancete), outros:=outros)

        Assert.DoesNotContain(InfoFinanceira.XMLPessoal_Financeira_2014(d), Function(x) x.Name.LocalName = "OutrosMontantesRequisitados")
        Dim montantes = InfoFinanceira.XMLPessoal_Financeira_2022(d, 2024).Single(Function(x) x.Name.LocalName = "OutrosMontantesRequisitados").<Montante>.ToList()
        Assert.Equal(2, montantes.Count)
        Assert.Null(montantes(0).Attribute("NIF"))
        Assert.Equal("311", montantes(0).@FFinanc)
        Assert.Equal("123456789", montantes(1).@NIF)
    End Sub

    <Fact>
    Public Sub TheExtractionWritesAnEmptyPhoneOrFaxAsNil()
        ' The phone argument is a single space and still counts as empty, so Telefone carries
        ' xsi:nil=true while the fax keeps its number.
        Dim x = EscolaBasico.Extracao(New Date(2024, 3, 1), "Ana", "ana@escola.pt", " ", "219999999", "Inovar 1.0")

        Dim xsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
        Assert.Equal("true", x.<Responsavel>.<Telefone>.First().Attribute(xsi + "nil").Value)
        Assert.Equal("219999999", x.<Responsavel>.<Fax>.Value)
        Assert.Equal("Inovar 1.0", x.<Software>.Value)
    End Sub

    <Fact>
    Public Sub TheMomentZeroRootHasNoClasses()
        Dim extracao = EscolaBasico.Extracao(Date.Today, "", "", "", "", "")
        ' Root takes three element lists and Root_0M two; with empty lists Root still writes a
        ' Turmas element, whereas the moment-zero root writes none and sets Momento to 0.
        Dim r = EscolaBasico.Root("123456", "2023/2024", 1, extracao, New List(Of XElement), New List(Of XElement), New List(Of XElement))
        Dim r0 = EscolaBasico.Root_0M("123456", "2023/2024", 0, extracao, New List(Of XElement), New List(Of XElement))

        Assert.NotNull(r.<Turmas>.FirstOrDefault())
        Assert.Null(r0.<Turmas>.FirstOrDefault())
        Assert.Equal("0", r0.@Momento)
    End Sub

    <Fact>
    Public Sub TheStaffSchoolPartWritesObservationsOnlyWhenThereAreAny()
        Dim sem = InfoEscola.XMLPessoal_Escola(Exportacao(), "1.0")
        ' Observacoes appears only for a non-empty text; the software version is written inside
        ' Extracao.
        Dim com = InfoEscola.XMLPessoal_Escola(Exportacao(observacoes:="Mês com acertos"), "1.0")

        Assert.DoesNotContain(sem, Function(x) x.Name.LocalName = "Observacoes")
        Assert.Equal("Mês com acertos", com.Single(Function(x) x.Name.LocalName = "Observacoes").Value)
        Assert.Equal("1.0", sem.Single(Function(x) x.Name.LocalName = "Extracao").<Software>.Value)
    End Sub

    <Fact>
    Public Sub E360EnrolmentsAreReportedForTheApplicationAndTheClaimWithoutWritingWhenNotSaving()
        Dim fichas As New AlunosLoader.E360
        fichas.alunos.Add(New AlunosLoader.AlunoE360 With {.DocIdentificacao = "12345678", .IDMatricula = 7, .IDTurma = 3})

        ' The one student has enrolment 7 in class 3; with application 11 and claim 22 given, one
        ' message comes back for each, with the saving flag False.
        Dim l = AlunosLoader.UpdateInfoMatriculaAluno(0, 11, 22, 0, fichas, 2024, False, "ImportacaoDadosE360_AUXILIO_V2")

        Assert.Equal({"- Candidatura 11: matrícula 7, turma 3", "- Sinistro 22: matrícula 7, turma 3"}, l.ToArray())
    End Sub

    <Fact>
    Public Sub AStudentWithoutEnrolmentInE360IsReportedAndNoStudentGivesNoMessage()
        Dim fichas As New AlunosLoader.E360
        fichas.alunos.Add(New AlunosLoader.AlunoE360 With {.DocIdentificacao = "12345678"})

        ' A student without IDMatricula yields one no-enrolment message for 2024; claim 0 adds no
        ' claim line, and an empty E360 gives no message.
        Assert.Equal({"- Doc. 12345678: sem matrícula em 2024"}, AlunosLoader.UpdateInfoMatriculaAluno(0, 11, 0, 0, fichas, 2024, True, "ws").ToArray())
        Assert.Empty(AlunosLoader.UpdateInfoMatriculaAluno(0, 11, 0, 0, New AlunosLoader.E360, 2024, True, "ws"))
    End Sub

    <Fact>
    Public Sub TheUpdaterRefusesADatabaseOutsideItsList()
        ' The updater's only allowed database is GLOBAL_, so preparing updates for SIGE must raise
        ' ArgumentException.
        Dim u As New GLOBAL_.BDsUpdater(1, New MilaLia.Core.Shared.BdItem() {MilaLia.Core.Shared.BdItem.GLOBAL_})
        Assert.Throws(Of ArgumentException)(Sub() u.PrepareUpdates(MilaLia.Core.Shared.BdItem.SIGE))
    End Sub

End Class
