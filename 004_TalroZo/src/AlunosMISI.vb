Imports <xmlns:xsi="http://www.w3.org/2001/XMLSchema-instance">
Imports TalroZo.DALDTOs

''' <summary>
''' The students of the MISI student file (GeraFicheiro): one Aluno element per student of the lists
''' handed, in the order handed, built with AlunoPrivado's pieces (Raiz_Privado, Contacto_Privado_2021,
''' Pai_Privado) from DTODadosAlunoMISI's fields; the school part holds the student's class (the class a
''' grouped class is exported under, as TurmasMISI.DadosTurmas writes only that one) and, outside moment
''' zero, the grades and absences of the enrolment (the dictionaries are keyed by IDMatricula, as
''' ExportacaoMISIService builds them); a Dec.-Lei 357 student's school part is AlunoPrivado's. Rests on GeraFicheiro's calls and the DTOs; the identity number
''' is written in BI Tipo, as GeraFicheiro.ConstruirErros reads it back. The callers name it Aluno; it is named
''' after its neighbour TurmasMISI, as a root-level Aluno would hide the Aluno classes other files import.
''' </summary>
Public Module AlunosMISI

    ''' <summary>
    ''' Writes the students in a fixed order: basic, secondary, EFA, vocational, adult, then
    ''' Dec.-Lei 357. Each group is paired with its own grades, absences and grouped-class map.
    ''' </summary>
    Function DadosAlunos(IDEscola As Integer, AnoLectivo As Integer, Momento As Integer, DataInicioAnoLectivo As DateTime, DataFimAnoLectivo As DateTime, DataMaxima As String,
                         ListaAlunosBasico As List(Of DTODadosAlunoMISI), ListaAlunosSecundario As List(Of DTODadosAlunoMISI), ListaAlunosEFA As List(Of DTODadosAlunoMISI), ListaAlunosProfissional As List(Of DTODadosAlunoMISI), ListaAlunosRecorrente As List(Of DTODadosAlunoMISI),
                         ListaClassificacoesBasico As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaClassificacoesSecundario As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaClassificacoesProfissional As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), ListaClassificacoesRecorrente As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)),
                         ListaDisciplinasAlunosEFA As Dictionary(Of Integer, List(Of DTODisciplinaProfessorTurmaMISI)),
                         ListaFaltasBasico As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaFaltasSecundario As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaFaltasProfissional As Dictionary(Of Integer, List(Of DTOFaltasMISI)), ListaFaltasRecorrente As Dictionary(Of Integer, List(Of DTOFaltasMISI)),
                         ListaDeTurmasNormalMisi As Dictionary(Of Integer, List(Of String)), ListaDeTurmasProfMisi As Dictionary(Of Integer, List(Of String)),
                         ListaAlunosDecLei357 As List(Of DTODadosAlunoMISI), ListaDeTurmasRecoMISi As Dictionary(Of Integer, List(Of String))) As List(Of XElement)
        Dim L As New List(Of XElement)
        ' Basic and secondary students both resolve grouped classes through
        ' ListaDeTurmasNormalMisi.
        L.AddRange(Alunos(ListaAlunosBasico, ListaClassificacoesBasico, ListaFaltasBasico, Nothing, ListaDeTurmasNormalMisi, False, Momento, AnoLectivo, DataMaxima))
        L.AddRange(Alunos(ListaAlunosSecundario, ListaClassificacoesSecundario, ListaFaltasSecundario, Nothing, ListaDeTurmasNormalMisi, False, Momento, AnoLectivo, DataMaxima))
        ' EFA students get no grades, absences or class grouping, only their subject list, and
        ' each subject is written without a classification.
        L.AddRange(Alunos(ListaAlunosEFA, Nothing, Nothing, ListaDisciplinasAlunosEFA, Nothing, False, Momento, AnoLectivo, DataMaxima))
        L.AddRange(Alunos(ListaAlunosProfissional, ListaClassificacoesProfissional, ListaFaltasProfissional, Nothing, ListaDeTurmasProfMisi, False, Momento, AnoLectivo, DataMaxima))
        L.AddRange(Alunos(ListaAlunosRecorrente, ListaClassificacoesRecorrente, ListaFaltasRecorrente, Nothing, ListaDeTurmasRecoMISi, False, Momento, AnoLectivo, DataMaxima))
        ' Dec.-Lei 357 students get none of the dictionaries. The True flag hands their school
        ' part to AlunoPrivado instead of InformacaoEscolar.
        L.AddRange(Alunos(ListaAlunosDecLei357, Nothing, Nothing, Nothing, Nothing, True, Momento, AnoLectivo, DataMaxima))
        Return L
    End Function

    ''' <summary>
    ''' Moment zero: the enrolments only, with no grades, absences or class groupings.
    ''' </summary>
    Function DadosAlunos_0M(IDEscola As Integer, AnoLectivo As Integer, Momento As Integer, DataInicioAnoLectivo As DateTime, DataFimAnoLectivo As DateTime, DataMaxima As String,
                            ListaAlunosBasico As List(Of DTODadosAlunoMISI), ListaAlunosSecundario As List(Of DTODadosAlunoMISI), ListaAlunosProfissional As List(Of DTODadosAlunoMISI), ListaAlunosRecorrente As List(Of DTODadosAlunoMISI), ListaAlunosEFA As List(Of DTODadosAlunoMISI),
                            ListaAlunosDecLei357 As List(Of DTODadosAlunoMISI)) As List(Of XElement)
        ' At moment zero the order is basic, secondary, vocational, adult, then EFA, unlike
        ' DadosAlunos, where EFA comes third. A Nothing list adds no students.
        Dim L As New List(Of XElement)
        For Each Lista In {ListaAlunosBasico, ListaAlunosSecundario, ListaAlunosProfissional, ListaAlunosRecorrente, ListaAlunosEFA}
            L.AddRange(Alunos(Lista, Nothing, Nothing, Nothing, Nothing, False, Momento, AnoLectivo, DataMaxima))
        Next
        L.AddRange(Alunos(ListaAlunosDecLei357, Nothing, Nothing, Nothing, Nothing, True, Momento, AnoLectivo, DataMaxima))
        Return L
    End Function

    ''' <summary>
    ''' The course modality of a Dec.-Lei 357 enrolment, first in its InformacaoEscolar
    ''' (AlunoPrivado.MatriculaDecLei357, which writes a Dec.-Lei 357 student's school part).
    ''' </summary>
    Function RegularDecLei357(IDModalidade As Integer) As XElement
        ' The modality id is written as the element's text.
        Return <ModalidadeCurso><%= IDModalidade %></ModalidadeCurso>
    End Function

    ''' <summary>
    ''' Returns one Aluno element per student, in list order, and an empty list when the list is
    ''' Nothing.
    ''' </summary>
    Private Function Alunos(Lista As List(Of DTODadosAlunoMISI), Classificacoes As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), Faltas As Dictionary(Of Integer, List(Of DTOFaltasMISI)),
                            DisciplinasEFA As Dictionary(Of Integer, List(Of DTODisciplinaProfessorTurmaMISI)), TurmasAgrupadas As Dictionary(Of Integer, List(Of String)), DecLei357 As Boolean,
                            Momento As Integer, AnoLectivo As Integer, DataMaxima As String) As List(Of XElement)
        Dim L As New List(Of XElement)
        If Lista Is Nothing Then Return L
        For Each A As DTODadosAlunoMISI In Lista
            Dim Pai As XElement = Nothing
            ' A deceased or absent parent stays Nothing, and that Nothing is what Raiz_Privado
            ' receives for that parent.
            If Not A.PaiFalecidoOuAusente Then Pai = AlunoPrivado.Pai_Privado(A.NaturalidadePai, A.NacionalidadePai, A.FormacaoAcademicaPai, A.ProfissaoPai, A.SituacaoEmpregoPai)
            Dim Mae As XElement = Nothing
            If Not A.MaeFalecidaOuAusente Then
                Mae = AlunoPrivado.Pai_Privado(A.NaturalidadeMae, A.NacionalidadeMae, A.FormacaoAcademicaMae, A.ProfissaoMae, A.SituacaoEmpregoMae)
                ' The mother's element is built with the same builder as the father's and then
                ' renamed, so the two share one layout.
                Mae.Name = "Mae"
            End If
            ' The guardian element is built for every student, even when some of its codes are
            ' empty.
            Dim EE As XElement = <EncarregadoEducacao>
                                     <Parentesco><%= A.CodParentescoEE %></Parentesco>
                                     <Naturalidade><%= A.CodNaturalidadeEE %></Naturalidade>
                                     <Nacionalidade><%= A.CodNacionalidadeEE %></Nacionalidade>
                                     <FormacaoAcademica><%= A.CodFormacaoEE %></FormacaoAcademica>
                                     <Profissao><%= A.CodProfissaoEE %></Profissao>
                                     <SituacaoEmprego><%= A.CodSituacaoProfissionalEE %></SituacaoEmprego>
                                 </EncarregadoEducacao>

            ' For Dec.-Lei 357 students, IDTurma is passed as the modality and DataMaxima fills
            ' both date arguments. Any grades or absences given for them are not read.
            L.Add(AlunoPrivado.Raiz_Privado(Identificacao(A),
                                            AlunoPrivado.Contacto_Privado_2021(A.Residencia, A.CodigoPostal, A.Telefone, A.Email, A.CodConcelho),
                                            Pai, Mae, EE,
                                            If(DecLei357, AlunoPrivado.InformacaoEscolarDecLei357(Momento, AnoLectivo, A.IDMatricula, A.IDTurma, A.CodigoTurma, DataMaxima, DataMaxima),
                                               InformacaoEscolar(A, Lista, Classificacoes, Faltas, DisciplinasEFA, TurmasAgrupadas)),
                                            Extras(A)))
        Next
        Return L
    End Function

    ''' <summary>
    ''' As the staff file's Identificacao_2021: type 1 gets the BI check digit, type 5 the citizen
    ''' card's control part.
    ''' </summary>
    Private Function Identificacao(A As DTODadosAlunoMISI) As XElement
        ' Document types other than 1 and 5 get no check digits, and their number is kept as
        ' given.
        Dim Dig As String = ""
        Dim num As String = A.NumeroDocIdentificacao
        If A.TipoDocIdentificacao = 1 Then
            Dig = InfoPessoalDocente.DaDigitoBI(A.NumeroDocIdentificacao).ToString
        ElseIf A.TipoDocIdentificacao = 5 Then
            Dim LC As List(Of String) = InfoPessoalDocente.DaControloCC(A.NumeroDocIdentificacao)
            ' DaControloCC's list gives the number from its last entry and the control digits from
            ' its first.
            num = LC.Last
            Dig = LC.First
        End If
        Dim Nascimento As String = ""
        ' A birth date that does not parse leaves DataNascimento empty instead of failing the
        ' export.
        If IsDate(A.DataNascimento) Then Nascimento = UtilXml.FormataData(GLOBAL_.UtilService.CDateMinha(A.DataNascimento))
        ' The number has its spaces removed and is cut to 32 characters. For example, "12 345 678"
        ' is written as "12345678".
        Return <Identificacao>
                   <Nome><%= A.Nome %></Nome>
                   <BI Tipo=<%= A.TipoDocIdentificacao %> DigitosControlo=<%= Dig %>><%= Mid(Replace(num, " ", ""), 1, 32) %></BI>
                   <DataNascimento><%= Nascimento %></DataNascimento>
                   <Nacionalidade><%= A.Nacionalidade %></Nacionalidade>
                   <Naturalidade><%= A.Naturalidade %></Naturalidade>
                   <Sexo><%= A.Sexo %></Sexo>
                   <NIF><%= A.NIF %></NIF>
                   <NISS><%= A.NISS %></NISS>
                   <NumeroProcesso><%= A.NumeroProcesso %></NumeroProcesso>
               </Identificacao>
    End Function

    ''' <summary>
    ''' Builds the school part. The class written may belong to another student in the same list,
    ''' and grades, absences and EFA subjects are looked up by the local IDMatricula.
    ''' </summary>
    Private Function InformacaoEscolar(A As DTODadosAlunoMISI, Lista As List(Of DTODadosAlunoMISI), Classificacoes As Dictionary(Of Integer, List(Of DTOClassificacoesMISI)), Faltas As Dictionary(Of Integer, List(Of DTOFaltasMISI)),
                                       DisciplinasEFA As Dictionary(Of Integer, List(Of DTODisciplinaProfessorTurmaMISI)), TurmasAgrupadas As Dictionary(Of Integer, List(Of String))) As XElement
        ' A grouped class is exported under its host class (the first entry of its list); its code is
        ' taken from a student of the host class, else the student's own code stays.
        Dim CodigoTurma As String = A.CodigoTurma
        If TurmasAgrupadas IsNot Nothing AndAlso TurmasAgrupadas.ContainsKey(A.IDTurma) AndAlso TurmasAgrupadas(A.IDTurma).Count > 0 Then
            ' The host class is looked for only among the students of this same list, by comparing
            ' the text of each IDTurma with the first grouped entry. For example, with the entry
            ' for class 31 being {"27", "31"}, a student of class 27 lends their code. If no
            ' student of class 27 is in the list, the student keeps their own code.
            Dim Anfitria = Lista.FirstOrDefault(Function(x) CStr(x.IDTurma) = TurmasAgrupadas(A.IDTurma)(0))
            If Anfitria IsNot Nothing Then CodigoTurma = Anfitria.CodigoTurma
        End If

        Dim xDisciplinas As New List(Of XElement)
        ' Grades are keyed by the local enrolment id, while the IDMatricula element further down
        ' writes IDMatriculaMISI.
        If Classificacoes IsNot Nothing AndAlso Classificacoes.ContainsKey(A.IDMatricula) Then
            For Each C As DTOClassificacoesMISI In Classificacoes(A.IDMatricula)
                xDisciplinas.Add(<Disciplina Codigo=<%= C.CodigoMISI %> Parametro=<%= C.ParametroMISI %>>
                                     <Classificacao><%= C.Classificacao %></Classificacao>
                                 </Disciplina>)
            Next
        End If
        ' EFA subjects go into the same Disciplinas list as the grades, but as empty elements with
        ' only a code and a parameter.
        If DisciplinasEFA IsNot Nothing AndAlso DisciplinasEFA.ContainsKey(A.IDMatricula) Then
            For Each D As DTODisciplinaProfessorTurmaMISI In DisciplinasEFA(A.IDMatricula)
                xDisciplinas.Add(<Disciplina Codigo=<%= D.CodigoDisciplina_MISI %> Parametro=<%= D.Parametro_Disciplina %>/>)
            Next
        End If
        Dim xFaltas As New List(Of XElement)
        ' One Falta per entry, with the discipline id and period as attributes and the unjustified
        ' and justified totals as children.
        If Faltas IsNot Nothing AndAlso Faltas.ContainsKey(A.IDMatricula) Then
            For Each F As DTOFaltasMISI In Faltas(A.IDMatricula)
                xFaltas.Add(<Falta Disciplina=<%= F.IDDisciplina %> Periodo=<%= F.Periodo %>>
                                <FaltasP><%= F.TotalFaltasP %></FaltasP>
                                <FaltasJ><%= F.TotalFaltasJ %></FaltasJ>
                            </Falta>)
            Next
        End If

        ' Empty subject and absence lists still produce empty Disciplinas and Faltas elements.
        ' Only one class is ever listed under InscricaoTurmas.
        Return <InformacaoEscolar>
                   <Escola><%= A.EscolaDeReferencia %></Escola>
                   <AnoEscolaridade><%= A.AnoTurma %></AnoEscolaridade>
                   <Nivel><%= A.NivelTurma %></Nivel>
                   <Curso><%= A.IDCursoMISI %></Curso>
                   <IDMatricula><%= A.IDMatriculaMISI %></IDMatricula>
                   <TrabEstudante><%= UtilXml.ConvertBooleanParaTexto(A.TrabalhadorEstudante) %></TrabEstudante>
                   <BeneficiarioSASE><%= A.CodigoEscalaoASE %></BeneficiarioSASE>
                   <NecessidadesEspeciais><%= UtilXml.ConvertBooleanParaTexto(A.NEE) %></NecessidadesEspeciais>
                   <CurriculoAlternativo><%= UtilXml.ConvertBooleanParaTexto(A.CurriculoAlternativo) %></CurriculoAlternativo>
                   <InscricaoTurmas>
                       <Turma><%= CodigoTurma %></Turma>
                   </InscricaoTurmas>
                   <Disciplinas><%= xDisciplinas %></Disciplinas>
                   <Faltas><%= xFaltas %></Faltas>
               </InformacaoEscolar>
    End Function

    ''' <summary>
    ''' Written for every student. The subsidy entity is an attribute and the subsidy number is the
    ''' text, and the booleans are converted to text by UtilXml.
    ''' </summary>
    Private Function Extras(A As DTODadosAlunoMISI) As XElement
        Return <Extras>
                   <Subsidio Entidade=<%= A.SubsidioEntidade %>><%= A.SubsidioNumero %></Subsidio>
                   <EscalaoAbonoFamilia><%= A.EscalaoAbonoFamilia %></EscalaoAbonoFamilia>
                   <TemComputador><%= UtilXml.ConvertBooleanParaTexto(A.TemComputador) %></TemComputador>
                   <TemInternet><%= UtilXml.ConvertBooleanParaTexto(A.TemInternet) %></TemInternet>
               </Extras>
    End Function

End Module
