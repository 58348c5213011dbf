Imports System.Security.Cryptography
Imports System.Text
Imports DW
Imports DW.Entities
Imports DWCalculos
Imports System.Data
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_

Partial Public Class ExportacaoGERE_Avaliacoes

#Region " Exports "

  ''' <summary>
  ''' Zips the evaluation CSV for one school year. The zip entry name comes from the year and the
  ''' school code, so 2023 and "123456" give "Exportacao2023_123456.csv". GetZipInscricoes builds
  ''' its entry name the same way, so both archives hold an entry with the same name and differ only
  ''' in content.
  ''' </summary>
  Public Shared Function GetZipAvaliacoes(ByVal anoLetivo As Integer, ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String) As Byte()
    ' Preparar o ficheiro a colocar no Zip.
    Dim ficheiro = String.Format("Exportacao{0}_{1}.csv", anoLetivo, codEscola)

    Return Zip.CompressString(ficheiro, GetCSVAvaliacoes(anoLetivo, isAzores, nifEscola, codEscola))
  End Function

  ''' <summary>
  ''' Works like GetZipAvaliacoes, but the CSV has one row per student and no discipline, period,
  ''' grade or absence columns.
  ''' </summary>
  Public Shared Function GetZipInscricoes(ByVal anoLetivo As Integer, ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String) As Byte()
    ' Preparar o ficheiro a colocar no Zip.
    Dim ficheiro = String.Format("Exportacao{0}_{1}.csv", anoLetivo, codEscola)

    Return Zip.CompressString(ficheiro, GetCSVInscricoes(anoLetivo, isAzores, nifEscola, codEscola))
  End Function
#End Region

#Region "Export Incricoes"
  ''' <summary>
  ''' Convenience overload that fixes isAzores to False and takes the NIF and school code from
  ''' DALIDENT.Escola(1).
  ''' </summary>
  Public Shared Function GetCSVInscricoes(ByVal anoLetivo As Integer) As String
    Dim esc As New DALIDENT.Escola(1)
    Return GetCSVInscricoes(anoLetivo, False, esc.Nif, esc.CodigoEscola)
  End Function

  ''' <summary>
  ''' Passing True to GetCSV has two effects: GetDatatableStructure leaves out the evaluation
  ''' columns, and GetAsDataTable adds exactly one row per exported student.
  ''' </summary>
  Public Shared Function GetCSVInscricoes(ByVal anoLetivo As Integer, ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String) As String
    Return GetCSV(anoLetivo, isAzores, nifEscola, codEscola, True)
  End Function

  Public Shared Function GetCSVInscricoes(ByVal anosLetivos As List(Of Integer), ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String) As String
    Return GetCSV(anosLetivos, isAzores, nifEscola, codEscola, True)
  End Function
#End Region

#Region "Export Avaliações"
  ''' <summary>
  ''' Like the single-year enrollments overload, this fixes isAzores to False and reads the school
  ''' from DALIDENT.Escola(1).
  ''' </summary>
  Public Shared Function GetCSVAvaliacoes(ByVal anoLetivo As Integer) As String
    Dim esc As New DALIDENT.Escola(1)
    Return GetCSVAvaliacoes(anoLetivo, False, esc.Nif, esc.CodigoEscola)
  End Function

  Public Shared Function GetCSVAvaliacoes(ByVal anoLetivo As Integer, ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String) As String
    ' Passing False asks for evaluation rows. Each row covers one student, one official discipline
    ' and one period, and is written only when that period has a grade or counted absences.
    Return GetCSV(anoLetivo, isAzores, nifEscola, codEscola, False)
  End Function

  Public Shared Function GetCSVAvaliacoes(ByVal anosLetivos As List(Of Integer), ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String) As String
    Return GetCSV(anosLetivos, isAzores, nifEscola, codEscola, False)
  End Function
#End Region

