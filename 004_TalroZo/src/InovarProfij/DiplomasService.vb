' Gathers everything needed to print a diploma for one qualification record, and holds the default
' print positions for each diploma field. DiplomaService reads the qualification and its course in
' one joined query, then loads the student's identity and the course's level. It turns the
' birthplace parish code into parish and municipality names through UtilService lookups and maps
' the course level type to a pair of level strings. It packs all of this into a
' DiplomaPrinterInfoAluno. DiplomaPrinterPositonsHelper keeps one FieldPositon per printed field,
' either supplied by the caller or taken from shared defaults.
Imports InovarDal
Imports TalroZo.GLOBAL_
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports NivelEnsino = InovarDal.DALMISI.NivelEnsino

Namespace InovarProfij
    Public Class DiplomaService

        ''' <summary>
        ''' One UtilService instance reused by GetInfoAlunoToDiploma for the parish code, district,
        ''' municipality and parish lookups.
        ''' </summary>
        Private sUtil As New UtilService

#Region "Identificação"
        ''' <summary>
        ''' Obtém Instancia de IdentAluno com base na chave primária
        ''' </summary>
        ''' <param name="idAluno">Chave primária</param>
        ''' <returns>IdentAluno</returns>
        Private Function GetIdentAluno(idAluno As Integer) As IdentAluno
            Return New IdentAluno(idAluno)
        End Function
#End Region

#Region "Ensino"

        ''' <summary>
        ''' Obtém Instancia de NivelEnsino com base na chave primária
        ''' </summary>
        ''' <param name="idNivel">Chave primária</param>
        ''' <returns>NivelEnsino</returns>
        Private Function GetNivel(idNivel As Integer) As NivelEnsino
            Return New NivelEnsino(idNivel)
        End Function

        ''' <summary>
        ''' Returns the level type in Key and the cycle in Value. For example, "190" gives ("2",
        ''' "3") and "170" gives ("1", "--").
        ''' </summary>
        Private Function GetNivelTipo(tipo As String) As KeyValuePair(Of String, String)
            ' "--" is what ends up on the diploma for any part a code leaves unset. An unlisted
            ' code such as "999" returns ("--", "--").
            Dim nivel As String = "--"
            Dim tipoNivel As String = "--"
            Select Case tipo
                Case "170"  ' 1 CICLO
                    tipoNivel = "1"
                Case "180"  ' 2 Ciclo
                    tipoNivel = "2"
                    nivel = "2"
                Case "190"  ' 3 Ciclo
                    tipoNivel = "2"
                    nivel = "3"
                Case "200"  ' Secundário
                    tipoNivel = "3"
            End Select
            Return New KeyValuePair(Of String, String)(tipoNivel, nivel)
        End Function
#End Region

        ''' <summary>
        ''' Verifica se a habilitação já tem data de conclusão
        ''' </summary>
        Public Function HasDataDeConclusao(idHabilitacao As Integer) As Boolean
            ' Filters on both a non-null DataDeConclusao and the primary key, so the result is
            ' false for a record without a date and for a key that matches nothing.
            Dim Habilitacao = DALENSINOBASICO.DB.Select().From(HabilitacoesProfij.Schema).Where(HabilitacoesProfij.Columns.DataDeConclusao).IsNotNull().And(HabilitacoesProfij.Columns.Pk_HabilitacoesProfij).IsEqualTo(idHabilitacao).ExecuteDataSet().Tables(0)
            Return Habilitacao.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Retorna IDCurso Associado a uma habilitação
        ''' </summary>
        Public Function GetIDCursoByIDHabilitacao(idHabilitacao As Integer) As Integer
            ' Each call loads the record again, so a caller that needs both the course and the
            ' student pays for two loads.
            Dim hab As New HabilitacoesProfij(idHabilitacao)
            Return hab.Fk_Curso
        End Function

        ''' <summary>
        ''' Retorna o ID do Aluno associado à habilitação
        ''' </summary>
        Public Function GetIDAlunoByIDHabilitacao(idHabilitacao As Integer) As Integer
            Dim hab As New HabilitacoesProfij(idHabilitacao)
            Return hab.Fk_Aluno
        End Function

        ''' <summary>
        ''' Obtem os dados necessários para preencher o diploma
        ''' </summary>
        Public Function GetInfoAlunoToDiploma(idHabilitacao As Integer, escola As String) As DiplomaPrinterInfoAluno
            'Api com arquivos de Identificação 
            Dim arquivos As Dictionary(Of Integer, String) = GetIdArquivoNomeArquivo()
            ' One query joins the qualification to its course, so course name, level and
            ' abbreviation come back in the same row as the qualification's grades, series, sheet
            ' and diploma number.
            Dim dt = DALENSINOBASICO.DB.Select(
                Curso.NomeColumn.QualifiedName,
                Curso.Columns.Fk_NivelEnsino,
                HabilitacoesProfij.Columns.DataDeConclusao,
                HabilitacoesProfij.Columns.Serie1,
                HabilitacoesProfij.Columns.Serie2,
                HabilitacoesProfij.Columns.Folha, HabilitacoesProfij.Columns.Media,
                Curso.Columns.Abreviatura,
                HabilitacoesProfij.Columns.NumeroDiploma,
                HabilitacoesProfij.Columns.Fk_Aluno
            ).From(HabilitacoesProfij.Schema).
            InnerJoin(Curso.Pk_CursoColumn, HabilitacoesProfij.Fk_CursoColumn).
            Where(HabilitacoesProfij.Columns.Pk_HabilitacoesProfij).
            IsEqualTo(idHabilitacao).ExecuteDataSet().Tables(0)
            ' Only the first row is used, since the filter is on the qualification's primary key.
            Dim row As DataRow = dt.AsEnumerable().ElementAtOrDefault(0)

            ' row.Try falls back to the given default (0 here), which then feeds GetIdentAluno.
            Dim idAluno As Integer = row.Try(HabilitacoesProfij.Columns.Fk_Aluno, 0)
            ' A null average becomes 0. It is later printed as both a rounded number and in words.
            Dim media As Double = If(row(HabilitacoesProfij.Columns.Media) Is DBNull.Value, 0, row.Try(HabilitacoesProfij.Columns.Media, 0))
            Dim dataDeConclusao = If(row(HabilitacoesProfij.Columns.DataDeConclusao) Is DBNull.Value, DateTime.MinValue, CType(row(HabilitacoesProfij.Columns.DataDeConclusao), DateTime))
            ' Both series are joined with three spaces into one printed string.
            Dim semestres = row.Try(HabilitacoesProfij.Columns.Serie1) & "   " & row.Try(HabilitacoesProfij.Columns.Serie2)
            Dim numeroDiploma = row(HabilitacoesProfij.Columns.NumeroDiploma)

            Dim nomeCurso = row.Try(Curso.Columns.Nome)
            Dim idNivel As Integer = row.Try(Curso.Columns.Fk_NivelEnsino, 0)

            Dim Ident As IdentAluno = GetIdentAluno(idAluno)
            Dim nivel As NivelEnsino = GetNivel(idNivel)

            ' The level's Tipo code picks the pair. Key becomes the printed type and Value the
            ' cycle.
            Dim kpTipoNivel As KeyValuePair(Of String, String) = GetNivelTipo(nivel.Tipo)
            Dim tipo As String = kpTipoNivel.Key
            Dim ciclo As String = kpTipoNivel.Value

            Dim idNaturalidade As Integer = Ident.Id_Naturalidade
            ' The student's birthplace id is resolved to a parish code string. Prefixes of that
            ' string give the municipality and district codes below.
            Dim codFreguesia As String = sUtil.DaCodFreguesia(sUtil.TryGetValue(Of Integer)(idNaturalidade, 0))
            ' The first four characters give the municipality code. If they are not numeric, "0"
            ' is used so that the CInt on the next line does not fail.
            Dim codConcelho = Mid(codFreguesia, 1, 4)
            If Not IsNumeric(codConcelho) Then
                codConcelho = "0"
            End If
            Dim freguesiasDoConcelho As Dictionary(Of Integer, String) = New UtilService().Get_Freguesias(CInt(codConcelho))
            ' The first two characters of the parish code give the district code.
            Dim codDistrito = Mid(codFreguesia, 1, 2)
            Dim folha = row(HabilitacoesProfij.Columns.Folha)


            ' The district, municipality and parish codes are turned into ids. These ids select
            ' the filtered name lists below.
            Dim fkIdDistrito As Integer = sUtil.DaIDDistrito(codDistrito)
            Dim fkIDConcelho As Integer = sUtil.DaIDConcelho(codConcelho)
            Dim fkIDFreguesia As Integer = sUtil.DaIDFreguesia(codFreguesia)

            Dim listaDeDistritos As Dictionary(Of Integer, String) = sUtil.Get_Distritos()
            Dim listaDeConcelhos As Dictionary(Of Integer, String) = sUtil.Get_Concelhos(fkIdDistrito)
            ' The municipality name comes from the list of the district's municipalities. An id
            ' absent from that list prints as an empty string, and so does the parish name below.
            Dim NameConselho As String = If(listaDeConcelhos.ContainsKey(fkIDConcelho), listaDeConcelhos(fkIDConcelho), "")

            Dim listaDeFreguesias As Dictionary(Of Integer, String) = sUtil.Get_Freguesias(fkIDConcelho)
            Dim nameFreguesia As String = If(listaDeFreguesias.ContainsKey(fkIDFreguesia), listaDeFreguesias(fkIDFreguesia), "")

            ' Looks up the description of the student's identification archive in the dictionary
            ' loaded at the start. An unknown id gives an empty string.
            Dim fileName As String = If(arquivos.ContainsKey(Ident.Id_Arquivo), arquivos(Ident.Id_Arquivo), "")

            Dim DicMeses As Dictionary(Of Integer, String) = UtilService.GetDicionarioMeses()

            ' Day and year are printed as numbers, and the month is taken from the month
            ' dictionary by its number.
            Dim dc = If(dataDeConclusao = DateTime.MinValue, Nothing, New DiplomaPrinterInfoAluno.ConclusionDate(dataDeConclusao.Day.ToString(), DicMeses(dataDeConclusao.Month), dataDeConclusao.Year.ToString()))

            Dim servicoUtil As New UtilService
            ' The archive name is printed only when Id_TipoDocIdent is 1. Any other document type
            ' prints " -- " in its place.
            If Not Ident.Id_TipoDocIdent = 1 Then fileName = " -- "

            ' Arguments are positional, so their order must match the DiplomaPrinterInfoAluno
            ' constructor. The numeric average is rounded by the "0" format (14.6 prints "15"),
            ' while PorExtenso receives the unrounded value.
            Return New DiplomaPrinterInfoAluno(
                Ident.Nome, Ident.Nascimento, nameFreguesia,
                NameConselho, Ident.OutroDocIdent, fileName, Ident.ValidadeDocIdent,
                tipo, ciclo, "Portaria n.º 41/2010 de 23 de Abril de 2010",
                nomeCurso, media.ToString("0"), servicoUtil.PorExtenso(media),
                escola, dc, folha.ToString,
                numeroDiploma.ToString(), DaAnoLectivoPeloAnoMes(dataDeConclusao.Month, dataDeConclusao.Year), semestres)

        End Function
        ''' <summary>
        ''' Derives the academic year from the conclusion month. Months 9 to 12 start the year in
        ''' the same calendar year, so month 9 of year N gives "N  N+1" and month 8 gives "N-1  N".
        ''' </summary>
        Private Function DaAnoLectivoPeloAnoMes(mes As Integer, ano As Integer) As String
            Dim primeiroAno As Integer = If(mes > 8, ano, ano - 1)
            Return CStr(primeiroAno) + "  " + CStr(primeiroAno + 1)
        End Function
        ''' <summary>
        ''' Api com arquivos de Identificação 
        ''' </summary>
        Private Function GetIdArquivoNomeArquivo() As Dictionary(Of Integer, String)
            ' Maps each identification archive key to its description, read from the DALMISI
            ' database rather than the one used for qualifications.
            Dim dicionario As New Dictionary(Of Integer, String)

            Dim dataTable = DALMISI.DB.Select(ArquivoIdentificacao.Columns.Pk_ArquivoIdentificacao, ArquivoIdentificacao.Columns.Descr).From(ArquivoIdentificacao.Schema).ExecuteDataSet().Tables(0)

            For Each row As DataRow In dataTable.Rows
                ' A null description is stored as an empty string, so lookups never return DBNull.
                If row(ArquivoIdentificacao.Columns.Descr) Is DBNull.Value Then
                    ' The indexer overwrites rather than throws, so a repeated key keeps the last
                    ' row's value. A missing key falls back to 0.
                    dicionario(row.Try(ArquivoIdentificacao.Columns.Pk_ArquivoIdentificacao, 0)) = ""
                Else
                    dicionario(row.Try(ArquivoIdentificacao.Columns.Pk_ArquivoIdentificacao, 0)) = row.Try(ArquivoIdentificacao.Columns.Descr)
                End If
            Next
            Return dicionario
        End Function

        ''' <summary>
        ''' Marked obsolete with error set to True, so any call to it fails to compile. The method
        ''' simply forwards to UtilService.GetDicionarioMeses.
        ''' </summary>
        <Obsolete("Usar a função GLOBAL_.UtilService.GetDicionarioMeses", True)>
        Private Function GetDicMeses() As Dictionary(Of Integer, String)
            Return UtilService.GetDicionarioMeses
        End Function

    End Class

    ''' <summary>
    ''' Holds one FieldPositon for each diploma field, from name through series. Every position can
    ''' be replaced through its property after construction.
    ''' </summary>
    Public Class DiplomaPrinterPositonsHelper


#Region "Construtores"
        ''' <summary>
        ''' Takes every position explicitly. Each parameter is stored in the field of the same name,
        ''' with no checks.
        ''' </summary>
        Public Sub New(namePosition As FieldPositon, parishPosition As FieldPositon, townPosition As FieldPositon, birthDatePosition As FieldPositon, identificationDocumentNumberPosition As FieldPositon, identificationDocumentLocalPosition As FieldPositon, identificationDocumentDatePosition As FieldPositon, courseNamePosition As FieldPositon, courseLevelPosition As FieldPositon, courseTypePosition As FieldPositon, approvingAuthorityPositionPartOne As FieldPositon, approvingAuthorityPositionPartTow As FieldPositon, finalAverageNumericPosition As FieldPositon, finalAverageTextPosition As FieldPositon, schoolNamePosition As FieldPositon, dateOfConclusionPositionDay As FieldPositon, dateOfConclusionPositionMounth As FieldPositon, dateOfConclusionPositionYear As FieldPositon, sheetPosition As FieldPositon, certificateNumberPosition As FieldPositon, academicYearPosition As FieldPositon, seriePosition As FieldPositon)

            _namePosition = namePosition
            _parishPosition = parishPosition
            _townPosition = townPosition
            _birthDatePosition = birthDatePosition
            _identificationDocumentNumberPosition = identificationDocumentNumberPosition
            _identificationDocumentLocalPosition = identificationDocumentLocalPosition
            _identificationDocumentDatePosition = identificationDocumentDatePosition
            _courseNamePosition = courseNamePosition
            _courseLevelPosition = courseLevelPosition
            _courseTypePosition = courseTypePosition
            _approvingAuthorityPositionPartOne = approvingAuthorityPositionPartOne
            _approvingAuthorityPositionPartTow = approvingAuthorityPositionPartTow
            _finalAverageNumericPosition = finalAverageNumericPosition
            _finalAverageTextPosition = finalAverageTextPosition
            _schoolNamePosition = schoolNamePosition
            _dateOfConclusionPositionDay = dateOfConclusionPositionDay
            _dateOfConclusionPositionMounth = dateOfConclusionPositionMounth
            _dateOfConclusionPositionYear = dateOfConclusionPositionYear
            _sheetPosition = sheetPosition
            _certificateNumberPosition = certificateNumberPosition
            _academicYearPosition = academicYearPosition
            _seriePosition = seriePosition
        End Sub

        ''' <summary>
        ''' Fills every position from the shared defaults declared at the end of the class.
        ''' </summary>
        Public Sub New()

            _namePosition = namePosition_
            _parishPosition = parishPosition_
            _townPosition = townPosition_
            _birthDatePosition = birthDatePosition_
            _identificationDocumentNumberPosition = identificationDocumentNumberPosition_
            _identificationDocumentLocalPosition = identificationDocumentLocalPosition_
            _identificationDocumentDatePosition = identificationDocumentDatePosition_
            _courseNamePosition = courseNamePosition_
            _courseLevelPosition = courseLevelPosition_
            _courseTypePosition = courseTypePosition_
            _approvingAuthorityPositionPartOne = approvingAuthorityPositionPartOne_
            _approvingAuthorityPositionPartTow = approvingAuthorityPositionPartTow_
            _finalAverageNumericPosition = finalAverageNumericPosition_
            _finalAverageTextPosition = finalAverageTextPosition_
            _schoolNamePosition = schoolNamePosition_
            _dateOfConclusionPositionDay = dateOfConclusionPositionDay_
            _dateOfConclusionPositionMounth = dateOfConclusionPositionMounth_
            _dateOfConclusionPositionYear = dateOfConclusionPositionYear_
            _sheetPosition = sheetPosition_
            _certificateNumberPosition = certificateNumberPosition_
            _academicYearPosition = academicYearPosition_
            _seriePosition = seriePosition_
        End Sub

#End Region


#Region "Propriedade de Posição"
        ''' <summary>
        ''' Backing fields for the properties below. Either constructor sets all of them.
        ''' </summary>
        Private _namePosition As FieldPositon
        Private _parishPosition As FieldPositon
        Private _townPosition As FieldPositon
        Private _birthDatePosition As FieldPositon
        Private _identificationDocumentNumberPosition As FieldPositon
        Private _identificationDocumentLocalPosition As FieldPositon
        Private _identificationDocumentDatePosition As FieldPositon
        Private _courseNamePosition As FieldPositon
        Private _courseLevelPosition As FieldPositon
        Private _courseTypePosition As FieldPositon
        Private _approvingAuthorityPositionPartOne As FieldPositon
        Private _approvingAuthorityPositionPartTow As FieldPositon
        Private _finalAverageNumericPosition As FieldPositon
        Private _finalAverageTextPosition As FieldPositon
        Private _schoolNamePosition As FieldPositon
        Private _dateOfConclusionPositionDay As FieldPositon
        Private _dateOfConclusionPositionMounth As FieldPositon
        Private _dateOfConclusionPositionYear As FieldPositon
        Private _sheetPosition As FieldPositon
        Private _certificateNumberPosition As FieldPositon
        Private _academicYearPosition As FieldPositon
        Private _seriePosition As FieldPositon

        ''' <summary>
        ''' Each position property is a plain get and set over its backing field, with no
        ''' validation.
        ''' </summary>
        Public Property SeriePosition As FieldPositon
            Get
                Return _seriePosition
            End Get
            Set(ByVal value As FieldPositon)
                _seriePosition = value
            End Set
        End Property

        Public Property AcademicYearPosition As FieldPositon
            Get
                Return _academicYearPosition
            End Get
            Set(ByVal value As FieldPositon)
                _academicYearPosition = value
            End Set
        End Property

        Public Property CertificateNumberPosition As FieldPositon
            Get
                Return _certificateNumberPosition
            End Get
            Set(ByVal value As FieldPositon)
                _certificateNumberPosition = value
            End Set
        End Property

        Public Property SheetPosition As FieldPositon
            Get
                Return _sheetPosition
            End Get
            Set(ByVal value As FieldPositon)
                _sheetPosition = value
            End Set
        End Property

        Public Property DateOfConclusionPositionYear As FieldPositon
            Get
                Return _dateOfConclusionPositionYear
            End Get
            Set(ByVal value As FieldPositon)
                _dateOfConclusionPositionYear = value
            End Set
        End Property

        Public Property DateOfConclusionPositionMounth As FieldPositon
            Get
                Return _dateOfConclusionPositionMounth
            End Get
            Set(ByVal value As FieldPositon)
                _dateOfConclusionPositionMounth = value
            End Set
        End Property

        Public Property DateOfConclusionPositionDay As FieldPositon
            Get
                Return _dateOfConclusionPositionDay
            End Get
            Set(ByVal value As FieldPositon)
                _dateOfConclusionPositionDay = value
            End Set
        End Property

        Public Property SchoolNamePosition As FieldPositon
            Get
                Return _schoolNamePosition
            End Get
            Set(ByVal value As FieldPositon)
                _schoolNamePosition = value
            End Set
        End Property

        Public Property FinalAverageTextPosition As FieldPositon
            Get
                Return _finalAverageTextPosition
            End Get
            Set(ByVal value As FieldPositon)
                _finalAverageTextPosition = value
            End Set
        End Property

        Public Property FinalAverageNumericPosition As FieldPositon
            Get
                Return _finalAverageNumericPosition
            End Get
            Set(ByVal value As FieldPositon)
                _finalAverageNumericPosition = value
            End Set
        End Property

        Public Property ApprovingAuthorityPositionPartTow As FieldPositon
            Get
                Return _approvingAuthorityPositionPartTow
            End Get
            Set(ByVal value As FieldPositon)
                _approvingAuthorityPositionPartTow = value
            End Set
        End Property

        Public Property ApprovingAuthorityPositionPartOne As FieldPositon
            Get
                Return _approvingAuthorityPositionPartOne
            End Get
            Set(ByVal value As FieldPositon)
                _approvingAuthorityPositionPartOne = value
            End Set
        End Property

        Public Property CourseTypePosition As FieldPositon
            Get
                Return _courseTypePosition
            End Get
            Set(ByVal value As FieldPositon)
                _courseTypePosition = value
            End Set
        End Property

        Public Property CourseLevelPosition As FieldPositon
            Get
                Return _courseLevelPosition
            End Get
            Set(ByVal value As FieldPositon)
                _courseLevelPosition = value
            End Set
        End Property

        Public Property CourseNamePosition As FieldPositon
            Get
                Return _courseNamePosition
            End Get
            Set(ByVal value As FieldPositon)
                _courseNamePosition = value
            End Set
        End Property

        Public Property IdentificationDocumentDatePosition As FieldPositon
            Get
                Return _identificationDocumentDatePosition
            End Get
            Set(ByVal value As FieldPositon)
                _identificationDocumentDatePosition = value
            End Set
        End Property

        Public Property IdentificationDocumentLocalPosition As FieldPositon
            Get
                Return _identificationDocumentLocalPosition
            End Get
            Set(ByVal value As FieldPositon)
                _identificationDocumentLocalPosition = value
            End Set
        End Property

        Public Property IdentificationDocumentNumberPosition As FieldPositon
            Get
                Return _identificationDocumentNumberPosition
            End Get
            Set(ByVal value As FieldPositon)
                _identificationDocumentNumberPosition = value
            End Set
        End Property

        Public Property BirthDatePosition As FieldPositon
            Get
                Return _birthDatePosition
            End Get
            Set(ByVal value As FieldPositon)
                _birthDatePosition = value
            End Set
        End Property

        Public Property TownPosition As FieldPositon
            Get
                Return _townPosition
            End Get
            Set(ByVal value As FieldPositon)
                _townPosition = value
            End Set
        End Property

        Public Property ParishPosition As FieldPositon
            Get
                Return _parishPosition
            End Get
            Set(ByVal value As FieldPositon)
                _parishPosition = value
            End Set
        End Property

        Public Property NamePosition As FieldPositon
            Get
                Return _namePosition
            End Get
            Set(ByVal value As FieldPositon)
                _namePosition = value
            End Set
        End Property

#End Region

#Region "Posições Default do Diploma"
        ''' <summary>
        ''' Shared, read-only defaults, each built from two numbers. Within this class, only the
        ''' parameterless constructor reads them.
        ''' </summary>
        Private Shared ReadOnly namePosition_ As FieldPositon = New FieldPositon(110, 622)
        Private Shared ReadOnly parishPosition_ As FieldPositon = New FieldPositon(60, 599)
        Private Shared ReadOnly townPosition_ As FieldPositon = New FieldPositon(345, 599)
        Private Shared ReadOnly birthDatePosition_ As FieldPositon = New FieldPositon(52, 573)
        Private Shared ReadOnly identificationDocumentNumberPosition_ As FieldPositon = New FieldPositon(440, 573)
        Private Shared ReadOnly identificationDocumentLocalPosition_ As FieldPositon = New FieldPositon(210, 551)
        Private Shared ReadOnly identificationDocumentDatePosition_ As FieldPositon = New FieldPositon(388, 551)
        Private Shared ReadOnly courseNamePosition_ As FieldPositon = New FieldPositon(252, 526)
        Private Shared ReadOnly courseLevelPosition_ As FieldPositon = New FieldPositon(268, 502)
        Private Shared ReadOnly courseTypePosition_ As FieldPositon = New FieldPositon(332, 502)
        Private Shared ReadOnly approvingAuthorityPositionPartOne_ As FieldPositon = New FieldPositon(438, 502)
        Private Shared ReadOnly approvingAuthorityPositionPartTow_ As FieldPositon = New FieldPositon(46, 480)
        Private Shared ReadOnly finalAverageNumericPosition_ As FieldPositon = New FieldPositon(426, 480)
        Private Shared ReadOnly finalAverageTextPosition_ As FieldPositon = New FieldPositon(488, 480)
        Private Shared ReadOnly schoolNamePosition_ As FieldPositon = New FieldPositon(112, 455)
        Private Shared ReadOnly dateOfConclusionPositionDay_ As FieldPositon = New FieldPositon(506, 455)
        Private Shared ReadOnly dateOfConclusionPositionMounth_ As FieldPositon = New FieldPositon(56, 432)
        Private Shared ReadOnly dateOfConclusionPositionYear_ As FieldPositon = New FieldPositon(178, 432)
        Private Shared ReadOnly sheetPosition_ As FieldPositon = New FieldPositon(322, 432)
        Private Shared ReadOnly certificateNumberPosition_ As FieldPositon = New FieldPositon(354, 408)
        Private Shared ReadOnly academicYearPosition_ As FieldPositon = New FieldPositon(46, 408)
        Private Shared ReadOnly seriePosition_ As FieldPositon = New FieldPositon(426, 408)
#End Region
    End Class
End Namespace
