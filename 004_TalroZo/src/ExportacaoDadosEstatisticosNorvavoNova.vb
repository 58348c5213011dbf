' Builds a per-student statistics export for one school year as CSV text, optionally zipped.
' GetCSV loads the data warehouse and starts from a fixed set of student, family and enrolment
' columns. It then adds one row per student in basic and secondary classes, creating per-subject
' grade, absence and teacher columns the first time each is needed. Student and teacher
' identifiers are written only as SHA-1 hex digests. The enum description tables are built once
' per call and shared by every row. GetEquivalenciasAvalsQualitativas builds the map of
' qualitative grades that callers pass into GetCSV or GetZip, where grade text is matched by its
' trimmed upper-case form.
Imports System.Security.Cryptography
Imports System.Text
Imports InovarDal
Imports DW
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Public Class ExportacaoDadosEstatisticosNorvavoNova

    ''' <summary>
    ''' Gathers every distinct non-numeric grade text for the given years, from the three per-period
    ''' columns of enrolment grades and from 'Avaliacao' values. It maps each trimmed upper-case
    ''' form to an upper-case representative. A null or empty year list returns an empty dictionary
    ''' without querying the database.
    ''' </summary>
    Public Shared Function GetEquivalenciasAvalsQualitativas(anosLetivos As List(Of Integer)) As Dictionary(Of String, String)
        Dim resultado As Dictionary(Of String, String)

        If anosLetivos Is Nothing OrElse Not anosLetivos.Any Then
            resultado = New Dictionary(Of String, String)
        Else
            Dim sqlTxt As String
            Dim equivalencias As New List(Of String)

            ' {0} is the period number, filled by the loop below so that the same text reads
            ' Nota1P, Nota2P and Nota3P. {1} is the year list. ISNUMERIC(...)=0 keeps only
            ' qualitative grades, and the isnull test drops null and empty cells.
            sqlTxt = "select distinct Nota{0}P from m_linhamatriculanotas " & _
                " join M_LinhaMatricula on FK_LinhaMatricula = PK_LinhaMatricula " & _
                " join m_matricula on fk_matricula = pk_matricula " & _
                " join m_turma on fk_turma = pk_turma " & _
                " where isnull(nota{0}p,'') <> '' and ISNUMERIC(nota{0}p)=0 and anolectivo in ({1}) "
            ' The year list is rendered once and reused inside the "in (...)" clause of all four
            ' queries.
            Dim anos As String = anosLetivos.ToCsv

            For p As Integer = 1 To 3
                Dim cmdTxt As String
                Dim lst As List(Of String)

                cmdTxt = String.Format(sqlTxt, p.ToString, anos)
                lst = SQL.Q(BdItem.Escola, cmdTxt, SQL.EmptyParam).ColumnAsList(Of String)()
                equivalencias.AddRange(lst)
            Next

            ' Applies the same non-empty, non-numeric filter to evaluation values, so both sources
            ' feed one combined list.
            sqlTxt = "select distinct valor from avaliacao join AvaliacaoNotas an on notaid = an.id where actividade='Avaliacao' and isnull(valor,'') <> '' and ISNUMERIC(valor)=0 and anolectivo in ({0});"
            Dim lista_avaliacao As List(Of String)
            lista_avaliacao = SQL.Q(BdItem.Escola, String.Format(sqlTxt, anos), SQL.EmptyParam).ColumnAsList(Of String)()
            equivalencias.AddRange(lista_avaliacao)

            ' Grouping by the trimmed upper-case text merges duplicates across both sources and
            ' across differences in case or spacing, so ToDictionary cannot meet a repeated key.
            ' The value is the first member upper-cased but not trimmed. For example, if " bom"
            ' comes before "BOM", the key "BOM" maps to " BOM".
            resultado = equivalencias.GroupBy(Function(x) Trim(x.ToUpper)).ToDictionary(Of String, String)(Function(x) x.Key, Function(z) z.First.ToUpper)
        End If


        Return resultado
    End Function

    ''' <summary>
    ''' Wraps the CSV from GetCSV in a single compressed entry named from the year and school code.
    ''' For example, 2023 and "123" give "Exportacao2023_123.csv".
    ''' </summary>
    Public Shared Function GetZip(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, equivalenciasNotas As Dictionary(Of String, String)) As Byte()
        Dim csv As String

        csv = GetCSV(anoLetivo, isAzores, nifEscola, codEscola, equivalenciasNotas)

        Return Zip.CompressString(String.Format("Exportacao{0}_{1}.csv", anoLetivo, codEscola), csv)
    End Function

    ''' <summary>
    ''' Returns Nothing when the warehouse cannot be loaded; otherwise returns the CSV of every
    ''' exported student row. Column order is the fixed list from GetDatatable, followed by subject
    ''' columns in the order they first occur.
    ''' </summary>
    Public Shared Function GetCSV(anoLetivo As Integer, isAzores As Boolean, nifEscola As String, codEscola As String, equivalenciasNotas As Dictionary(Of String, String)) As String
        Dim dataLoader As DataWareHouseV2.DataWareHouseLoaderV2
        Dim wh As WareHouse
        Dim ret As String

        dataLoader = New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, isAzores, nifEscola, Nothing)
        wh = dataLoader.GetWareHouse(True, False, False, False, False, False)
        If wh Is Nothing Then
            ret = Nothing
        Else
            Dim dt As DataTable

            dt = GetDatatable

            ' A null map is replaced by an empty one, so the lookups below simply leave grade text
            ' unchanged.
            If equivalenciasNotas Is Nothing Then equivalenciasNotas = New Dictionary(Of String, String)

            'nome do agrupamento
            Dim nomeAgrupamento As String
            nomeAgrupamento = TalroZoExtensions.StringToCSVCell(GetNomeAgrupamento(codEscola), " -")

            Dim ensinoNoturnoSupDisciplinasOficiais As HashSet(Of String)
            ' The keys have the form "tipoensino#nome#sigla", built by GetDisciplinasOficiais and
            ' checked in IsDisciplinaOficial. A HashSet keeps each per-subject check a single
            ' lookup.
            ensinoNoturnoSupDisciplinasOficiais = New HashSet(Of String)(GetDisciplinasOficiais)

            ' These lookup tables are built once, before the loops. The hab and situation maps are
            ' read with the plain indexer, which works because they are filled from Enum.GetValues
            ' and so contain every defined member.
            Dim habEnumDescricao As Dictionary(Of HabEnum, String) = GetDescricaoAllHabEnums()
            Dim situacaoMatriculaDescricao As Dictionary(Of RegistrationSituationEnum, String) = GetDescricaoAllSituacaoEnum()
            Dim faltasDescricao As Dictionary(Of AbsenceTypeEnum, String) = GetDescricaoTiposFaltasEnum()
            Dim descricaoSituacaoEmprego As Dictionary(Of Integer, String) = (New GLOBAL_.UtilService).Get_SituacaoEmprego() 'iddescricao, descricao
            Dim codProfDescricaoClasseProf As Dictionary(Of String, String) = GetClasseProfissaoByCodigoProfissao() 'codprof, descricao da classe 

            ' Only P1 to P3 get date ranges. Exam and other periods can still receive grade
            ' columns, but their absences are skipped by the ContainsKey check inside the period
            ' loop.
            Dim periodosDatas As Dictionary(Of PeriodsEnum, Tuple(Of DateTime, DateTime))
            periodosDatas = New Dictionary(Of PeriodsEnum, Tuple(Of DateTime, DateTime))
            periodosDatas.Add(PeriodsEnum.P1, Tuple.Create(wh.DataPeriodoInicio(PeriodsEnum.P1, TipoOrganizacao.Periodos), wh.DataPeriodoFim(PeriodsEnum.P1, TipoOrganizacao.Periodos)))
            periodosDatas.Add(PeriodsEnum.P2, Tuple.Create(wh.DataPeriodoInicio(PeriodsEnum.P2, TipoOrganizacao.Periodos), wh.DataPeriodoFim(PeriodsEnum.P2, TipoOrganizacao.Periodos)))
            periodosDatas.Add(PeriodsEnum.P3, Tuple.Create(wh.DataPeriodoInicio(PeriodsEnum.P3, TipoOrganizacao.Periodos), wh.DataPeriodoFim(PeriodsEnum.P3, TipoOrganizacao.Periodos)))

            ' Only Basico and Secundario classes are exported. Sorting by teaching type, then by
            ' year id, groups the output rows in that order.
            For Each c As Entities.Classe In wh.Turmas.Where(Function(x) x.TipoEnsino.IsIn(TipoEnsino.Basico, TipoEnsino.Secundario)).OrderBy(Function(x) x.TipoEnsino).ThenBy(Function(x) x.AnoID)
                ' Keeps only the class's official subjects. Secondary subjects always pass, and
                ' basic ones must appear in the official set.
                Dim disciplinas As IOrderedEnumerable(Of Entities.DisciplinaTurma) = c.Disciplinas.Where(Function(x) IsDisciplinaOficial(ensinoNoturnoSupDisciplinasOficiais, c.TipoEnsino, x)).OrderBy(Function(x) x.Ordem)

                ' A student belongs to this class only when the enrolment's class ID and teaching
                ' type both match.
                For Each ale As Entities.Student In wh.Students.Where(Function(x) x.Matricula.IDClasse = c.ID AndAlso x.Matricula.Tipo = c.TipoEnsino)
                    Dim dr As DataRow

                    dr = dt.NewRow

                    ''
                    '' colunas comuns
                    ''
                    dr("Ano Letivo") = anoLetivo
                    ' Each hash helper returns "" for missing input rather than the hash of an
                    ' empty string.
                    dr("HashNif") = GetHashNif(ale.Nif)
                    dr("HashDoc") = GetHashDocAluno(ale)
                    dr("HashNomeNascimento") = GetHashNomeNascimento(ale)
                    dr("Data Nascimento") = DateToString(ale.Nascimento)
                    ' Writes only the first character of the enum member's name.
                    dr("Sexo") = CStr(ale.Sexo.ToString.FirstOrDefault)
                    dr("Naturalidade") = TalroZoExtensions.StringToCSVCell(Trim(ale.Naturalidade), " -")
                    dr("Nacionalidade") = TalroZoExtensions.StringToCSVCell(Trim(ale.Nacionalidade), " -")
                    dr("Morada") = FormataMorada(ale.CP4, ale.CP3, ale.LocalidadeCP)
                    dr("Concelho de Residência") = TalroZoExtensions.StringToCSVCell(ale.ConcelhoResi, " -")
                    dr("Freguesia de Residência") = TalroZoExtensions.StringToCSVCell(ale.FreguesiaResi, " -")
                    ' A household size of zero or less is left blank.
                    dr("Tamanho Agregado Familiar") = If(ale.NElementosAgregado > 0, ale.NElementosAgregado, "")
                    dr("Agrupamento") = nomeAgrupamento
                    dr("Escola") = TalroZoExtensions.StringToCSVCell(c.Escola, " -")
                    dr("Curso") = TalroZoExtensions.StringToCSVCell(c.Curriculo, " -")
                    dr("Ano") = TalroZoExtensions.StringToCSVCell(c.Level.NomeReduzido, " -")
                    dr("Turma") = TalroZoExtensions.StringToCSVCell(c.Nome, " -")
                    dr("Ano na turma") = TalroZoExtensions.StringToCSVCell(ale.Matricula.Level.NomeReduzido, " -")
                    dr("Nível na turma") = TalroZoExtensions.StringToCSVCell(ale.Matricula.Level.NivelDeEnsino.Nome, " -")
                    dr("Tem Computador") = BoolToString(ale.Matricula.HasComputer)
                    dr("Tem Internet") = BoolToString(ale.Matricula.HasInternet)
                    dr("Escalão ASE") = FormataEscalaoASE(ale.Matricula.EscalaoAse)
                    dr("Escalão Abono Família") = TalroZoExtensions.StringToCSVCell(If(ale.Matricula.EscalaoAbonoFamilia > 0, CStr(ale.Matricula.EscalaoAbonoFamilia), ""), " -")
                    dr("Usa Transporte Escolar") = BoolToString(ale.Matricula.UsaTransporte)
                    dr("Ensino Articulado") = BoolToString(ale.Matricula.EnsinoArticulado)
                    dr("NEE") = BoolToString(ale.Matricula.NEE)
                    dr("AEC") = BoolToString(ale.Matricula.AEC)
                    dr("Reduz Turma") = BoolToString(ale.Matricula.ReduzTurma)
                    dr("PIEF") = BoolToString(ale.Matricula.PIEF)
                    dr("CEI") = BoolToString(ale.Matricula.CEI)
                    dr("Currículo Alternativo") = BoolToString(ale.Matricula.PCA)

                    ' Writes the short situation code; for example, Transferido becomes "MT".
                    dr("Situação") = situacaoMatriculaDescricao(ale.Matricula.Situation)
                    dr("Data Situação") = DateToString(ale.Matricula.SituationDate)
                    dr("Averbamento") = BoolToString(ale.Matricula.Aproved)

                    dr("Mãe CP4-CP3 Localidade") = FormataMorada(ale.Mae.CP4, ale.Mae.CP3, ale.Mae.LocalidadeCP)
                    dr("Mãe Nacionalidade") = TalroZoExtensions.StringToCSVCell(ale.Mae.Nacionalidade, " -")
                    dr("Mãe Naturalidade") = TalroZoExtensions.StringToCSVCell(ale.Mae.Naturalidade, " -")
                    dr("Mãe Data Nascimento") = DateToString(ale.Mae.Nascimento)
                    ' Try falls back to "" for an unknown profession code. The descriptions were
                    ' already passed through StringToCSVCell when the map was built, so they are
                    ' not processed again here.
                    dr("Mãe Área Profissional") = codProfDescricaoClasseProf.Try(ale.Mae.CodigoProfissao, "")
                    dr("Mãe Situação Emprego") = TalroZoExtensions.StringToCSVCell(descricaoSituacaoEmprego.Try(ale.Mae.IdSituacaoEmprego, ""), " -")
                    dr("Mãe Formação Académica") = habEnumDescricao(ale.Mae.Habilitacao)

                    dr("Pai CP4-CP3 Localidade") = FormataMorada(ale.Pai.CP4, ale.Pai.CP3, ale.Pai.LocalidadeCP)
                    dr("Pai Nacionalidade") = TalroZoExtensions.StringToCSVCell(ale.Pai.Nacionalidade, " -")
                    dr("Pai Naturalidade") = TalroZoExtensions.StringToCSVCell(ale.Pai.Naturalidade, " -")
                    dr("Pai Data Nascimento") = DateToString(ale.Pai.Nascimento)
                    dr("Pai Área Profissional") = codProfDescricaoClasseProf.Try(ale.Pai.CodigoProfissao, "")
                    dr("Pai Situação Emprego") = TalroZoExtensions.StringToCSVCell(descricaoSituacaoEmprego.Try(ale.Pai.IdSituacaoEmprego, ""), " -")
                    dr("Pai Formação Académica") = habEnumDescricao(ale.Pai.Habilitacao)

                    dr("EE Parentesco") = ale.EncEduParentesco
                    dr("EE CP4-CP3 Localidade") = FormataMorada(ale.EncEdu.CP4, ale.EncEdu.CP3, ale.EncEdu.LocalidadeCP)
                    dr("EE Nacionalidade") = TalroZoExtensions.StringToCSVCell(ale.EncEdu.Nacionalidade, " -")
                    dr("EE Naturalidade") = TalroZoExtensions.StringToCSVCell(ale.EncEdu.Naturalidade, " -")
                    dr("EE Data Nascimento") = DateToString(ale.EncEdu.Nascimento)
                    dr("EE Área Profissional") = codProfDescricaoClasseProf.Try(ale.EncEdu.CodigoProfissao, "")
                    dr("EE Situação Emprego") = TalroZoExtensions.StringToCSVCell(descricaoSituacaoEmprego.Try(ale.EncEdu.IdSituacaoEmprego, ""), " -")
                    dr("EE Formação Académica") = habEnumDescricao(ale.EncEdu.Habilitacao)


                    ''
                    '' colunas relativas a cada disciplina + faltas
                    ''

                    For Each d As Entities.DisciplinaTurma In disciplinas
                        Dim disc As Entities.MatriculaDisciplina

                        ' Finds the student's own record for this class subject by name,
                        ' abbreviation and option. Both options go through the same
                        ' IfZeroReturnEmpty call before they are compared.
                        disc = ale.Disciplinas.FirstOrDefault(Function(x) x.Nome = d.Nome AndAlso x.Sigla = d.Sigla AndAlso TalroZoExtensions.IfZeroReturnEmpty(x.OpcaoDisciplinar) _
                                                                = TalroZoExtensions.IfZeroReturnEmpty(d.OpcaoDisciplinar))


                        ' When the student has no matching record, that subject's cells stay empty
                        ' for this row.
                        If disc Is Nothing Then
                            'aluno + disciplina não foi enviado
                            Continue For
                        End If

                        Dim hasSomethingToExport As Boolean



                        hasSomethingToExport = False
                        ' Walks every PeriodsEnum member, so exam grades get columns too. Their
                        ' labels come from GetDescricaoPeriodo.
                        For Each p As PeriodsEnum In [Enum].GetValues(GetType(PeriodsEnum))
                            ''notas
                            Dim notaAval As Nota

                            notaAval = disc.Evaluations.FirstOrDefault(Function(x) x.Period = p AndAlso Not x.IsEmpty)

                            If notaAval IsNot Nothing Then
                                Dim descNota As String

                                descNota = notaAval.Classification
                                ' Grades are looked up by their trimmed upper-case text. For
                                ' example, "bom " becomes key "BOM" and is replaced by the mapped
                                ' value. Text with no entry, including numeric grades, is written
                                ' exactly as stored.
                                Dim idxTrim As String = Trim(descNota.ToUpper)

                                If equivalenciasNotas.ContainsKey(idxTrim) Then
                                    descNota = equivalenciasNotas(idxTrim)
                                End If

                                ' The column is created on first use, with a name like "Matemática
                                ' - 1ºP - Nota", after StringToCSVCell processing.
                                dr(GetColIndex(dt, disc.Nome, p, "Nota")) = descNota
                                hasSomethingToExport = True
                            End If

                            ''faltas
                            Dim faltas As IEnumerable(Of IGrouping(Of AbsenceTypeEnum, Falta))

                            ' Continue For here skips to the next period, after the grade for this
                            ' period has already been written.
                            If Not periodosDatas.ContainsKey(p) Then Continue For

                            Dim inicio_fim_periodo As Tuple(Of DateTime, DateTime)
                            inicio_fim_periodo = periodosDatas(p)

                            ' Counts only unjustified, justified and disciplinary absences whose
                            ' day falls in the period's date range, comparing date parts only.
                            ' Grouping by type gives one count per type.
                            faltas = disc.Faltas.Where(Function(x) x.Type.IsIn(AbsenceTypeEnum.NotDefined, AbsenceTypeEnum.Justified, AbsenceTypeEnum.Disciplinary) AndAlso x.Day.Date.IsBetween(inicio_fim_periodo.Item1.Date, inicio_fim_periodo.Item2.Date)).GroupBy(Function(x) x.Type)

                            For Each fGrp In faltas
                                Dim tipo As AbsenceTypeEnum
                                Dim qt As Integer

                                tipo = fGrp.Key
                                qt = fGrp.Count

                                If qt <= 0 Then Continue For

                                ' Produces a column such as "Matemática - 2ºP - Faltas
                                ' Justificadas".
                                dr(GetColIndex(dt, disc.Nome, p, "Faltas " & faltasDescricao(tipo))) = qt
                                hasSomethingToExport = True
                            Next
                        Next

                        '' docentes ID
                        If hasSomethingToExport Then
                            Dim cnt As Integer
                            cnt = 1
                            For Each prof In d.Teachers
                                dr(GetColIndex(dt, disc.Nome, "ID Docente " & cnt.ToString)) = GetHashNif(prof.NIF)
                                cnt += 1
                            Next
                        End If
                    Next

                    ' The row is added after all of its subject columns exist. Columns created
                    ' later hold DBNull in rows that were added earlier.
                    dt.Rows.Add(dr)

                Next
            Next

            ret = dt.ToCsv(True)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' A code that is not an integer makes TryParse leave 0, and that 0 is passed to the service.
    ''' </summary>
    Private Shared Function GetNomeAgrupamento(codEscola As String) As String
        Dim ret As String
        Dim xx As Integer

        xx = 0

        Integer.TryParse(codEscola, xx)

        ret = GLOBAL_.EscolaService.GetNomeAgrupamentoOuEscola(xx)

        Return ret
    End Function

    ''' <summary>
    ''' A blank value or "0" counts as having no NIF and yields "".
    ''' </summary>
    Private Shared Function GetHashNif(nif As String) As String
        Dim ret As String

        If String.IsNullOrWhiteSpace(nif) OrElse nif = "0" Then
            ret = ""
        Else
            ret = GetHash(nif)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' For the document type held in the named constant, only the first 8 characters are hashed, so
    ''' two documents sharing those characters produce the same hash. Every other type hashes the
    ''' full string. A blank document yields "".
    ''' </summary>
    Private Shared Function GetHashDocAluno(aluno As Entities.Student) As String
        Dim ret As String
        Const TP_DOC_CERTIDAO_NASCIMENTO_PORTUGUESA As Integer = 5

        If String.IsNullOrWhiteSpace(aluno.DocIdent) Then
            ret = String.Empty
        ElseIf aluno.IdTipoDocIdent = TP_DOC_CERTIDAO_NASCIMENTO_PORTUGUESA Then
            'CÓDIGO DE CERTIDÃO
            ret = GetHash(aluno.DocIdent.SafeSubstring(0, 8))
        Else
            ret = GetHash(aluno.DocIdent)
        End If

        Return ret
    End Function

    Private Shared Function GetHashNomeNascimento(aluno As Entities.Student) As String
        Dim ret As String

        If String.IsNullOrWhiteSpace(aluno.Nome) Then
            ret = ""
        Else
            Dim foo As String

            ' The name is lower-cased and stripped of spaces, then joined to the DateToString text
            ' with "_". For example, "Ana Silva" gives "anasilva_" followed by the date text. A
            ' missing birth date leaves only the trailing "_".
            foo = String.Format("{0}_{1}", aluno.Nome.ToLower.Replace(" ", ""), DateToString(aluno.Nascimento))
            ret = GetHash(foo)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Blank values, "sem escalão" and "&lt;s/d&gt;" (compared after ToLower) all become blank;
    ''' every other value passes through unchanged.
    ''' </summary>
    Private Shared Function FormataEscalaoASE(escalao As String) As String
        Dim ret As String

        If String.IsNullOrWhiteSpace(escalao) OrElse escalao.ToLower.IsIn("sem escalão", "<s/d>") Then
            ret = ""
        Else
            ret = escalao
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Builds the key "{disciplina} - {periodo label} - {tipo}" for per-period grade and absence
    ''' columns.
    ''' </summary>
    Private Shared Function GetColIndex(ByRef dt As DataTable, disciplina As String, periodo As PeriodsEnum, tipo As String) As Integer
        Dim key As String

        key = String.Format("{0} - {1} - {2}", disciplina, GetDescricaoPeriodo(periodo), tipo)

        Return GetColIndex(dt, key)
    End Function

    ''' <summary>
    ''' Builds the key "{disciplina} - {tipo}" for per-subject columns such as teacher IDs, which
    ''' have no period.
    ''' </summary>
    Private Shared Function GetColIndex(ByRef dt As DataTable, disciplina As String, tipo As String) As Integer
        Dim key As String

        key = String.Format("{0} - {1}", disciplina, tipo)

        Return GetColIndex(dt, key)
    End Function

    ''' <summary>
    ''' Find-or-create lookup. The key is normalised with StringToCSVCell before both the search and
    ''' the Add. This keeps repeated calls for the same subject and period on one column, instead of
    ''' trying to add a duplicate name.
    ''' </summary>
    Private Shared Function GetColIndex(ByRef dt As DataTable, key As String) As Integer
        Dim ret As Integer

        key = TalroZoExtensions.StringToCSVCell(key, " -")
        ret = dt.Columns.IndexOf(key)

        If ret < 0 Then
            dt.Columns.Add(key)
            ret = dt.Columns.IndexOf(key)
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Only the three absence types counted in GetCSV get labels; every other member maps to "".
    ''' </summary>
    Private Shared Function GetDescricaoTiposFaltasEnum() As Dictionary(Of DW.AbsenceTypeEnum, String)
        Dim dict As Dictionary(Of DW.AbsenceTypeEnum, String)

        dict = New Dictionary(Of DW.AbsenceTypeEnum, String)

        For Each x As DW.AbsenceTypeEnum In [Enum].GetValues(GetType(DW.AbsenceTypeEnum))
            Select Case x
                Case DW.AbsenceTypeEnum.Justified
                    dict(x) = "Justificadas"
                Case DW.AbsenceTypeEnum.NotDefined
                    dict(x) = "Injustificadas"
                Case DW.AbsenceTypeEnum.Disciplinary
                    dict(x) = "Disciplinares"
                Case Else
                    dict(x) = ""
            End Select
        Next

        Return dict
    End Function

    ''' <summary>
    ''' P0 and CP use their enum member names, and any unlisted period gets "".
    ''' </summary>
    Private Shared Function GetDescricaoPeriodo(periodo As PeriodsEnum) As String
        Select Case periodo
            Case PeriodsEnum.P1
                Return "1ºP"
            Case PeriodsEnum.P2
                Return "2ºP"
            Case PeriodsEnum.P3
                Return "3ºP"
            Case PeriodsEnum.E1
                Return "Exame"
            Case PeriodsEnum.E2
                Return "Exame 2"
            Case PeriodsEnum.P0, PeriodsEnum.CP
                Return periodo.ToString
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Filled from every defined member, so the indexer lookups in GetCSV always find a key.
    ''' </summary>
    Private Shared Function GetDescricaoAllHabEnums() As Dictionary(Of DW.HabEnum, String)
        Dim ret As Dictionary(Of DW.HabEnum, String)

        ret = New Dictionary(Of DW.HabEnum, String)

        For Each hab As DW.HabEnum In [Enum].GetValues(GetType(DW.HabEnum))
            ret(hab) = GetDescricaoHabEnum(hab)
        Next

        Return ret
    End Function

    Private Shared Function GetDescricaoHabEnum(hab As DW.HabEnum) As String
        Select Case hab
            ' These members are exported under their enum names; any member not listed falls
            ' through to String.Empty.
            Case HabEnum.C1, HabEnum.C2, HabEnum.C3, HabEnum.C4, HabEnum.None
                Return hab.ToString
            Case HabEnum.Basico
                Return "1.º ciclo"
            Case HabEnum.EnsinoTecnico
                Return "2.º ciclo"
            Case HabEnum.Profissional
                Return "3.º ciclo"
            Case HabEnum.Unknown
                Return "Desconhecida"
            Case HabEnum.PosGraduacao
                Return "Pós graduação"
            Case HabEnum.Secundario
                Return "Secundário"
            Case HabEnum.SemHabilitacoes
                Return "Sem habilitações"
        End Select

        Return String.Empty
    End Function

    Private Shared Function GetDescricaoAllSituacaoEnum() As Dictionary(Of DW.RegistrationSituationEnum, String)
        Dim ret As Dictionary(Of DW.RegistrationSituationEnum, String)

        ret = New Dictionary(Of DW.RegistrationSituationEnum, String)

        For Each sit As DW.RegistrationSituationEnum In [Enum].GetValues(GetType(DW.RegistrationSituationEnum))
            ret(sit) = GetDescricaoSituacaoEnum(sit)
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Maps each situation to the code written in the "Situação" column. NaoAdmitidoExame and any
    ''' unlisted member give "".
    ''' </summary>
    Private Shared Function GetDescricaoSituacaoEnum(sit As DW.RegistrationSituationEnum) As String
        Select Case sit
            Case RegistrationSituationEnum.Abandono
                Return "AB"
            Case RegistrationSituationEnum.Excluido
                Return "AE"
            Case RegistrationSituationEnum.MatriculaCondicional
                Return "AM"
            Case RegistrationSituationEnum.Anulado
                Return "AS"
            Case RegistrationSituationEnum.Transferido
                Return "MT"
            Case RegistrationSituationEnum.Desconhecida
                Return "F"
            Case RegistrationSituationEnum.Desistente
                Return "EF"
            Case RegistrationSituationEnum.EnsinoForaEstabelecimento
                Return "M"
            Case RegistrationSituationEnum.MatriculadoSemDisiciplinas
                Return "X"
            Case RegistrationSituationEnum.Reintegrado
                Return "TR"
            Case RegistrationSituationEnum.NaoAdmitidoExame
                Return ""
            Case Else
                Return String.Empty
        End Select
    End Function

    ''' <summary>
    ''' Maps each profession code to its class description, already passed through StringToCSVCell.
    ''' The indexer overwrites, so a repeated code keeps the last row's value, and a null code is
    ''' stored under "".
    ''' </summary>
    Private Shared Function GetClasseProfissaoByCodigoProfissao() As Dictionary(Of String, String)
        Dim ret As Dictionary(Of String, String)

        ret = New Dictionary(Of String, String)

        Dim dt As DataTable
        dt = DALMISI.DB.Select(DALMISI.Profissao_Misi.Columns.CodProf, DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao).
            From(DALMISI.Profissao_Misi.Schema).
            InnerJoin(DALMISI.ClasseProfissao_Misi.Pk_ClasseProfissaoMISIColumn, DALMISI.Profissao_Misi.Classe_IdColumn).
            ExecuteDataSet.Tables(0)

        For Each r As DataRow In dt.Rows
            ret(r.Try(Of String)(DALMISI.Profissao_Misi.Columns.CodProf, "")) = TalroZoExtensions.StringToCSVCell(r.Try(Of String)(DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao, ""), " -")
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Nothing (DateTime.MinValue) and any date in the year 1900 are both treated as missing and
    ''' written as "".
    ''' </summary>
    Private Shared Function DateToString(value As DateTime) As String
        Dim ret As String

        If value = Nothing OrElse value.Year = 1900 Then
            ret = ""
        Else
            ret = value.To_ddmmyyyy_ZeroPadded()
        End If

        Return ret
    End Function

    Private Shared Function BoolToString(value As Boolean) As String
        Return If(value, "Sim", "Não")
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As Entities.MatriculaDisciplina) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, d As Entities.DisciplinaTurma) As Boolean
        Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
    End Function

    ''' <summary>
    ''' Secondary subjects are always official. Other types must match
    ''' "{CInt(tipoEnsino)}#{nome}#{sigla}" exactly, so only types whose integer value is 1 can
    ''' match the "1#" keys from GetDisciplinasOficiais.
    ''' </summary>
    Private Shared Function IsDisciplinaOficial(disciplinasOficiais As HashSet(Of String), tipoEnsino As TipoEnsino, nome As String, sigla As String) As Boolean
        Dim ret As Boolean

        If tipoEnsino = TipoEnsino.Secundario Then
            ret = True
        Else
            ret = disciplinasOficiais.Contains(String.Format("{0}#{1}#{2}", CInt(tipoEnsino), nome, sigla))
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Reads the official subjects from the basic-education subject table as "1#NomeExtenso#Sigla".
    ''' When SubSistema.TemRegular() is false the list stays empty, and no non-secondary subject
    ''' counts as official.
    ''' </summary>
    Private Shared Function GetDisciplinasOficiais() As List(Of String)
        Dim ret As List(Of String)

        ret = New List(Of String)

        'Formato: 'tipoensino#nome#sigla'
        If SubSistema.TemRegular() Then
            Dim tmp As List(Of String)
            tmp = DALENSINOBASICO.DB.Select("'1#' +" & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & "+ '#' + " & DALENSINOBASICO.Disciplina.Columns.Sigla).
                From(DALENSINOBASICO.Disciplina.Schema).
                Where(DALENSINOBASICO.Disciplina.Columns.Oficial).IsEqualTo(1).
                ExecuteDataSet.Tables(0).ColumnAsList(Of String)

            If tmp.Any Then ret.AddRange(tmp)
        End If


        Return ret
    End Function

    ''' <summary>
    ''' With cp4 zero, only the locality is returned, without CSV processing. Otherwise cp3 is
    ''' padded to three digits; for example, 1000, 5 and "Lisboa" give "1000-005 Lisboa".
    ''' </summary>
    Private Shared Function FormataMorada(cp4 As Integer, cp3 As Integer, morada As String) As String
        Dim ret As String

        If cp4 = 0 Then
            ret = morada
        Else
            ret = TalroZoExtensions.StringToCSVCell(String.Format("{0}-{1} {2}", cp4, cp3.ToString.PadLeft(3, "0"c), morada), " -")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes with SHA-1 and writes each byte as two lowercase hex digits, giving a
    ''' 40-character string.
    ''' </summary>
    Private Shared Function GetHash(value As String) As String
        Using hasher = New SHA1Managed()
            Dim byteSource() As Byte
            Dim byteHash() As Byte
            Dim sb As StringBuilder

            byteSource = Encoding.UTF8.GetBytes(value)
            byteHash = hasher.ComputeHash(byteSource)

            sb = New StringBuilder()

            For i As Integer = 0 To byteHash.Length - 1
                sb.Append(byteHash(i).ToString("x2"))
            Next

            Return sb.ToString()
        End Using
    End Function

    Private Shared Function GetHash(value As Integer) As String
        Return GetHash(CStr(value))
    End Function

    ''' <summary>
    ''' The fixed leading columns. Each name must match a dr("...") assignment in GetCSV exactly,
    ''' because DataRow's string indexer throws for an unknown column. Subject columns are appended
    ''' later by GetColIndex.
    ''' </summary>
    Private Shared Function GetDatatable() As DataTable
        Dim dt As DataTable

        Dim colNames As List(Of String)

        colNames = New List(Of String) From {
         "Ano Letivo",
         "HashNif",
         "HashDoc",
         "HashNomeNascimento",
         "Data Nascimento",
         "Sexo",
         "Naturalidade",
         "Nacionalidade",
         "Morada",
         "Concelho de Residência",
         "Freguesia de Residência",
         "Tamanho Agregado Familiar",
         "Agrupamento",
         "Escola",
         "Curso",
         "Ano",
         "Turma",
         "Ano na turma",
         "Nível na turma",
         "Tem Computador",
         "Tem Internet",
         "Escalão ASE",
         "Escalão Abono Família",
         "Usa Transporte Escolar",
         "Ensino Articulado",
         "NEE",
         "AEC",
         "Reduz Turma",
         "PIEF",
         "CEI",
         "Currículo Alternativo",
         "Situação",
         "Data Situação",
         "Averbamento",
         "Mãe CP4-CP3 Localidade",
         "Mãe Nacionalidade",
         "Mãe Naturalidade",
         "Mãe Data Nascimento",
         "Mãe Área Profissional",
         "Mãe Situação Emprego",
         "Mãe Formação Académica",
         "Pai CP4-CP3 Localidade",
         "Pai Nacionalidade",
         "Pai Naturalidade",
         "Pai Data Nascimento",
         "Pai Área Profissional",
         "Pai Situação Emprego",
         "Pai Formação Académica",
         "EE Parentesco",
         "EE CP4-CP3 Localidade",
         "EE Nacionalidade",
         "EE Naturalidade",
         "EE Data Nascimento",
         "EE Área Profissional",
         "EE Situação Emprego",
         "EE Formação Académica"
        }

        dt = New DataTable

        For Each cn In colNames
            dt.Columns.Add(cn)
        Next

        Return dt
    End Function
End Class