#Region "Generate DataTable"
  ''' <summary>
  ''' Builds one table per year and merges them into dtFinal. The first merge gives the empty
  ''' dtFinal its columns. Every year's table comes from GetDatatableStructure with the same flag,
  ''' so later rows line up under the same headers. Years whose warehouse cannot be loaded are
  ''' skipped. A null or empty list returns an empty string at once.
  ''' </summary>
  Public Shared Function GetCSV(ByVal anosLetivos As List(Of Integer), ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String, ByVal apenasInscricoes As Boolean) As String
    If anosLetivos Is Nothing OrElse Not anosLetivos.Any() Then Return String.Empty

    Dim dtFinal As New DataTable

    For Each anoLetivo In anosLetivos
      Dim dt = GetAsDataTable(anoLetivo, isAzores, nifEscola, codEscola, apenasInscricoes)
      If dt IsNot Nothing Then dtFinal.Merge(dt)
    Next
    Return dtFinal.ToCsv(True)

  End Function

  ''' <summary>
  ''' When the year has no warehouse, the result is an empty string rather than a CSV with only a
  ''' header.
  ''' </summary>
  Public Shared Function GetCSV(ByVal anoLetivo As Integer, ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String, ByVal apenasInscricoes As Boolean) As String

    Dim dt = GetAsDataTable(anoLetivo, isAzores, nifEscola, codEscola, apenasInscricoes)
    If (dt Is Nothing) Then Return String.Empty

    Return dt.ToCsv(True)

  End Function

  ''' <summary>
  ''' Loads the year's warehouse and builds every lookup table once. It then walks the selected
  ''' classes and their students to fill rows. It returns Nothing when the warehouse is not
  ''' available, which lets both GetCSV overloads treat that year as empty.
  ''' </summary>
  Public Shared Function GetAsDataTable(ByVal anoLetivo As Integer, ByVal isAzores As Boolean, ByVal nifEscola As String, ByVal codEscola As String, ByVal apenasInscricoes As Boolean) As DataTable

    Dim wh = New DataWareHouseV2.DataWareHouseLoaderV2(anoLetivo, isAzores, nifEscola, Nothing).GetWareHouse(True, False, False, False, False, False)

    If wh Is Nothing Then
      Return Nothing
    End If

    ' The column set depends on apenasInscricoes and must match the columns written below. Writing
    ' to a column name that was not created there throws.
    Dim dt = GetDatatableStructure(apenasInscricoes)

#Region " var + Helpers "

    ' A school code that is not numeric is looked up as 0 (see GetNomeAgrupamento).
    Dim escola = GetNomeAgrupamento(codEscola)
    Dim agrupamento = escola.StringToCSVCell(" -")

    ' Stored as a HashSet so the check made for each discipline in IsDisciplinaOficial is a key
    ' lookup.
    Dim dsOficiais = New HashSet(Of String)(GetDisciplinasOficiais())

    ' Descriptions for all enum values are computed once here. The row loop then only indexes
    ' dictionaries instead of switching on each value.
    Dim descAllHabEnums = GetDescricaoAllHabEnums()
    Dim descAllSitMat = GetDescricaoAllSituacaoEnum()
    Dim descTiposFaltas = GetDescricaoTiposFaltasEnum()
    Dim descSitEmprego = New UtilService().Get_SituacaoEmprego()

    Dim profissoes = GetClasseProfissaoByCodigoProfissao()

#Region " Periodos "
    ' Only the three term periods get date ranges. Other PeriodsEnum values have no entry, so no
    ' absences are counted for them further down.
    Dim intervalos = New Dictionary(Of PeriodsEnum, Tuple(Of DateTime, DateTime))
    intervalos.Add(PeriodsEnum.P1, Tuple.Create(wh.DataPeriodoInicio(PeriodsEnum.P1, TipoOrganizacao.Periodos), wh.DataPeriodoFim(PeriodsEnum.P1, TipoOrganizacao.Periodos)))
    intervalos.Add(PeriodsEnum.P2, Tuple.Create(wh.DataPeriodoInicio(PeriodsEnum.P2, TipoOrganizacao.Periodos), wh.DataPeriodoFim(PeriodsEnum.P2, TipoOrganizacao.Periodos)))
    intervalos.Add(PeriodsEnum.P3, Tuple.Create(wh.DataPeriodoInicio(PeriodsEnum.P3, TipoOrganizacao.Periodos), wh.DataPeriodoFim(PeriodsEnum.P3, TipoOrganizacao.Periodos)))
#End Region

    Dim utilSrv = New UtilService
    ' Ages are taken at two fixed dates in the start year of the school year. For example,
    ' anoLetivo 2023 gives 15/09/2023 and 31/12/2023.
    Dim dtIni15Set = New DateTime(anoLetivo, 9, 15)
    Dim dtFim31Dez = New DateTime(anoLetivo, 12, 31)

    ' Keys are trimmed nationality codes and values are their names; GetNacionalidade uses this
    ' table.
    Dim nacios = HashNacionalidades()

#End Region

    ' Only regular and professional classes are exported. They are ordered by teaching type and
    ' then AnoID, which fixes the row order of the CSV.
    For Each turma In wh.Turmas.Where(Function(x) x.TipoEnsino.IsIn(TipoEnsino.Regular, TipoEnsino.CursosProfissionais)).OrderBy(Function(x) x.TipoEnsino).ThenBy(Function(x) x.AnoID)
      ' Copies of the loop's values, used inside the lambdas below.
      Dim tmp_idTurma = turma.ID
      Dim tmp_tipoEnsino = turma.TipoEnsino
      ' This query is deferred, so it is evaluated again for each student of the class in the
      ' discipline loop.
      Dim disciplinas = turma.Disciplinas.Where(Function(x) IsDisciplinaOficial(dsOficiais, tmp_tipoEnsino, x)).OrderBy(Function(x) x.Ordem)

      ' A student belongs to the class only when both the enrollment's class ID and its teaching
      ' type match the class.
      For Each aluno In wh.Students.Where(Function(x) x.Matricula.IDClasse = tmp_idTurma AndAlso x.Matricula.Tipo = tmp_tipoEnsino)
        ' Holds the student, enrollment and family columns. In evaluation mode this row is never
        ' added itself; it only serves as the template copied into each discipline/period row.
        Dim dr = dt.NewRow

#Region " Aluno "

        dr("Ano Letivo") = anoLetivo
        dr("HashNif") = GetHashNif(CStr(aluno.Nif))
        dr("HashDoc") = GetHashDocAluno(aluno)
        dr("HashNomeNascimento") = GetHashNomeNascimento(aluno)
        dr("Idade 15 Set") = utilSrv.CalculaIdade(aluno.Nascimento, dtIni15Set)
        dr("Idade 31 Dez") = utilSrv.CalculaIdade(aluno.Nascimento, dtFim31Dez)
        ' Writes only the first character of the Sexo enum name.
        dr("Sexo") = CStr(aluno.Sexo.ToString.FirstOrDefault)
        dr("Naturalidade") = GetNacionalidade(aluno.Naturalidade, nacios)
        dr("Nacionalidade") = GetNacionalidade(aluno.Nacionalidade, nacios)
        dr("Morada") = FormataMorada(aluno.CP4, aluno.CP3, aluno.LocalidadeCP)
        dr("Concelho de Residência") = aluno.ConcelhoResi.StringToCSVCell(" -")
        dr("Freguesia de Residência") = aluno.FreguesiaResi.StringToCSVCell(" -")
        ' A household size of zero or less is written as an empty cell.
        dr("Tamanho Agregado Familiar") = If(aluno.NElementosAgregado > 0, aluno.NElementosAgregado, "")

#End Region

#Region "Matricula "

        dr("Agrupamento") = agrupamento
        dr("Escola") = turma.Escola.StringToCSVCell(" -")
        dr("Curso") = TrataCurso(turma.Curriculo).StringToCSVCell(" -")
        dr("Ano") = turma.Level.NomeReduzido.StringToCSVCell(" -")
        dr("Turma") = turma.Nome.StringToCSVCell(" -")
        dr("Ano na turma") = aluno.Matricula.Level.NomeReduzido.StringToCSVCell(" -")
        dr("Nível na turma") = aluno.Matricula.Level.NivelDeEnsino.Nome.StringToCSVCell(" -")
        dr("Tem Computador") = BoolToString(aluno.Matricula.HasComputer)
        dr("Tem Internet") = BoolToString(aluno.Matricula.HasInternet)
        dr("Escalão ASE") = FormataEscalaoASE(aluno.Matricula.EscalaoAse)
        ' Same rule as the household size: zero or less becomes empty, and the text is then
        ' formatted as a CSV cell.
        dr("Escalão Abono Família") = (If(aluno.Matricula.EscalaoAbonoFamilia > 0, CStr(aluno.Matricula.EscalaoAbonoFamilia), "")).StringToCSVCell(" -")
        dr("Usa Transporte Escolar") = BoolToString(aluno.Matricula.UsaTransporte)
        dr("Ensino Articulado") = BoolToString(aluno.Matricula.EnsinoArticulado)
        dr("NEE") = BoolToString(aluno.Matricula.NEE)
        dr("AEC") = BoolToString(aluno.Matricula.AEC)
        dr("Reduz Turma") = BoolToString(aluno.Matricula.ReduzTurma)
        dr("PIEF") = BoolToString(aluno.Matricula.PIEF)
        dr("CEI") = BoolToString(aluno.Matricula.CEI)
        dr("Currículo Alternativo") = BoolToString(aluno.Matricula.PCA)
        ' Indexes a dictionary built from every defined RegistrationSituationEnum value.
        ' Situations mapped to an empty code write an empty cell.
        dr("Situação") = descAllSitMat(aluno.Matricula.Situation)
        dr("Data Situação") = DateToString(aluno.Matricula.SituationDate)
        dr("Averbamento") = BoolToString(aluno.Matricula.Aproved)

#End Region

#Region " Família "

        ' Mother, father and guardian columns use the same helpers and reference dates as the
        ' student's own columns.
        dr("Mãe Idade 15 Set") = utilSrv.CalculaIdade(aluno.Mae.Nascimento, dtIni15Set)
        dr("Mãe Idade 31 Dez") = utilSrv.CalculaIdade(aluno.Mae.Nascimento, dtFim31Dez)
        dr("Mãe CP4-CP3 Localidade") = FormataMorada(aluno.Mae.CP4, aluno.Mae.CP3, aluno.Mae.LocalidadeCP)
        dr("Mãe Nacionalidade") = GetNacionalidade(aluno.Mae.Nacionalidade, nacios)
        dr("Mãe Naturalidade") = GetNacionalidade(aluno.Mae.Naturalidade, nacios)
        ' A profession code missing from the class lookup gives an empty cell.
        dr("Mãe Área Profissional") = profissoes.Try(aluno.Mae.CodigoProfissao, "")
        dr("Mãe Situação Emprego") = descSitEmprego.Try(aluno.Mae.IdSituacaoEmprego, "").StringToCSVCell(" -")
        dr("Mãe Formação Académica") = descAllHabEnums(aluno.Mae.Habilitacao)

        dr("Pai Idade 15 Set") = utilSrv.CalculaIdade(aluno.Pai.Nascimento, dtIni15Set)
        dr("Pai Idade 31 Dez") = utilSrv.CalculaIdade(aluno.Pai.Nascimento, dtFim31Dez)
        dr("Pai CP4-CP3 Localidade") = FormataMorada(aluno.Pai.CP4, aluno.Pai.CP3, aluno.Pai.LocalidadeCP)
        dr("Pai Nacionalidade") = GetNacionalidade(aluno.Pai.Nacionalidade, nacios)
        dr("Pai Naturalidade") = GetNacionalidade(aluno.Pai.Naturalidade, nacios)
        dr("Pai Área Profissional") = profissoes.Try(aluno.Pai.CodigoProfissao, "")
        dr("Pai Situação Emprego") = descSitEmprego.Try(aluno.Pai.IdSituacaoEmprego, "").StringToCSVCell(" -")
        dr("Pai Formação Académica") = descAllHabEnums(aluno.Pai.Habilitacao)

        dr("EE Idade 15 Set") = utilSrv.CalculaIdade(aluno.EncEdu.Nascimento, dtIni15Set)
        dr("EE Idade 31 Dez") = utilSrv.CalculaIdade(aluno.EncEdu.Nascimento, dtFim31Dez)
        dr("EE Parentesco") = aluno.EncEduParentesco
        dr("EE CP4-CP3 Localidade") = FormataMorada(aluno.EncEdu.CP4, aluno.EncEdu.CP3, aluno.EncEdu.LocalidadeCP)
        dr("EE Nacionalidade") = GetNacionalidade(aluno.EncEdu.Nacionalidade, nacios)
        dr("EE Naturalidade") = GetNacionalidade(aluno.EncEdu.Naturalidade, nacios)
        dr("EE Área Profissional") = profissoes.Try(aluno.EncEdu.CodigoProfissao, "")
        dr("EE Situação Emprego") = descSitEmprego.Try(aluno.EncEdu.IdSituacaoEmprego, "").StringToCSVCell(" -")
        dr("EE Formação Académica") = descAllHabEnums(aluno.EncEdu.Habilitacao)

#End Region

        ' Enrollment exports stop here, with one row per student.
        If apenasInscricoes Then
          dt.Rows.Add(dr)
          Continue For
        End If


#Region " Disciplinas "

        ' Iterates only the class's official disciplines, in their Ordem.
        For Each disciplinaTurma In disciplinas

          ' The student's own discipline is matched on name, acronym and option. Both options pass
          ' through IfZeroReturnEmpty, so they are compared in the same form. When nothing
          ' matches, the student gets no rows for that discipline.
          Dim matDisc = aluno.Disciplinas.FirstOrDefault(Function(x) x.Nome = disciplinaTurma.Nome AndAlso x.Sigla = disciplinaTurma.Sigla AndAlso x.OpcaoDisciplinar.IfZeroReturnEmpty = disciplinaTurma.OpcaoDisciplinar.IfZeroReturnEmpty)

          If matDisc Is Nothing Then Continue For

          Dim added = False

          ' Iterates every PeriodsEnum value, exams and annual/final included, not only the three
          ' terms.
          For Each periodo In [Enum].GetValues(GetType(PeriodsEnum))

            Dim tmp_periodo = CType(periodo, PeriodsEnum)
            ' Reset for each period. A row is kept only if this period contributes a grade or an
            ' absence count.
            added = False

            Dim drClassificacao = dt.NewRow
            ' Copying ItemArray carries all the student columns into the new row before the
            ' discipline-specific cells are set.
            drClassificacao.ItemArray = dr.ItemArray

            drClassificacao("Disciplina") = matDisc.Nome
            drClassificacao("Momento") = GetDescricaoPeriodo(tmp_periodo)

#Region " Classificação do Período "

            ' Takes the first non-empty evaluation of the period; any later ones are ignored.
            Dim nota = matDisc.Evaluations.FirstOrDefault(Function(x) x.Period = tmp_periodo AndAlso Not x.IsEmpty)
            If nota IsNot Nothing Then
              drClassificacao("Avaliação") = nota.Classification
              added = True
            End If

#End Region

#Region " Faltas do Período "

            ' Exam and other periods have no interval, so their rows appear only when a grade
            ' exists.
            If intervalos.ContainsKey(tmp_periodo) Then

              Dim tmp_intervalo = intervalos(tmp_periodo)
              ' Keeps justified, unjustified and disciplinary absences whose day, compared by date
              ' only, falls in the period's range, then groups them by type.
              Dim faltas = matDisc.Faltas.Where(Function(x) x.Type.IsIn(AbsenceTypeEnum.Injustificada, AbsenceTypeEnum.Justificada, AbsenceTypeEnum.Disciplinar) AndAlso (x.Day.Date).IsBetween(tmp_intervalo.Item1.Date, tmp_intervalo.Item2.Date)).GroupBy(Function(x) x.Type)

              For Each g In faltas
                Dim tmp_Type = g.Key
                Dim num = g.Count
                If num > 0 Then
                  ' descTiposFaltas turns the absence type into its column name. For example,
                  ' three justified absences in the 2nd term write 3 under "Justificadas" in the
                  ' "2ºP" row.
                  drClassificacao(descTiposFaltas(tmp_Type)) = num
                  added = True
                End If
              Next
            End If

#End Region

            ' For example, a discipline with only a 1st-term grade and no absences yields one row.
            ' Grades in two periods of two disciplines yield four rows.
            If added Then dt.Rows.Add(drClassificacao)

          Next

        Next

#End Region

      Next
    Next

    Return dt
  End Function

  ''' <summary>
  ''' Course names with or without the "DL Nº 21/2010/A" suffix collapse to one label. Any other
  ''' name passes through unchanged.
  ''' </summary>
  Private Shared Function TrataCurso(ByVal curso As String) As String

    If curso.IsIn("PRE", "PRE - DL Nº 21/2010/A") Then
      Return "Pré-Escolar"
    ElseIf curso.IsIn("1º Ciclo", "1º Ciclo - DL Nº 21/2010/A") Then
      Return "1º Ciclo Ensino Básico"
    ElseIf curso.IsIn("2º Ciclo", "2º Ciclo - DL Nº 21/2010/A") Then
      Return "2º Ciclo Ensino Básico"
    ElseIf curso.IsIn("3º Ciclo", "3º Ciclo - DL Nº 21/2010/A") Then
      Return "3º Ciclo Ensino Básico"
    Else
      Return curso
    End If

  End Function

  ''' <summary>
  ''' Tries the trimmed code first, then the raw one. A blank code gives an empty string. A code
  ''' found in neither form is returned as given, without CSV cell formatting.
  ''' </summary>
  Private Shared Function GetNacionalidade(ByVal sigla As String, ByVal nacios As Dictionary(Of String, String)) As String
    If String.IsNullOrWhiteSpace(sigla) Then Return ""

    Dim temp = Trim(sigla)

    If nacios.ContainsKey(temp) Then
      Return nacios(temp).StringToCSVCell(" -")
    ElseIf nacios.ContainsKey(sigla) Then
      Return nacios(sigla).StringToCSVCell(" -")
    End If
    Return sigla
  End Function

  ''' <summary>
  ''' TryParse leaves tmp at 0 when the code is not a number, so the service is then asked for 0.
  ''' </summary>
  Private Shared Function GetNomeAgrupamento(ByVal codEscola As String) As String
    Dim tmp = 0
    Int32.TryParse(codEscola, tmp)
    Return EscolaService.GetNomeAgrupamentoOuEscola(tmp)
  End Function
