' Reads enrolment, guardian, student, postcode, course and enrolment-renewal records through the
' data-access classes, and builds the marks table printed in secondary-school qualification
' reports. DaHabilitacoesParaImpressao drives the report. It asks GetLIstaDisciplinas for the
' course's candidate disciplines of the following school year, keyed as discipline#group#type. It
' then either filters that list against the chosen options or walks the disciplines the student
' holds and attaches the stored marks. GetLIstaDisciplinas draws on DaTodasDisciplinasCurso or on
' the shared sRMat service, and AlteraNomeDisciplina adds language-level suffixes to names; the
' remaining public functions are single lookups that don't touch this path.
Imports InovarDal
Imports TalroZo.DALDTOs

Namespace Consulta
Public Class ReportsService

    ''' <summary>
    ''' Shared by GetLIstaDisciplinas and DaHabilitacoesParaImpressao for the available-discipline
    ''' lists, the student's current disciplines and their ordering, and the renewal disciplines
    ''' whenever the 10ano service isn't picked.
    ''' </summary>
    Dim sRMat As New RenovaMatricula12anoService

#Region "Trazer coisas"

    ''' <summary>
    ''' Loads the record by its id through the class constructor and returns only its name text.
    ''' </summary>
    Public Function DaNomeParentesco(idparentesco As Integer) As String
        Dim query = New DALMISI.Parentesco_Misi(idparentesco)
        Return query.Parentesco
    End Function


    ''' <summary>
    ''' Looks the enrolment up by its primary-key column and returns the guardian foreign key stored
    ''' on it, the value DaEEaluno takes.
    ''' </summary>
    Public Function DaPkEE(pkmatricula As Integer) As Integer
        Dim query = New DALENSINOBASICO.Matricula(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, pkmatricula)
        Return query.Fk_EncarregadoEducacao
    End Function

    Public Function DaRegistoAluno(pkaluno As Integer) As DALIDENT.IdentAluno
        Return New DALIDENT.IdentAluno(pkaluno)
    End Function
    
    Public Function DaRegistoCP(pkCP As Integer) As DALMISI.T_Codigos_Postai
        Return New DALMISI.T_Codigos_Postai(pkCP)
    End Function

    ''' <summary>
    ''' Filters renewal records on both the enrolment key and the school year, so one enrolment
    ''' renewed in different years yields different records; ExecuteSingle maps one row to the typed
    ''' record. The three functions below run this same query against their own renewal tables.
    ''' </summary>
    Public Function DaRMaluno(pkmatricula As Integer, anolectivo As Integer) As DALENSINOBASICO.RenovacaoMatricula
        Dim rm As DALENSINOBASICO.RenovacaoMatricula
        rm = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.RenovacaoMatricula.Schema).Where(DALENSINOBASICO.RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkmatricula).And(DALENSINOBASICO.RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteSingle(Of DALENSINOBASICO.RenovacaoMatricula)()

        Return rm
    End Function

    Public Function DaRMaluno9ano(pkmatricula As Integer, anolectivo As Integer) As DALENSINOBASICO.RenovacaoMatricula9ano
        Dim rm As DALENSINOBASICO.RenovacaoMatricula9ano
        rm = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.RenovacaoMatricula9ano.Schema).Where(DALENSINOBASICO.RenovacaoMatricula9ano.Columns.Fk_Matricula).IsEqualTo(pkmatricula).And(DALENSINOBASICO.RenovacaoMatricula9ano.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteSingle(Of DALENSINOBASICO.RenovacaoMatricula9ano)()

        Return rm
    End Function

    Public Function DaRMSecundario10Aluno(pkmatricula As Integer, anolectivo As Integer) As DALENSINOBASICO.RenovacaoMatricula10ano
        Dim rm As DALENSINOBASICO.RenovacaoMatricula10ano
        rm = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.RenovacaoMatricula10ano.Schema).Where(DALENSINOBASICO.RenovacaoMatricula10ano.Columns.Fk_Matricula).IsEqualTo(pkmatricula).And(DALENSINOBASICO.RenovacaoMatricula10ano.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteSingle(Of DALENSINOBASICO.RenovacaoMatricula10ano)()

        Return rm
    End Function

    Public Function DaRMSecundario11_12Aluno(pkmatricula As Integer, anolectivo As Integer) As DALENSINOBASICO.RenovacaoMatricula12ano
        Dim rm As DALENSINOBASICO.RenovacaoMatricula12ano
        rm = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.RenovacaoMatricula12ano.Schema).Where(DALENSINOBASICO.RenovacaoMatricula12ano.Columns.Fk_Matricula).IsEqualTo(pkmatricula).And(DALENSINOBASICO.RenovacaoMatricula12ano.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteSingle(Of DALENSINOBASICO.RenovacaoMatricula12ano)()

        Return rm
    End Function

    Public Function DaEEaluno(fkEE As Integer) As DALIDENT.EncarregadoEducacao
        Return New DALIDENT.EncarregadoEducacao(fkEE)
    End Function

    Public Function DaNomeCurso(pkcurso As Integer) As String
        Dim query = New DALENSINOBASICO.Curso(DALENSINOBASICO.Curso.Columns.Pk_Curso, pkcurso)
        Return query.Nome
    End Function

#End Region

#Region "trazer coisas para relatorios"

#Region "trazer coisas para relatorios / habilitações"

    ''' <summary>
    ''' Returns a seven-column string table with one row per discipline and its marks from the
    ''' active qualification record. The first row's NovasDisciplina column holds the names of the
    ''' choices le, disc1, disc2 and disc3 found among the candidates, one per line. Those four
    ''' arguments use the candidate key form discipline#group#type, or discipline#group when fkano
    ''' is 13.
    ''' </summary>
    Public Function DaHabilitacoesParaImpressao(pkmatricula As Integer, anolectivo As Integer, fkano As Integer, fkcurso As Integer, fkaluno As Integer, pkRM As Integer, le As String, disc1 As String, disc2 As String, disc3 As String, mudarcurso As Boolean, mudarescola As Boolean) As DataTable

        Dim listaprocurar As New Dictionary(Of String, String)
        Dim listademudançasdodiario As New List(Of DTODisciplinaAlunoPossui)
        Dim nomediscipsfrequentadas As String = ""
        Dim listahabilitacoes As New List(Of DALIDENT.HabilitacoesSecundarioNota)
        Dim listanova As New Dictionary(Of String, String)
        Dim dt As New DataTable

        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("10Ano", GetType(String))
        dt.Columns.Add("11Ano", GetType(String))
        dt.Columns.Add("12Ano", GetType(String))
        dt.Columns.Add("Exame", GetType(String))
        dt.Columns.Add("Final", GetType(String))
        dt.Columns.Add("NovasDisciplina", GetType(String))

        ' Commits the bare schema so the early return below hands back a table with columns, no
        ' rows and no pending changes.
        dt.AcceptChanges()

        ' When mudarescola is set, no marks or discipline names are looked up at all.
        If mudarescola Then
            Return dt
        End If

        ' Only a qualification record whose Activo is non-zero counts; with none,
        ' listahabilitacoes stays empty and every mark cell below is left blank.
        Dim dh = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkaluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)()

        If dh IsNot Nothing AndAlso dh.Pk_HabilitacoesSecundario <> 0 Then
            'habilitacoes não e novo) depois termina aqui
            listahabilitacoes = New DALIDENT.HabilitacoesSecundarioNotaCollection().Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, dh.Pk_HabilitacoesSecundario).Load().GetList()
        End If

        ' listaprocurar was just created, so this always runs; candidates come from the next
        ' school year (anolectivo + 1), with the display name as the value.
        If listaprocurar.Count = 0 Then
            listaprocurar = GetLIstaDisciplinas(fkcurso, anolectivo + 1, fkano, mudarcurso)
        End If

        ' Same condition under which GetLIstaDisciplinas returns the whole course matrix instead
        ' of the available list.
        If fkano = 13 OrElse (fkano = 14 And mudarcurso) Then
            'mudou escola ou curso ou e ultimo secundario
            Dim controlo As New List(Of String)
            'parta 11 ano incluindo 11
            For Each item In listaprocurar
                ' Key parts: 0 is the discipline, 1 the option group, 2 the discipline type, so
                ' opc holds the type.
                Dim ver As String() = Split(item.Key, "#") '(fkd & "#" & fkg & "#" & fkt)
                Dim opc = ver(2)
                Dim disp = ver(0)
                Dim grupo = ver(1)

                Dim thiskey = ""

                ' For fkano 13 the match ignores the type. For example, key 7#25#2 gives thiskey
                ' 7#25, which matches le = 7#25.
                If fkano = 13 Then
                    thiskey = disp & "#" & grupo
                Else
                    thiskey = item.Key
                End If

                ' A candidate named in any of the four slots is collected for the NovasDisciplina
                ' text. controlo keeps only the first name per key, because two candidates that
                ' differ only in type share a discipline#group key under fkano 13, and a second
                ' listanova.Add would throw. Unchosen candidates get a name-only row unless their
                ' type is 2, 4 or 9.
                If le = thiskey OrElse disc1 = thiskey OrElse disc2 = thiskey OrElse disc3 = thiskey Then
                    'hip onde aparece ler
                    If Not controlo.Contains(thiskey) Then
                        'adiciona
                        listanova.Add(thiskey, item.Value)
                        controlo.Add(thiskey)
                    End If
                Else
                    'opt mantem se for para manter
                    If Not {2, 4, 9}.Contains(CInt(opc)) Then
                        'remove
                        dt.Rows.Add(item.Value, "", "", "", "", "", "")
                    End If
                End If

            Next
        Else
            ' Otherwise the table lists the disciplines the student already holds for this
            ' enrolment and course, in the order OrdenaDisciplinas gives.
            Dim lstdispespc = sRMat.GetDisciplinasQueAlunoPossui(pkmatricula, fkaluno, fkcurso)
            lstdispespc = sRMat.OrdenaDisciplinas(fkcurso, lstdispespc)


            ' With pkRM zero no renewal disciplines are loaded and the list stays empty, so no
            ' leftover candidate reaches listanova further down.
            If pkRM <> 0 AndAlso fkano = 14 Then
                ' confere as disciplinas do aluno
                Dim rms = New RenovaMatricula10anoService
                listademudançasdodiario = rms.GetDisciplinasRenovacaoMatricula(pkRM)
            ElseIf pkRM <> 0 Then
                listademudançasdodiario = sRMat.GetDisciplinasRenovacaoMatricula(pkRM)
            End If


            For Each dp As DTODisciplinaAlunoPossui In lstdispespc


                ' Removing each held discipline's key leaves in listaprocurar only the course
                ' candidates the student doesn't have yet.
                Dim idc As String = dp.Pk_Disciplina & "#" & dp.fkGrupoOpcaoDisciplinar & "#" & dp.fkTipoDisciplina
                If listaprocurar.ContainsKey(idc) Then
                    listaprocurar.Remove(idc)
                End If

                Dim disc = listademudançasdodiario.Find(Function(x) x.Pk_Disciplina = dp.Pk_Disciplina AndAlso x.fkGrupoOpcaoDisciplinar = dp.fkGrupoOpcaoDisciplinar AndAlso x.fkTipoDisciplina = dp.fkTipoDisciplina)

                ' Marks are matched on all three ids; a held discipline with no matching
                ' qualification line gets blank mark cells.
                Dim h = listahabilitacoes.Find(Function(x) x.Fk_Disciplina = dp.Pk_Disciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = dp.fkGrupoOpcaoDisciplinar AndAlso x.Fk_TipoDisciplina = dp.fkTipoDisciplina)
                Dim dez = ""
                Dim onze = ""
                Dim dozi = ""
                Dim exame = ""
                Dim final = ""

                If h IsNot Nothing Then
                    dez = h.Nota10Ano
                    onze = h.Nota11Ano
                    dozi = h.Nota12Ano
                    exame = h.NotaExame
                    final = h.NotaFinal

                End If


                dt.Rows.Add(dp.NomeExtenso, dez, onze, dozi, exame, final, "")

            Next
            'chegou aqui faltam 
            If listaprocurar.Count > 0 Then

                ' A leftover candidate is offered as a choice only if the renewal record lists it.
                ' Here listanova keys keep all three parts, so the four choices must be passed as
                ' full keys.
                For Each itemt As KeyValuePair(Of String, String) In listaprocurar
                    Dim fkt As String = Split(itemt.Key, "#")(2)
                    Dim fkd As String = Split(itemt.Key, "#")(0)
                    Dim fkg As String = Split(itemt.Key, "#")(1)

                    Dim dpp = listademudançasdodiario.Find(Function(x) x.Pk_Disciplina = CInt(fkd) AndAlso x.fkGrupoOpcaoDisciplinar = CInt(fkg) AndAlso x.fkTipoDisciplina = CInt(fkt))

                    If dpp IsNot Nothing Then
                        'disciplinas que não são atribuiveis ao aluno não entra na lista de descobrir
                        listanova.Add(itemt.Key, itemt.Value)
                    End If

                Next
            End If

        End If

        ' Names are joined in le, disc1, disc2, disc3 order, each followed by a line break; a
        ' choice not in listanova adds nothing, so the text can be empty.
        For Each chave In {le, disc1, disc2, disc3}
            nomediscipsfrequentadas += If(listanova.ContainsKey(chave), listanova(chave) & vbCrLf, "")
        Next

        ' The chosen names go only in column 6 (NovasDisciplina) of the first row; an otherwise
        ' empty table gets one blank row just to carry them.
        If dt.Rows.Count = 0 Then
            dt.Rows.Add("", "", "", "", "", "", nomediscipsfrequentadas)
        Else
            dt.Rows(0).Item(6) = nomediscipsfrequentadas
        End If
        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' Builds the candidate dictionary keyed discipline#group#type, with display names as values.
    ''' For fkano 13, or 14 with a course change, every matrix discipline is taken. Otherwise the
    ''' year's available list is filtered to types 2, 4, 5, 6, 9 and 12, using the 10ano list when
    ''' fkano is 14. Dictionary.Add throws if a source list repeats a key.
    ''' </summary>
    Private Function GetLIstaDisciplinas(pk_curso As Integer, anolectivo As Integer, fkano As Integer, mudarcurso As Boolean) As Dictionary(Of String, String)
        Dim listaprocurar = New Dictionary(Of String, String)
        Dim disciplinasdocurso As New List(Of DTODisciplinasDisponiveisCursoSecundario)

        Dim todas As Boolean = fkano = 13 OrElse (fkano = 14 AndAlso mudarcurso)

        If todas Then
            disciplinasdocurso = DaTodasDisciplinasCurso(pk_curso)
        Else
            If fkano = 14 Then
                disciplinasdocurso = sRMat.DaListaDisciplinasDisponiveis10ano(pk_curso, anolectivo)
            Else
                disciplinasdocurso = sRMat.DaListaDisciplinasDisponiveis(pk_curso, anolectivo)
            End If

        End If

        For Each tdi In disciplinasdocurso
            If todas Then
                Dim idc As String = ""
                Dim nome As String = tdi.NomeExtenso
                idc = tdi.Fk_Disciplina & "#" & tdi.Fk_GrupoOpcaoDisciplinar & "#" & tdi.Tipo

                AlteraNomeDisciplina(nome, tdi.Fk_GrupoOpcaoDisciplinar)

                listaprocurar.Add(idc, nome)

            Else
                If {2, 4, 5, 6, 9, 12}.Contains(tdi.Tipo) Then
                    Dim idc As String = ""
                    Dim nome As String = tdi.NomeExtenso
                    idc = tdi.Fk_Disciplina & "#" & tdi.Fk_GrupoOpcaoDisciplinar & "#" & tdi.Tipo
                    AlteraNomeDisciplina(nome, tdi.Fk_GrupoOpcaoDisciplinar)
                    listaprocurar.Add(idc, nome)
                End If
            End If
        Next

        Return listaprocurar
    End Function

    ''' <summary>
    ''' Takes nome ByRef so the caller's variable receives the suffix for option groups 25, 26 and
    ''' 43; any other group leaves the name unchanged.
    ''' </summary>
    Private Sub AlteraNomeDisciplina(ByRef nome As String, fkgod As Integer)
        Select Case fkgod
            Case 25 'Português  - L.E I
                nome += " - L.E. I"
            Case 26 ' Português -L.E II
                nome += " - L.E. II"
            Case 43 'Portugues -L.E III
                nome += " - L.E. III"

        End Select
    End Sub

    ''' <summary>
    ''' Joins the curricular matrix to course, type correspondence and discipline for one course,
    ''' dropping types 5, 6 and 12. Each row becomes a DTO of course, discipline, name, option group
    ''' and type. A matrix line with several type correspondences yields one DTO per type.
    ''' </summary>
    Private Function DaTodasDisciplinasCurso(pkcurso As Integer) As List(Of DTODisciplinasDisponiveisCursoSecundario)
        Dim lista As New List(Of DTODisciplinasDisponiveisCursoSecundario)

        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso,
                                                        DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                                                        DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                        DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                                                        DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina,
                                                        DALENSINOBASICO.Disciplina.Columns.NomeExtenso).From(DALENSINOBASICO.MatrizCurricular.Schema).
                                                                                                        InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                                                                                                        InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn,
                                                                                                                  DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                                                                                                        InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                                                                                        Where(DALENSINOBASICO.Curso.Columns.Pk_Curso).IsEqualTo(pkcurso).
                                                                                                        And(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).NotIn(5, 6, 12).
                                                                                                        ExecuteDataSet().Tables(0)

        For Each drw As DataRow In dt.Rows
            Dim fkmatrs As Integer = drw(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)
            Dim fkdisc As Integer = drw(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)
            Dim fktdisc As Integer = drw(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina)
            Dim nome As String = drw(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
            lista.Add(New DTODisciplinasDisponiveisCursoSecundario(pkcurso, fkdisc, nome, CInt(drw(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)), fktdisc))

        Next

        Return lista
    End Function

#End Region

#End Region

End Class
End Namespace
