Imports TalroZo.ISIS
Imports TalroZo.GLOBAL_.UtilService
Imports System.Web
Imports System.Xml.Linq
Public Module TurmasMISI

    Private ServicoMISI As New GLOBAL_.MISIService



    ''' <summary>
    ''' Lista de Disciplinas/Professor associados a cada turma
    ''' </summary>
    ''' <param name="ListaTurmasBasico">Lista de Turmas de Básico ou Secundário diurno ou nocturno</param>
    Function DadosTurmas(IDEscola As Integer, AnoLectivo As Integer, ListaTurmasBasico As List(Of DALDTOs.DTOTurmaMISI), ListaTurmasSecundario As List(Of DALDTOs.DTOTurmaMISI), ListaTurmasProfissional As List(Of DALDTOs.DTOTurmaMISI), ListaTurmasRecorrente As List(Of DALDTOs.DTOTurmaMISI), ListaTurmasEFA As List(Of DALDTOs.DTOTurmaMISI), ListaTurmaAgrupadasMISI As Dictionary(Of Integer, List(Of String)), ListaTurmaAgrupadasMISI_Prof As Dictionary(Of Integer, List(Of String))) As List(Of XElement)
        ' Records are added in a fixed order: basic, secondary, professional, recurrent, then EFA.
        ' All five lists must be non-null, or Count and For Each throw.
        Dim DadosRelacoesTurmas As New List(Of XElement)

        'Percorre todas as turmas do nível básico que são suportada pela MISI
        For Each TurmaMISI In ListaTurmasBasico

            ' A class whose PK_Turma is a key of ListaTurmaAgrupadasMISI is a grouped member and
            ' gets no record of its own. Its subjects go into the host class, which is the class
            ' whose PK_Turma equals the first entry of that key's list.
            Dim TurmaMISIAgrupada As Boolean = ListaTurmaAgrupadasMISI.ContainsKey(TurmaMISI.PK_Turma)
            'OU Root node
            If TurmaMISIAgrupada = True Then

            Else

                ' Only basic classes with FK_Ano 9 or above get subjects. Below that, Disc_Prof
                ' stays Nothing, and RaizT sends the class with no Professor elements.
                Dim Disc_Prof As List(Of XElement) = Nothing
                'Turmas de 2º Ciclo em diante têm disciplinas
                If TurmaMISI.FK_Ano >= 9 Then

                    'Disciplinas agrupadas
                    Dim DisciplinasAgrupadas = TurmaMISI.Lista_Disciplinas

                    'Verificar se a turma está ou não que é agrupadora
                    For Each Key In ListaTurmaAgrupadasMISI.Keys
                        'Está
                        If CInt(ListaTurmaAgrupadasMISI(Key)(0)) = TurmaMISI.PK_Turma Then

                            'Join de disciplinas de turmas agrupadas
                            DisciplinasAgrupadas = JuntaDisciplinasDeTurmasAgrupadas(Key, DisciplinasAgrupadas, ListaTurmasBasico)

                        End If
                    Next

                    Disc_Prof = Disc_Professor(DisciplinasAgrupadas)

                End If

                ' NIF_DT must convert to Integer. Otherwise CInt throws InvalidCastException or
                ' OverflowException and no list is returned.
                DadosRelacoesTurmas.Add(RaizT(TurmaMISI.CodigoEscola_MISI, TurmaMISI.Codigo_Turma, CInt(TurmaMISI.NIF_DT), Disc_Prof))

            End If

        Next


        'Percorre todas as turmas do nível secundário que são suportada pela MISI
        For Each TurmaMISI In ListaTurmasSecundario

            ' Secondary classes get subjects at any FK_Ano. Grouped members are looked up only in
            ' ListaTurmasSecundario, so a member held in another list adds no subjects.
            Dim TurmaMISIAgrupada As Boolean = ListaTurmaAgrupadasMISI.ContainsKey(TurmaMISI.PK_Turma)
            'OU Root node
            If TurmaMISIAgrupada = True Then

            Else

                Dim Disc_Prof As List(Of XElement) = Nothing
                'Disciplinas agrupadas
                Dim DisciplinasAgrupadas = TurmaMISI.Lista_Disciplinas

                'Verificar se a turma está ou não que é agrupadora
                For Each Key In ListaTurmaAgrupadasMISI.Keys
                    'Está
                    If CInt(ListaTurmaAgrupadasMISI(Key)(0)) = TurmaMISI.PK_Turma Then

                        'Join de disciplinas de turmas agrupadas
                        DisciplinasAgrupadas = JuntaDisciplinasDeTurmasAgrupadas(Key, DisciplinasAgrupadas, ListaTurmasSecundario)

                    End If
                Next

                Disc_Prof = Disc_Professor(DisciplinasAgrupadas)

                DadosRelacoesTurmas.Add(RaizT(TurmaMISI.CodigoEscola_MISI, TurmaMISI.Codigo_Turma, CInt(TurmaMISI.NIF_DT), Disc_Prof))

            End If

        Next

        'Alterações consequentes da Integração MISI (DT Substituto)
        'Percorre todas as turmas do nível profissional que (serão) suportada(s) pela MISI.
        If ListaTurmasProfissional.Count > 0 Then
            ' Professional grouping is read from ListaTurmaAgrupadasMISI_Prof, not from the
            ' dictionary used for basic and secondary classes.
            For Each TurmaMISI In ListaTurmasProfissional
                'O agrupamento desta disciplina/tumra terá de ser aferida consoante o C.A. nesta passagem por parâmetro.
                Dim TurmaMISIAgrupada As Boolean = ListaTurmaAgrupadasMISI_Prof.ContainsKey(TurmaMISI.PK_Turma)
                'OU Root node
                If TurmaMISIAgrupada = True Then

                Else

                    Dim Disc_Prof As List(Of XElement) = Nothing
                    'Disciplinas agrupadas
                    Dim DisciplinasAgrupadas = TurmaMISI.Lista_Disciplinas

                    'Verificar se a turma está ou não que é agrupadora
                    For Each Key In ListaTurmaAgrupadasMISI_Prof.Keys
                        'Está
                        If CInt(ListaTurmaAgrupadasMISI_Prof(Key)(0)) = TurmaMISI.PK_Turma Then
                            'Join de disciplinas de turmas agrupadas
                            DisciplinasAgrupadas = JuntaDisciplinasDeTurmasAgrupadas(Key, DisciplinasAgrupadas, ListaTurmasProfissional)
                        End If
                    Next

                    Disc_Prof = Disc_Professor(DisciplinasAgrupadas)
                    DadosRelacoesTurmas.Add(RaizT(TurmaMISI.CodigoEscola_MISI, TurmaMISI.Codigo_Turma, CInt(TurmaMISI.NIF_DT), Disc_Prof))
                End If

            Next
        End If


        'Percorre todas as turmas dos Recorrentes que são suportadas.
        If ListaTurmasRecorrente.Count > 0 Then
            ' Recurrent and EFA classes are never grouped. Each class gets its own record with
            ' only its own subjects.
            For Each TurmaMISI In ListaTurmasRecorrente
                Dim Disc_Prof As List(Of XElement) = Disc_Professor(TurmaMISI.Lista_Disciplinas)
                DadosRelacoesTurmas.Add(RaizT(TurmaMISI.CodigoEscola_MISI, TurmaMISI.Codigo_Turma, CInt(TurmaMISI.NIF_DT), Disc_Prof))
            Next
        End If

        'Percorre todas as turmas dos EFA que não se encontram a 'Terminar' nas disciplinas.
        If ListaTurmasEFA.Count > 0 Then
            For Each TurmaMISI In ListaTurmasEFA
                Dim Disc_Prof As List(Of XElement) = Disc_Professor(TurmaMISI.Lista_Disciplinas)
                DadosRelacoesTurmas.Add(RaizT(TurmaMISI.CodigoEscola_MISI, TurmaMISI.Codigo_Turma, CInt(TurmaMISI.NIF_DT), Disc_Prof))
            Next
        End If

        Return DadosRelacoesTurmas

    End Function


    ''' <summary>
    ''' Child order is Escola, ID_Turma, DT_ou_PT, then one Professor element per subject.
    ''' </summary>
    Private Function RaizT(CodigoEscola As String, IDTurma As String, NIFDirectorTurma As Integer, Disciplinas As List(Of XElement)) As XElement

        Dim Turma As XElement = <Turma/>
        Turma.Add(<Escola><%= CodigoEscola %></Escola>)
        Turma.Add(<ID_Turma><%= IDTurma %></ID_Turma>)
        Turma.Add(<DT_ou_PT><%= NIFDirectorTurma %></DT_ou_PT>)

        ' XElement.Add ignores Nothing, so a Nothing list leaves the Turma element without
        ' subjects.
        Turma.Add(Disciplinas)

        Return Turma

    End Function

    ''' <summary>
    ''' Cria um elemento de Professor XElement
    ''' </summary>
    ''' <param name="Lista">Lista de disciplina que contem a informação do professor associado</param>
    Private Function Disc_Professor(Lista As List(Of DALDTOs.DTODisciplinaProfessorTurmaMISI)) As List(Of XElement)

        Dim Disc_Prof As New List(Of XElement)
        Dim Tabela As New DataTable
        Dim ListaCheckKeys As New List(Of String)
        Const Sim As String = "true"
        Dim e As New GLOBAL_.UtilService

        ''Create Datatable
        Tabela.Columns.Add("PKDisciplina", GetType(Integer))
        Tabela.Columns.Add("CodigoDisciplina", GetType(String))
        Tabela.Columns.Add("Parametro", GetType(String))
        Tabela.Columns.Add("NCProfessor", GetType(String))
        Tabela.Columns.Add("Tempos", GetType(Double))
        Tabela.Columns.Add("ProfessorExterno", GetType(Boolean))
        Tabela.AcceptChanges()

        'Populate Datatable
        For Each Dado In Lista
            'Existe informação de código de disciplina MISI associado?
            If Dado.CodigoDisciplina_MISI <> 0 Then
                ' Subjects with CodigoDisciplina_MISI 0 are dropped. A class whose subjects all
                ' have code 0 gets an empty list.
                Tabela.Rows.Add(Dado.PK_Disciplina, Dado.CodigoDisciplina_MISI, Dado.Parametro_Disciplina, Dado.NIF_Professor, Dado.Numero_Tempos, Dado.Professor_Externo)
            End If
        Next
        Tabela.AcceptChanges()

        ' This builds one Professor element per CodigoDisciplina and PKDisciplina pair, holding
        ' every teacher of that pair. For example, rows (100, 5, A), (100, 5, B) and (100, 6, C)
        ' give two elements: 100/5 with A and B, and 100/6 with C.
        For Each Linha As DataRow In Tabela.Rows
            Dim ElementosX As New List(Of XElement)

            'Keys já tratadas?
            If ListaCheckKeys.Contains(Linha("CodigoDisciplina") & "#" & Linha("PKDisciplina")) = False Then

                Dim Professor As XElement

                ' The filter collects all rows of the pair, including the current one, so each
                ' teacher appears once under its subject.
                Dim Rows = Tabela.Select("CodigoDisciplina = " & Linha("CodigoDisciplina") & " AND PKDisciplina = " & Linha("PKDisciplina") & "")
                For Each Row In Rows

                    Dim Prof As XElement = Nothing

                    'Existe Professor associado a esta Disciplina_MISI?
                    If CBool(Row("ProfessorExterno")) Then
                        Dim ProfExt As String = Sim
                        ' FormadorExterno is written only for external teachers. CInt rounds
                        ' Tempos half to even, so 2.5 gives 2 and 3.5 gives 4.
                        Prof = <ID_Professor NrTempos=<%= CInt(Row("Tempos")) %> FormadorExterno=<%= ProfExt %>><%= e.TryGetValue(Of Integer)(Row("NCProfessor"), 0) %></ID_Professor>
                    Else
                        Prof = <ID_Professor NrTempos=<%= CInt(Row("Tempos")) %>><%= e.TryGetValue(Of Integer)(Row("NCProfessor"), 0) %></ID_Professor>
                    End If
                    ElementosX.Add(Prof)
                Next

                'Desagrupa
                If Trim(Linha("Parametro")) = "" Then

                    ' A blank or whitespace-only Parametro produces a Disciplina element with no
                    ' Parametro attribute.
                    Dim A As New XElement("Professor", <Disciplina><%= CStr(Linha("CodigoDisciplina")) %></Disciplina>)
                    A.Add(ElementosX)
                    Professor = A

                Else

                    Dim A As New XElement("Professor", <Disciplina Parametro=<%= CStr(Linha("Parametro")) %>><%= CStr(Linha("CodigoDisciplina")) %></Disciplina>)
                    A.Add(ElementosX)
                    Professor = A

                End If

                Disc_Prof.Add(Professor)

            End If

            ' The '#' keeps pairs such as 12 and 3 apart from 1 and 23. Adding a key that is
            ' already present is harmless, because only Contains is checked.
            ListaCheckKeys.Add(Linha("CodigoDisciplina") & "#" & Linha("PKDisciplina"))

        Next

        Return Disc_Prof

    End Function

    ''' <summary>
    ''' Adiciona DTODisciplinaProfessorTurma à lista se estas não estavam contidas na inicialmente.
    ''' </summary>
    ''' <param name="LD">Lista de discplinas em que a turma se está a verificar/ I/O</param>
    ''' <param name="LT">Lista de turmas de onde serão retiradas as disciplinas a juntar à lista inicial</param>
    Private Function JuntaDisciplinasDeTurmasAgrupadas(IDTurmaAgrupada As Integer, LD As List(Of DALDTOs.DTODisciplinaProfessorTurmaMISI), LT As List(Of DALDTOs.DTOTurmaMISI)) As List(Of DALDTOs.DTODisciplinaProfessorTurmaMISI)

        'Encontrar Lista de disciplinas
        Dim TurmaAgrupada = LT.Find(Function(V) V.PK_Turma = IDTurmaAgrupada)

        ' If the grouped class is not in LT, LD is returned unchanged.
        If TurmaAgrupada IsNot Nothing Then

            'Verificar se esta(s) disciplina(s) já existe(m). Se não 'add'
            For Each D As DALDTOs.DTODisciplinaProfessorTurmaMISI In TurmaAgrupada.Lista_Disciplinas

                ' A subject counts as already present only when both PK_Disciplina and
                ' CodigoDisciplina_MISI match. This lets the same subject with a different code be
                ' added.
                Dim A = LD.Find(Function(V) V.PK_Disciplina = D.PK_Disciplina And V.CodigoDisciplina_MISI = D.CodigoDisciplina_MISI)
                If A Is Nothing Then
                    LD.Add(D)
                End If

            Next

        End If

        ' LD is changed in place and also returned.
        Return LD

    End Function


End Module