#End Region

#Region "UTILS"

  ''' <summary>
  ''' A blank NIF or "0" gives an empty cell instead of a hash. The caller passes the NIF through
  ''' CStr, so a numeric zero arrives here as "0".
  ''' </summary>
  Private Shared Function GetHashNif(ByVal nif As String) As String
    If String.IsNullOrWhiteSpace(nif) OrElse nif = "0" Then Return ""
    Return GetHash(nif)
  End Function

  ''' <summary>
  ''' For document type 5, only the first eight characters are hashed. Documents that differ only
  ''' after those characters therefore get the same hash.
  ''' </summary>
  Private Shared Function GetHashDocAluno(ByVal aluno As Student) As String

    If String.IsNullOrWhiteSpace(aluno.DocIdent) Then Return String.Empty

    Return If(aluno.IdTipoDocIdent = 5,
              GetHash(aluno.DocIdent.SafeSubstring(0, 8)), ' CDEU - retirar dig verificacao e letra
              GetHash(aluno.DocIdent))
  End Function

  ''' <summary>
  ''' For example, the name "Nome Exemplo" becomes "nomeexemplo", joined with "_" to the zero-padded
  ''' birth date. An unset birth date leaves "nomeexemplo_". Only spaces are removed, so accents
  ''' still change the hash.
  ''' </summary>
  Private Shared Function GetHashNomeNascimento(ByVal aluno As Student) As String
    If String.IsNullOrWhiteSpace(aluno.Nome) Then Return ""

    Dim tmp = String.Format("{0}_{1}", aluno.Nome.ToLower.Replace(" ", ""), DateToString(aluno.Nascimento))
    Return GetHash(tmp)
  End Function

  ''' <summary>
  ''' For example, "Escalão a" gives "A", while "sem escalão" and "&lt;s/d&gt;" in any case give "".
  ''' A value whose last character is not A, B or C is returned unchanged.
  ''' </summary>
  Private Shared Function FormataEscalaoASE(ByVal escalao As String) As String

    If String.IsNullOrWhiteSpace(escalao) OrElse escalao.ToLower.IsIn("sem escalão", "<s/d>") Then Return ""

    Dim letra = escalao.Last
    Dim tmp = letra.ToString.ToUpper
    If tmp.IsIn("A", "B", "C") Then Return tmp

    Return escalao
  End Function

  ''' <summary>
  ''' The values are column names from GetDatatableStructure. Other absence types map to "", but
  ''' GetAsDataTable only looks up the three types it filters, so that empty name is never used as a
  ''' column.
  ''' </summary>
  Private Shared Function GetDescricaoTiposFaltasEnum() As Dictionary(Of AbsenceTypeEnum, String)
    Dim result = New Dictionary(Of AbsenceTypeEnum, String)

    For Each value In [Enum].GetValues(GetType(AbsenceTypeEnum))
      Dim tmp = CType(value, AbsenceTypeEnum)

      Select Case tmp
        Case AbsenceTypeEnum.Justificada : result(tmp) = "Justificadas"
        Case AbsenceTypeEnum.Injustificada : result(tmp) = "Injustificadas"
        Case AbsenceTypeEnum.Disciplinar : result(tmp) = "Disciplinares"
        Case Else : result(tmp) = ""
      End Select
    Next

    Return result
  End Function

  ''' <summary>
  ''' Text for the Momento column. Anual and Final use their enum name, and any other value gives
  ''' "".
  ''' </summary>
  Private Shared Function GetDescricaoPeriodo(ByVal periodo As PeriodsEnum) As String
    Select Case periodo
      Case PeriodsEnum.P1 : Return "1ºP"
      Case PeriodsEnum.P2 : Return "2ºP"
      Case PeriodsEnum.P3 : Return "3ºP"
      Case PeriodsEnum.PE : Return "Exame"
      Case PeriodsEnum.PE2 : Return "Exame 2"
      Case PeriodsEnum.Anual, PeriodsEnum.Final : Return periodo.ToString
      Case Else : Return String.Empty
    End Select
  End Function

  ''' <summary>
  ''' Covers every defined HabEnum value, so indexing with any of them never misses.
  ''' </summary>
  Private Shared Function GetDescricaoAllHabEnums() As Dictionary(Of HabEnum, String)
    Dim result = New Dictionary(Of HabEnum, String)
    For Each value In [Enum].GetValues(GetType(HabEnum))
      Dim tmp = CType(value, HabEnum)
      result(tmp) = GetDescricaoHabEnum(tmp)
    Next
    Return result
  End Function

  ''' <summary>
  ''' Higher degrees and Outra are written with their enum name as it stands.
  ''' </summary>
  Private Shared Function GetDescricaoHabEnum(ByVal hab As HabEnum) As String
    Select Case hab
      Case HabEnum.Bacharelato, HabEnum.Doutoramento, HabEnum.Licenciatura, HabEnum.Mestrado, HabEnum.Outra : Return hab.ToString
      Case HabEnum.Basico1Ciclo : Return "1.º ciclo"
      Case HabEnum.Basico2Ciclo : Return "2.º ciclo"
      Case HabEnum.Basico3Ciclo : Return "3.º ciclo"
      Case HabEnum.Desconhecida : Return "Desconhecida"
      Case HabEnum.PosGraduacao : Return "Pós graduação"
      Case HabEnum.Secundario : Return "Secundário"
      Case HabEnum.SemHabilitacoes : Return "Sem habilitações"
      Case Else : Return String.Empty
    End Select
  End Function

  ''' <summary>
  ''' Same pattern as GetDescricaoAllHabEnums, applied to enrollment situations.
  ''' </summary>
  Private Shared Function GetDescricaoAllSituacaoEnum() As Dictionary(Of RegistrationSituationEnum, String)
    Dim result = New Dictionary(Of RegistrationSituationEnum, String)
    For Each value In [Enum].GetValues(GetType(RegistrationSituationEnum))
      Dim tmp = CType(value, RegistrationSituationEnum)
      result(tmp) = GetDescricaoSituacaoEnum(tmp)
    Next
    Return result
  End Function

  ''' <summary>
  ''' Returns short situation codes. Transfer enrollment, reactivation and replacement by another
  ''' enrollment give an empty code, as does any unlisted value.
  ''' </summary>
  Private Shared Function GetDescricaoSituacaoEnum(ByVal sit As RegistrationSituationEnum) As String
    Select Case sit
      Case RegistrationSituationEnum.Anulado : Return "AB"
      Case RegistrationSituationEnum.Aprovado : Return "AE"
      Case RegistrationSituationEnum.FrequentaAnoAnterior : Return "AM"
      Case RegistrationSituationEnum.AnuladoPorDespacho : Return "AS"
      Case RegistrationSituationEnum.MatriculadoObrigatorio : Return "MT"
      Case RegistrationSituationEnum.MatrFacultativo : Return "F"
      Case RegistrationSituationEnum.Reprovado : Return "EF"
      Case RegistrationSituationEnum.Matriculado : Return "M"
      Case RegistrationSituationEnum.Inválido : Return "X"
      Case RegistrationSituationEnum.Transferido : Return "TR"
      Case RegistrationSituationEnum.MatrículadoPorTransferência, RegistrationSituationEnum.Reativar, RegistrationSituationEnum.SubstituídoPorOutraMatrícula
        Return ""
      Case Else : Return String.Empty
    End Select
  End Function

  ''' <summary>
  ''' One query joins each profession to its class. The key is the profession code and the value is
  ''' the class name formatted as a CSV cell; when a code repeats, the last row read wins.
  ''' </summary>
  Private Shared Function GetClasseProfissaoByCodigoProfissao() As Dictionary(Of String, String)

    Dim result = New Dictionary(Of String, String)

    Dim dt = DALMISI.DB.Select(DALMISI.Profissao_Misi.Columns.CodProf, DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao).From(DALMISI.Profissao_Misi.Schema).InnerJoin(DALMISI.ClasseProfissao_Misi.Pk_ClasseProfissaoMISIColumn, DALMISI.Profissao_Misi.Classe_IdColumn).ExecuteDataSet().Tables(0)

    For Each row As DataRow In dt.Rows
      result(row.Try(Of String)(DALMISI.Profissao_Misi.Columns.CodProf, "")) = row.Try(Of String)(DALMISI.ClasseProfissao_Misi.Columns.Classe_Profissao, "").StringToCSVCell(" -")
    Next

    Return result
  End Function

  ''' <summary>
  ''' DateTime.MinValue and any date in 1900 are treated as unset and give an empty string.
  ''' </summary>
  Private Shared Function DateToString(ByVal value As DateTime) As String
    If value = DateTime.MinValue OrElse value.Year = 1900 Then Return ""
    Return value.To_ddmmyyyy_ZeroPadded
  End Function

  ''' <summary>
  ''' Writes yes/no flags as the Portuguese words used in every Boolean column of the export.
  ''' </summary>
  Private Shared Function BoolToString(ByVal value As Boolean) As String
    Return If(value, "Sim", "Não")
  End Function

  ''' <summary>
  ''' Both overloads reduce to name and acronym, so the enrollment's and the class's disciplines are
  ''' checked against the same key.
  ''' </summary>
  Private Shared Function IsDisciplinaOficial(ByVal disciplinasOficiais As HashSet(Of String), ByVal tipoEnsino As TipoEnsino, ByVal d As MatriculaDisciplina) As Boolean
    Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
  End Function

  Private Shared Function IsDisciplinaOficial(ByVal disciplinasOficiais As HashSet(Of String), ByVal tipoEnsino As TipoEnsino, ByVal d As DisciplinaTurma) As Boolean
    Return IsDisciplinaOficial(disciplinasOficiais, tipoEnsino, d.Nome, d.Sigla)
  End Function

  ''' <summary>
  ''' Professional courses accept every discipline. Other types need the key "{tipo}#{nome}#{sigla}"
  ''' with tipo as an integer; for example, type 1, "Matemática" and "MAT" give "1#Matemática#MAT".
  ''' </summary>
  Private Shared Function IsDisciplinaOficial(ByVal disciplinasOficiais As HashSet(Of String), ByVal tipoEnsino As TipoEnsino, ByVal nome As String, ByVal sigla As String) As Boolean
    If (tipoEnsino = TipoEnsino.CursosProfissionais) Then Return True
    Return disciplinasOficiais.Contains(String.Format("{0}#{1}#{2}", CInt(tipoEnsino), nome, sigla))
  End Function

  ''' <summary>
  ''' Builds keys in SQL as "1#" + NomeExtenso + "#" + Sigla for disciplines with Oficial = 1, so
  ''' only a TipoEnsino whose integer value is 1 can match them. When SubSistema.TemRegular() is
  ''' false, the list is empty and no discipline of a non-professional class counts as official.
  ''' </summary>
  Private Shared Function GetDisciplinasOficiais() As List(Of String)

    Dim result = New List(Of String)

