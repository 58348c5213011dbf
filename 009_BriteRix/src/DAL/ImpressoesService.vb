' Builds the DataTables behind printed school reports: a general list of students for one school
' year and school, a class sheet with a status per subject, the guardians' contacts for a class,
' the students' identification details and the teachers of a class. Each method first defines a
' fixed set of report columns. It then runs one SubSonic query, or asks MatriculaService for a
' prepared class sheet, and loads each student, guardian, postal code or teacher record row by row
' to fill those columns. The service fields are created with each instance and shared by the
' methods, and no method needs another to have run first. Every returned table has its rows
' accepted, so none is left pending as an added row.
Imports System.Data
Imports SubSonic
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data
Namespace DAL
Partial Public Class ImpressoesService

#Region "Variaveis de Instancia"

    ''' <summary>
    ''' Each service object is created when an ImpressoesService is constructed and is reused by
    ''' every report method of that instance.
    ''' </summary>
    Private ServicoUtil As New UtilService
    Private ServicoMatricula As New MatriculaService
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New TurmaService
    Private ServicoModulo As New ModuloService
    Private ServicoProfessor As New ProfessorService
    Private ServicoFaltas As New FaltasService
    Private ServicoHabilitacao As New HabilitacaoService
    Private ServicoEmpresa As New EmpresaService
    Private ServicoEstatutoAluno As New EstatutoAlunoService

#End Region

#Region "Listagens"


    ''' <summary>
    ''' Returns one row per distinct combination of student, class name, year name, school year,
    ''' class id and Fk_SistemaEnsino found for AnoLectivo. Rows are limited to classes with an
    ''' offer at IDEscola and to courses whose Fk_SistemaEnsino is 2, so a student who appears under
    ''' two classes gets two rows.
    ''' </summary>
    Public Function ImprimirListagemGeralAlunosProfissional(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As DataTable

        Dim DataSet As System.Data.DataSet
        Dim TableAux As New DataTable

        ' Nome and NomeAluno are both filled with the same student name, and Ano receives a label
        ' derived from the year name, not the raw year.
        TableAux.Columns.Add("Processo", GetType(System.Int32))
        TableAux.Columns.Add("Nome", GetType(System.String))
        TableAux.Columns.Add("Idade", GetType(System.Int32))
        TableAux.Columns.Add("Ano", GetType(System.String))
        TableAux.Columns.Add("Turma", GetType(System.String))
        TableAux.Columns.Add("PK_Aluno", GetType(System.Int32))
        TableAux.Columns.Add("IDTurma", GetType(System.Int32))
        TableAux.Columns.Add("NomeAluno", GetType(System.String))

        TableAux.AcceptChanges()

        ' The joins walk from enrolment through enrolment line, shift offer, curricular offer and
        ' class to the curriculum matrix, course and year name. Grouping by every selected column
        ' collapses a student's many enrolment lines in one class into a single row. The school
        ' filter is a sub-select of class ids, so a class qualifies if any of its curricular
        ' offers carries Fk_Escola equal to IDEscola.
        Dim Query1 As SqlQuery = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Curso.Fk_SistemaEnsinoColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(OfertaCurricular.Columns.Fk_Turma).In(DB.Select(OfertaCurricular.Columns.Fk_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola)).And(Curso.Columns.Fk_SistemaEnsino).IsEqualTo(2)

        DataSet = Query1.ExecuteDataSet()

        Dim ObjAluno As Entidade
        Dim TurmaIniciais As String
        Dim IDAluno As Integer

        For Each ROW As DataRow In DataSet.Tables(0).Rows
            ' IDAluno holds the computed age here, not an id, and stays 0 when the birth date is
            ' DBNull or empty.
            IDAluno = 0
            TurmaIniciais = ""
            ObjAluno = New Entidade
            ObjAluno.LoadAluno(CInt(ROW.Item("FK_Aluno")))
            If ObjAluno.DataNascimento Is DBNull.Value = False AndAlso ObjAluno.DataNascimento <> "" Then
                ' Age is measured up to the current date, not to a date the caller chooses.
                IDAluno = ServicoUtil.CalculaIdade(UtilService.CDateMinha(ObjAluno.DataNascimento), Date.Now)
            End If

            ' Only the year names "10", "11" and "12" get a label; "11", for example, becomes
            ' "11(2)", and any other value leaves Ano empty.
            Select Case CStr(ROW.Item("Ano"))

                Case "10"
                    TurmaIniciais = "10(1)"
                Case "11"
                    TurmaIniciais = "11(2)"
                Case "12"
                    TurmaIniciais = "12(3)"
            End Select

            ' Values must follow the column order declared above: process, name, age, year label,
            ' class, student key, class id, name again.
            TableAux.Rows.Add(New Object() {ObjAluno.Processo, ObjAluno.Nome, IDAluno, TurmaIniciais, ROW.Item("Turma"), ROW.Item("FK_Aluno"), ROW.Item("IDTurma"), ObjAluno.Nome})

        Next

        ' Accepting the changes marks every added row as unchanged before the table is handed to
        ' the caller.
        TableAux.AcceptChanges()

        Return TableAux
    End Function

    ''' <summary>
    ''' Builds a class sheet from the grid that GeraPautaDaTurmaDataSet returns. Each student row
    ''' gets a status abbreviation for each subject column from InicoOferta to FimOferta, an ASE
    ''' level and a special-needs mark. It is numbered either by process number or by class order
    ''' number. Sorting is applied at the end, either by full name or by that number.
    ''' </summary>
    Public Function ImprimirRelacaodeTurma(ByVal IDTurma As Integer, ByVal ListaOfertas As List(Of Integer), ByVal InicoOferta As Integer, ByVal FimOferta As Integer, ByVal OrdemNumeroProcesso As Boolean, ByVal OrdemAlfabetica As Boolean, ByVal DataParaCalculoIdade As Date) As DataTable

        Dim TableAux As New DataTable
        Dim DS As New DataSet
        Dim NumDisciplinasDaTurma As Integer = 0

        TableAux.Columns.Add("NumOrdem", GetType(System.Int32))
        TableAux.Columns.Add("Nome", GetType(System.String))
        TableAux.Columns.Add("Idade", GetType(System.Int32))
        TableAux.Columns.Add("Disc1", GetType(System.String))
        TableAux.Columns.Add("Disc2", GetType(System.String))
        TableAux.Columns.Add("Disc3", GetType(System.String))
        TableAux.Columns.Add("Disc4", GetType(System.String))
        TableAux.Columns.Add("Disc5", GetType(System.String))
        TableAux.Columns.Add("Disc6", GetType(System.String))
        TableAux.Columns.Add("Disc7", GetType(System.String))
        TableAux.Columns.Add("Disc8", GetType(System.String))
        TableAux.Columns.Add("Disc9", GetType(System.String))
        TableAux.Columns.Add("Disc10", GetType(System.String))
        TableAux.Columns.Add("Disc11", GetType(System.String))
        TableAux.Columns.Add("Disc12", GetType(System.String))
        TableAux.Columns.Add("Disc13", GetType(System.String))
        TableAux.Columns.Add("Disc14", GetType(System.String))
        TableAux.Columns.Add("LivroTermo", GetType(System.String))
        TableAux.Columns.Add("FolhaTermo", GetType(System.Int32))
        TableAux.Columns.Add("NumProcesso", GetType(System.Int32))
        TableAux.Columns.Add("NomeCompleto", GetType(System.String))
        TableAux.Columns.Add("ASE", GetType(System.String))
        TableAux.AcceptChanges()

        ' The three MatriculaService calls must run in this order, because the subject count feeds
        ' the list of offer values and that list feeds the grid. The grid rows are read below
        ' through the S<n>, OCLM1, Processo, NumeroOrdemTurma, Nome and Idade columns.
        NumDisciplinasDaTurma = ServicoMatricula.DaNumeroTotalDisciplinasTurma(IDTurma)

        Dim listaOfertasTurma As List(Of String) = ServicoMatricula.DaListaValoresOfertaCurricular(IDTurma, NumDisciplinasDaTurma)

        DS = ServicoMatricula.GeraPautaDaTurmaDataSet(IDTurma, listaOfertasTurma, DataParaCalculoIdade)

        Dim ListaOfertasBD As List(Of String)
        Dim linha As LinhaMatricula
        Dim Matricula As BriteRix.DAL.Matricula
        Dim NIVEEL As String
        Dim NEE As String
        Dim NumOrdem As Integer
        Dim NovoSituacao As SituacaoMatricula

        For Each ROW As DataRow In DS.Tables(0).Rows
            ListaOfertasBD = New List(Of String)
            ' Reads status columns S<InicoOferta> through S<FimOferta>; for example, 3 to 7 reads
            ' S3 to S7 and yields five abbreviations. If InicoOferta is greater than FimOferta, no
            ' column is read and every Disc column ends blank.
            For index = InicoOferta To FimOferta
                NovoSituacao = New SituacaoMatricula(ROW.Item("S" & index))
                ListaOfertasBD.Add(NovoSituacao.Abreviatura)

            Next

            ' OCLM1 must hold at least two parts separated by "#". The second part is used as the
            ' key of an enrolment line, whose enrolment supplies the ASE level and the
            ' special-needs flag.
            Dim splitText1 = Split(CStr(ROW.Item("OCLM1")), "#")

            linha = New LinhaMatricula(splitText1(1))
            Matricula = New BriteRix.DAL.Matricula(linha.Fk_Matricula)

            NIVEEL = ""
            NEE = ""
            If Not Matricula.EscalaoAse Is Nothing Then
                NIVEEL = Matricula.EscalaoAse
            End If

            ' The mark is "X" only when the flag has a value and that value is True; a missing
            ' flag counts as no mark.
            If Matricula.AlunoComNEEHasValue AndAlso Matricula.AlunoComNEE = True Then
                NEE = "X"
            End If

            NumOrdem = 0

            ' OrdemNumeroProcesso picks the number shown in NumOrdem, and the same field is used
            ' for sorting when OrdemAlfabetica is False.
            If OrdemNumeroProcesso = True Then
                NumOrdem = CInt(ROW.Item("Processo"))
            Else
                NumOrdem = CInt(ROW.Item("NumeroOrdemTurma"))
            End If


            ' Pads the list so at least sixteen entries exist before indexes 0 to 13 are read.
            ' With five abbreviations, the loop runs for counts 5 to 15 and adds eleven blanks; a
            ' list already longer than fifteen is left as it is, and entries past the fourteenth
            ' are not shown.
            For CONTADOR = ListaOfertasBD.Count To 15
                ListaOfertasBD.Add("")
            Next

            ' The first fourteen abbreviations fill Disc1 to Disc14. The LivroTermo column
            ' receives the special-needs mark, FolhaTermo is fixed at 0, NomeCompleto repeats Nome
            ' and ASE receives the escalão text.
            TableAux.Rows.Add(New Object() {NumOrdem, ROW.Try("Nome", ""), ROW.Try("Idade", 0), ListaOfertasBD(0), ListaOfertasBD(1), ListaOfertasBD(2), ListaOfertasBD(3), ListaOfertasBD(4), ListaOfertasBD(5), ListaOfertasBD(6), ListaOfertasBD(7), ListaOfertasBD(8), ListaOfertasBD(9), ListaOfertasBD(10), ListaOfertasBD(11), ListaOfertasBD(12), ListaOfertasBD(13), NEE, 0, ROW.Try("Processo", 0), ROW.Try("Nome", ""), NIVEEL})

            TableAux.AcceptChanges()

        Next

        ' DataView.ToTable returns a new table with the rows copied in the view's sort order, so
        ' the sort survives in the returned table.
        Dim tmpView As DataView = TableAux.DefaultView

        If OrdemAlfabetica Then

            tmpView.Sort = "NomeCompleto"
        Else
            tmpView.Sort = "NumOrdem"
        End If

        Return tmpView.ToTable

    End Function

    ''' <summary>
    ''' Lists each student of the class with their guardian's name, combined phone numbers, e-mail,
    ''' address and formatted postal code, ordered by the class order number.
    ''' </summary>
    Public Function ImprimirRelacaoEncarregadosEducacao(ByVal IDTurma As Integer) As DataTable

        Dim DataSet As System.Data.DataSet

        Dim TableAux As New DataTable

        TableAux.Columns.Add("Numero", GetType(System.String))
        TableAux.Columns.Add("Nome", GetType(System.String))
        TableAux.Columns.Add("EncarregadoEducacao", GetType(System.String))
        TableAux.Columns.Add("ContactoTelefonico", GetType(System.String))
        TableAux.Columns.Add("E-mail", GetType(System.String))
        TableAux.Columns.Add("Morada", GetType(System.String))
        TableAux.Columns.Add("CodigoPostal", GetType(System.String))
        TableAux.Columns.Add("Nº processo", GetType(System.String))
        TableAux.AcceptChanges()

        Dim AL As Entidade
        Dim CP As T_Codigos_Postai
        Dim ContactoTelefonico As String
        Dim CodigoPostal As String
        Dim email As String
        Dim morada As String
        ' Grouping by every selected column collapses the many enrolment lines of a student into
        ' one row per student and guardian data. The guardian is joined through the enrolment's
        ' EncarregadoEducacao column.
        Dim query1 As SqlQuery = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy), New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), New Aggregate(EncarregadoEducacao.NomeColumn, "EncarregadoEducacao", AggregateFunction.GroupBy), New Aggregate(EncarregadoEducacao.TelefoneColumn, "Telefone", AggregateFunction.GroupBy), New Aggregate(EncarregadoEducacao.TelemovelColumn, "Telemovel", AggregateFunction.GroupBy), New Aggregate(EncarregadoEducacao.EmailColumn, "EMail", AggregateFunction.GroupBy), New Aggregate(EncarregadoEducacao.ResidenciaColumn, "Morada", AggregateFunction.GroupBy), New Aggregate(EncarregadoEducacao.Fk_CodigoPostalColumn, "IDCodigoPostal", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, Matricula.EncarregadoEducacaoColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma)

        ' Rows come back ascending by NumeroOrdemTurma and are added in that order, so the
        ' returned table keeps it.
        DataSet = query1.OrderAsc(Matricula.Columns.NumeroOrdemTurma).ExecuteDataSet()

        For Each ROW As DataRow In DataSet.Tables(0).Rows

            ContactoTelefonico = ""
            CodigoPostal = ""


            ' A landline and a mobile are joined as "A / B". When only one is present, that number
            ' stands alone, and with neither the contact is empty.
            If ROW.Item("Telefone") Is DBNull.Value = False AndAlso CStr(ROW.Item("Telefone")) <> "" Then
                ContactoTelefonico = CStr(ROW.Item("Telefone"))
            End If

            If ROW.Item("Telemovel") Is DBNull.Value = False AndAlso CStr(ROW.Item("Telemovel")) <> "" Then
                If Trim(ContactoTelefonico) = "" Then
                    ContactoTelefonico = CStr(ROW.Item("Telemovel"))
                Else
                    ContactoTelefonico = ContactoTelefonico & " / " & CStr(ROW.Item("Telemovel"))
                End If
            End If

            AL = New Entidade
            AL.LoadAluno(CInt(ROW.Item("FK_Aluno")))


            ' The guardian row must carry a postal code id, since CInt is applied to it directly.
            CP = New T_Codigos_Postai(CInt(ROW.Item("IDCodigoPostal")))

            ' Formats the code as Codigo, a dash, CP3, a space and the locality, for example "A-B
            ' C" for parts A, B and C.
            CodigoPostal = CP.Codigo & "-" & CP.CP3 & " " & CP.Localidade

            email = ""

            If ROW.Item("Email") Is DBNull.Value = False Then
                email = CStr(ROW.Item("Email"))
            End If

            morada = ""

            If ROW.Item("Morada") Is DBNull.Value = False Then
                morada = CStr(ROW.Item("Morada"))
            End If

            TableAux.Rows.Add(New Object() {ROW.Item("NumeroOrdem"), AL.Nome, ROW.Item("EncarregadoEducacao"), ContactoTelefonico, email, morada, CodigoPostal, AL.Processo})

        Next

        TableAux.AcceptChanges()

        Return TableAux

    End Function

    ''' <summary>
    ''' Lists the identification details of each student in the class, ordered by class order
    ''' number. Each detail is copied from the student's identity record, and any DBNull or absent
    ''' value becomes an empty text, 0 or "--".
    ''' </summary>
    Public Function ImprimirRelacaoAlunosTurma(ByVal IDTurma As Integer) As DataTable

        Dim DataSet As System.Data.DataSet

        Dim TableAux As New DataTable

        TableAux.Columns.Add("Nº processo", GetType(System.Int32))
        TableAux.Columns.Add("Nome", GetType(System.String))
        TableAux.Columns.Add("DataNascimento", GetType(System.DateTime))
        TableAux.Columns.Add("Nacionalidade", GetType(System.String))
        TableAux.Columns.Add("NBIdentidade", GetType(System.String))
        TableAux.Columns.Add("NSegSocial", GetType(System.String))
        TableAux.Columns.Add("NSaude", GetType(System.String))
        TableAux.Columns.Add("Telemóvel", GetType(System.String))
        TableAux.Columns.Add("E-mail", GetType(System.String))
        TableAux.Columns.Add("EscalaoAbonoFamilia", GetType(System.Int32))
        TableAux.Columns.Add("NIF", GetType(System.String))
        TableAux.Columns.Add("CodigoPostal", GetType(System.String))
        TableAux.Columns.Add("EscalaoSASE", GetType(System.String))

        TableAux.AcceptChanges()

        ' Grouping collapses a student's enrolment lines into one row carrying the family
        ' allowance level and the ASE level stored on the enrolment.
        Dim Query1 As SqlQuery = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy), New Aggregate(Matricula.EscalaoAbonoFamiliaColumn, "AbonoFamilia", AggregateFunction.GroupBy), New Aggregate(Matricula.EscalaoAseColumn, "EscalaoSASE", AggregateFunction.GroupBy), New Aggregate(Matricula.NumeroOrdemTurmaColumn, AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma)

        DataSet = Query1.OrderAsc(Matricula.Columns.NumeroOrdemTurma).ExecuteDataSet()

        Dim ObjAluno As IdentAluno
        Dim NAlunoStr As String
        Dim DocNumIDEcola As String
        Dim NumeroSegurancaSocial As String
        Dim NumSaude As String
        Dim Telemovel As String
        Dim email As String
        Dim AbonoFamilia As Integer
        Dim NFiscal As String
        Dim CodigoPostal As String
        Dim SalaoAse As String
        Dim IDNacionalidadeStr As NacionalidadeMISI

        For Each ROW As DataRow In DataSet.Tables(0).Rows
            ObjAluno = New IdentAluno(CInt(ROW.Item("FK_Aluno")))

            NAlunoStr = ""
            DocNumIDEcola = ""
            NumeroSegurancaSocial = ""
            NumSaude = ""
            Telemovel = ""
            email = ""
            AbonoFamilia = 0
            NFiscal = ""
            CodigoPostal = ""
            SalaoAse = "--"
            ' The nationality is found by matching the IDWinga column against the student's
            ' Id_Nacionalidade; IsNew being False means a matching row was loaded, otherwise the
            ' column stays empty.
            IDNacionalidadeStr = New NacionalidadeMISI(NacionalidadeMISI.Columns.IDWinga, ObjAluno.Id_Nacionalidade)

            If IDNacionalidadeStr.IsNew = False Then
                NAlunoStr = IDNacionalidadeStr.Nacionalidade
            End If

            ' Each optional identity field is copied only when it is not DBNull, so the report
            ' column holds an empty string instead.
            If ObjAluno.OutroDocIdent Is DBNull.Value = False Then
                DocNumIDEcola = ObjAluno.OutroDocIdent
            End If

            If ObjAluno.SubsidioNumero Is DBNull.Value = False Then
                NumeroSegurancaSocial = ObjAluno.SubsidioNumero
            End If

            If ObjAluno.N_Benef Is DBNull.Value = False Then
                NumSaude = ObjAluno.N_Benef
            End If

            If ObjAluno.Telemovel Is DBNull.Value = False Then
                Telemovel = ObjAluno.Telemovel
            End If

            If ObjAluno.Email Is DBNull.Value = False Then
                email = ObjAluno.Email
            End If

            If ObjAluno.NFiscalHasValue Then
                NFiscal = CStr(ObjAluno.NFiscal)
            End If

            ' The postal code is shown as Codigo-CP3, or as Codigo alone when CP3 is empty. It
            ' stays empty when the student has no postal code id or no matching row exists.
            If ObjAluno.Id_Codigo_PostalHasValue = True Then
                Dim CodigoPostalObj As New T_Codigos_Postai(ObjAluno.Id_Codigo_Postal)
                If CodigoPostalObj.IsNew = False Then
                    CodigoPostal = CodigoPostalObj.Codigo
                    If CodigoPostalObj.CP3 <> "" Then
                        CodigoPostal = CodigoPostal & "-" & CodigoPostalObj.CP3
                    End If
                End If

            End If

            If ROW.Item("AbonoFamilia") Is DBNull.Value = False Then
                AbonoFamilia = CInt(ROW.Item("AbonoFamilia"))
            End If

            ' A blank or whitespace-only ASE level keeps the default "--".
            If Trim(ROW.Try("EscalaoSASE", "")) <> "" Then
                SalaoAse = ROW.Try("EscalaoSASE", "--")
            End If

            ' Nascimento goes into a DateTime column, so it must convert to a date when the row is
            ' added.
            TableAux.Rows.Add(New Object() {ObjAluno.NumeroProcesso, ObjAluno.Nome, ObjAluno.Nascimento, NAlunoStr, DocNumIDEcola, NumeroSegurancaSocial, NumSaude, Telemovel, email, AbonoFamilia, NFiscal, CodigoPostal, SalaoAse})


        Next

        TableAux.AcceptChanges()


        Return TableAux
    End Function

    ''' <summary>
    ''' Lists every teacher assignment of the class with subject, shift number, teacher name, start
    ''' and end, e-mail and phone. Teacher details come from ProfessorWebServise, not from the
    ''' database query. ValorFormulaParaMinutosTempoLectivo is only passed on to the class subject
    ''' list.
    ''' </summary>
    Public Function ImprimirRelacaoProfessoresTurma(ByVal IDTurma As Integer, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable

        Dim DataSet As System.Data.DataSet
        Dim WebServiceMOD As New ProfessorWebServise
        Dim TableAux As New DataTable
        Dim listaDoc As List(Of DTOProfessores)

        TableAux.Columns.Add("Disciplina", GetType(System.String))
        TableAux.Columns.Add("Turno", GetType(System.Int32))
        TableAux.Columns.Add("Professor", GetType(System.String))
        TableAux.Columns.Add("Início", GetType(System.DateTime))
        TableAux.Columns.Add("Termo", GetType(System.DateTime))
        TableAux.Columns.Add("Email", GetType(System.String))
        TableAux.Columns.Add("Contactos", GetType(System.String))

        TableAux.AcceptChanges()

        ' Starting from teacher-per-shift rows, the joins reach the curricular offer and the
        ' subject, so one row exists per distinct subject, shift, teacher and period.
        Dim Query1 As SqlQuery = DB.Select(New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), New Aggregate(OfertaTurno.NumeroColumn, "Turno", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "PKProfessor", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.InicioColumn, "Inicio", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.FimColumn, "Termo", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.OrdemColumn, AggregateFunction.GroupBy)).From(ProfessorTurno.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma)

        ' The ordering column is qualified with the table name so the ORDER BY points at the
        ' curricular offer's Ordem.
        DataSet = Query1.OrderAsc(Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem).ExecuteDataSet()

        ' Teacher data is fetched once in a batch for the distinct teacher ids of the result, and
        ' each row is then resolved against this in-memory list.
        listaDoc = WebServiceMOD.GetDadosDocentes(CType(DataSet.Tables(0).Distinct("PKProfessor"), IEnumerable(Of Integer)).ToList)

        Dim ID_ProfessorDaDisciplina As Integer
        Dim NomeProfessor As String
        Dim emailProfessor As String
        Dim Contactos As String

        For Each ROW As DataRow In DataSet.Tables(0).Rows

            ID_ProfessorDaDisciplina = ROW.Try("PKProfessor", 0)

            ' GetInfoDocente is looked up in the same list three times per row, once for each
            ' field read.
            NomeProfessor = WebServiceMOD.GetInfoDocente(listaDoc, ID_ProfessorDaDisciplina).Nome

            emailProfessor = WebServiceMOD.GetInfoDocente(listaDoc, ID_ProfessorDaDisciplina).Email
            Contactos = WebServiceMOD.GetInfoDocente(listaDoc, ID_ProfessorDaDisciplina).Telefone

            TableAux.Rows.Add(New Object() {ROW.Item("Disciplina"), ROW.Item("Turno"), NomeProfessor, ROW.Item("Inicio"), ROW.Item("Termo"), emailProfessor, Contactos})

        Next

        TableAux.AcceptChanges()

        Dim NidisDaTurma As New DataTable

        NidisDaTurma = ServicoTurma.DaListaDisciplinasTurmaDataTable(IDTurma, ValorFormulaParaMinutosTempoLectivo)

        Dim linhasaux As DataRow
        Dim Linhasmanter As DataRow
        ' For every subject that the class subject list reports with Turno '1', all rows with the
        ' same subject name get Turno -1. The name is matched inside a filter expression, so
        ' single quotes are doubled; for example, d'X becomes d''X.
        For Each linhasaux In NidisDaTurma.Select("Turno = '1'")

            For Each Linhasmanter In TableAux.Select("Disciplina = '" & Replace(CStr(linhasaux.Item("NomeExtenso")), "'", "''") & "'")

                Linhasmanter.Item("Turno") = -1
                ' Accepting the row right after the change keeps it unchanged, matching the
                ' already accepted state of the table.
                Linhasmanter.AcceptChanges()

            Next

        Next

        ' The table is returned in the query's Ordem order, with no further sort.
        Return TableAux

    End Function

#End Region

End Class
End Namespace