#Region " Dicts: Disciplinas Oficiais "

    If SubSistema.TemRegular() Then
      Dim local = DALENSINOBASICO.DB.Select("'1#' +" & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & "+ '#' + " & DALENSINOBASICO.Disciplina.Columns.Sigla).From(DALENSINOBASICO.Disciplina.Schema).Where(DALENSINOBASICO.Disciplina.Columns.Oficial).IsEqualTo(1).ExecuteDataSet().Tables(0).ColumnAsList(Of String)()
      If local.Any() Then result.AddRange(local)
    End If

#End Region

    Return result

  End Function

  ''' <summary>
  ''' For example, cp4 4700, cp3 25 and "Localidade" give "4700-025 Localidade", with cp3
  ''' left-padded to three digits. A cp4 of 0 gives the locality alone. Either result is then
  ''' formatted as a CSV cell.
  ''' </summary>
  Private Shared Function FormataMorada(ByVal cp4 As Integer, ByVal cp3 As Integer, ByVal morada As String) As String
    If cp4 = 0 Then Return morada.StringToCSVCell(" -")
    Return String.Format("{0}-{1} {2}", cp4, cp3.ToString.PadLeft(3, "0"c), morada).StringToCSVCell(" -")
  End Function

  ''' <summary>
  ''' Computes SHA-1 over the UTF-8 bytes and writes it as 40 lowercase hex characters, two per byte
  ''' via "x2".
  ''' </summary>
  Private Shared Function GetHash(ByVal value As String) As String
    Using hash As SHA1Managed = New SHA1Managed()
      Dim data2 As Byte() = UTF8Encoding.UTF8.GetBytes(value)
      Dim result As Byte() = hash.ComputeHash(data2)

      Dim str As StringBuilder = New StringBuilder()
      For i As Integer = 0 To result.Length - 1
        str.Append(result(i).ToString("x2"))
      Next
      Return str.ToString
    End Using
  End Function

  Private Shared Function GetHash(ByVal value As Integer) As String
    Return GetHash(CStr(value))
  End Function

  ''' <summary>
  ''' Codes are trimmed on load so the trimmed lookup in GetNacionalidade finds them. Codes that
  ''' become equal after trimming keep the last row read.
  ''' </summary>
  Private Shared Function HashNacionalidades() As Dictionary(Of String, String)

    Dim result = New Dictionary(Of String, String)

#Region " Dicts: Sexo + Nacionalidades + Área Profissional "

    Dim dt = DALMISI.DB.Select(DALMISI.Nacionalidade_Misi.Columns.Sigla, DALMISI.Nacionalidade_Misi.Columns.Nacionalidade).From(DALMISI.Nacionalidade_Misi.Schema).ExecuteDataSet().Tables(0)
    For Each row As DataRow In dt.Rows
      result(Trim(row.Try("sigla"))) = row.Try("Nacionalidade")
    Next

#End Region

    Return result
  End Function

  ''' <summary>
  ''' Columns.Add(name) creates String columns, so the numbers written later are stored as text.
  ''' Column order is the CSV order, and the names must match exactly the strings GetAsDataTable
  ''' writes to.
  ''' </summary>
  Private Shared Function GetDatatableStructure(ByVal apenasInscricoes As Boolean) As DataTable
    Dim dt = New DataTable
#Region " Dt: Cols "

    dt.Columns.Add("Ano Letivo")

#Region " Aluno "

    dt.Columns.Add("HashNif")
    dt.Columns.Add("HashDoc")
    dt.Columns.Add("HashNomeNascimento")
    dt.Columns.Add("Idade 15 Set")
    dt.Columns.Add("Idade 31 Dez")
    dt.Columns.Add("Sexo")
    dt.Columns.Add("Naturalidade")
    dt.Columns.Add("Nacionalidade")
    dt.Columns.Add("Morada")
    dt.Columns.Add("Concelho de Residência")
    dt.Columns.Add("Freguesia de Residência")
    dt.Columns.Add("Tamanho Agregado Familiar")

#End Region

#Region " Matrícula "

    dt.Columns.Add("Agrupamento")
    dt.Columns.Add("Escola")
    dt.Columns.Add("Curso")
    dt.Columns.Add("Ano")
    dt.Columns.Add("Turma")
    dt.Columns.Add("Ano na turma")
    dt.Columns.Add("Nível na turma")
    dt.Columns.Add("Tem Computador")
    dt.Columns.Add("Tem Internet")
    dt.Columns.Add("Escalão ASE")
    dt.Columns.Add("Escalão Abono Família")
    dt.Columns.Add("Usa Transporte Escolar")
    dt.Columns.Add("Ensino Articulado")
    dt.Columns.Add("NEE")
    dt.Columns.Add("AEC")
    dt.Columns.Add("Reduz Turma")
    dt.Columns.Add("PIEF")
    dt.Columns.Add("CEI")
    dt.Columns.Add("Currículo Alternativo")
    dt.Columns.Add("Situação")
    dt.Columns.Add("Data Situação")
    dt.Columns.Add("Averbamento")

#End Region

#Region " Família "

    dt.Columns.Add("Mãe Idade 15 Set")
    dt.Columns.Add("Mãe Idade 31 Dez")
    dt.Columns.Add("Mãe CP4-CP3 Localidade")
    dt.Columns.Add("Mãe Nacionalidade")
    dt.Columns.Add("Mãe Naturalidade")
    dt.Columns.Add("Mãe Área Profissional")
    dt.Columns.Add("Mãe Situação Emprego")
    dt.Columns.Add("Mãe Formação Académica")

    dt.Columns.Add("Pai Idade 15 Set")
    dt.Columns.Add("Pai Idade 31 Dez")
    dt.Columns.Add("Pai CP4-CP3 Localidade")
    dt.Columns.Add("Pai Nacionalidade")
    dt.Columns.Add("Pai Naturalidade")
    dt.Columns.Add("Pai Área Profissional")
    dt.Columns.Add("Pai Situação Emprego")
    dt.Columns.Add("Pai Formação Académica")

    dt.Columns.Add("EE Idade 15 Set")
    dt.Columns.Add("EE Idade 31 Dez")
    dt.Columns.Add("EE Parentesco")
    dt.Columns.Add("EE CP4-CP3 Localidade")
    dt.Columns.Add("EE Nacionalidade")
    dt.Columns.Add("EE Naturalidade")
    dt.Columns.Add("EE Área Profissional")
    dt.Columns.Add("EE Situação Emprego")
    dt.Columns.Add("EE Formação Académica")

#End Region

#Region " Faltas e Avaliações "
    ' These columns exist only in evaluation mode. GetAsDataTable writes to them only after the
    ' early exit taken in enrollment mode.
    If Not apenasInscricoes Then
      dt.Columns.Add("Disciplina")
      dt.Columns.Add("Momento")
      dt.Columns.Add("Avaliação")
      dt.Columns.Add("Injustificadas")
      dt.Columns.Add("Justificadas")
      dt.Columns.Add("Disciplinares")
    End If
#End Region

#End Region

    Return dt
  End Function

#End Region

End Class
