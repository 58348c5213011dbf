' Reads and writes the records behind company placements for students: companies and their
' monitors, protocols and their clauses, per-student contract clauses, FCT enrolments and
' attendance, PAP enrolments, supervisor summaries and PAP juries. Each method runs its own
' SubSonic query or loads an ActiveRecord object by key, with no state shared between calls.
' Writes follow one pattern: build the record from an id, where an id of 0 yields a new row, copy
' the fields in, then Save, often with a user string for the log. Some methods chain others, such
' as protocol copying reusing the clause list and clause save methods.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Public Class EmpresaService

#Region "DAL EMPRESAS"

    ''' <summary>
    ''' Returns every company of one school, sorted by company name. Missing text columns become ""
    ''' and missing numbers become 0 through Try, so the DTO never receives DBNull.
    ''' </summary>
    Public Function DaListaEmpresas(IDEscola As Integer) As List(Of DALDTOs.DTOListaEmpresas)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOListaEmpresas)

        dt = DB.Select.From(DAL.Empresa.Schema).Where(DAL.Empresa.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(DAL.Empresa.Columns.DesignacaoSocial).ExecuteDataSet()

        For Each dtRow As DataRow In dt.Tables(0).Rows

            ' With no postal code, the DTO gets 0 for the key and "" for code, CP3 and locality.
            ' The else branch loads the postal code record once per row, adding one extra query
            ' for each company that has one.
            If dtRow("FK_CodigoPostal") Is DBNull.Value Then
                res.Add(New DALDTOs.DTOListaEmpresas(dtRow.Try("PK_Empresa", 0), dtRow.Try(Of String)("DesignacaoSocial", ""), dtRow.Try("NIF", 0), dtRow.Try(Of String)("Morada", ""), 0, "", "", "", dtRow.Try(Of String)("Telefone", ""), _
                                                     dtRow.Try(Of String)("Email", ""), dtRow.Try(Of String)("NaturezaJuridica", ""), dtRow.Try(Of String)("ActividadePrincipal", ""), dtRow.Try("CAE", 0), dtRow.Try(Of String)("Observacoes", ""), dtRow.Try(Of String)("RepresentanteEmpresa", ""), dtRow.Try(Of String)("CargoRepresentante", "")))
            Else
                Dim myCP3 As New DAL.T_Codigos_Postai(dtRow.Try("FK_CodigoPostal", 0))
                res.Add(New DALDTOs.DTOListaEmpresas(dtRow.Try("PK_Empresa", 0), dtRow.Try(Of String)("DesignacaoSocial", ""), dtRow.Try("NIF", 0), dtRow.Try(Of String)("Morada", ""), dtRow.Try("FK_CodigoPostal", 0), myCP3.Codigo, myCP3.CP3, myCP3.Localidade, dtRow.Try(Of String)("Telefone", ""), _
                                                     dtRow.Try(Of String)("Email", ""), dtRow.Try(Of String)("NaturezaJuridica", ""), dtRow.Try(Of String)("ActividadePrincipal", ""), dtRow.Try("CAE", 0), dtRow.Try(Of String)("Observacoes", ""), dtRow.Try(Of String)("RepresentanteEmpresa", ""), dtRow.Try(Of String)("CargoRepresentante", "")))
            End If
        Next

        Return res

    End Function

    ''' <summary>
    ''' Uses the same row-to-DTO mapping as DaListaEmpresas, filtered by primary key. The list holds
    ''' one item, or none when the id does not exist.
    ''' </summary>
    Public Function DaEmpresa(IDEmpresa As Integer) As List(Of DALDTOs.DTOListaEmpresas)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOListaEmpresas)

        dt = DB.Select.From(DAL.Empresa.Schema).Where(DAL.Empresa.Columns.Pk_Empresa).IsEqualTo(IDEmpresa).ExecuteDataSet()

        For Each dtRow As DataRow In dt.Tables(0).Rows


            If dtRow("FK_CodigoPostal") Is DBNull.Value Then
                res.Add(New DALDTOs.DTOListaEmpresas(dtRow.Try("PK_Empresa", 0), dtRow.Try(Of String)("DesignacaoSocial", ""), dtRow.Try("NIF", 0), dtRow.Try(Of String)("Morada", ""), 0, "", "", "", dtRow.Try(Of String)("Telefone", ""), _
                                                     dtRow.Try(Of String)("Email", ""), dtRow.Try(Of String)("NaturezaJuridica", ""), dtRow.Try(Of String)("ActividadePrincipal", ""), dtRow.Try("CAE", 0), dtRow.Try(Of String)("Observacoes", ""), dtRow.Try(Of String)("RepresentanteEmpresa", ""), dtRow.Try(Of String)("CargoRepresentante", "")))
            Else
                Dim myCP3 As New DAL.T_Codigos_Postai(dtRow.Try("FK_CodigoPostal", 0))
                res.Add(New DALDTOs.DTOListaEmpresas(dtRow.Try("PK_Empresa", 0), dtRow.Try(Of String)("DesignacaoSocial", ""), dtRow.Try("NIF", 0), dtRow.Try(Of String)("Morada", ""), dtRow.Try("FK_CodigoPostal", 0), myCP3.Codigo, myCP3.CP3, myCP3.Localidade, dtRow.Try(Of String)("Telefone", ""), _
                                                     dtRow.Try(Of String)("Email", ""), dtRow.Try(Of String)("NaturezaJuridica", ""), dtRow.Try(Of String)("ActividadePrincipal", ""), dtRow.Try("CAE", 0), dtRow.Try(Of String)("Observacoes", ""), dtRow.Try(Of String)("RepresentanteEmpresa", ""), dtRow.Try(Of String)("CargoRepresentante", "")))
            End If

        Next


        Return res
    End Function

    ''' <summary>
    ''' Lists the monitors of one company, sorted by name. Unlike the company lists, values go
    ''' straight from the row into the DTO with no default for DBNull.
    ''' </summary>
    Public Function DaListaMonitores(IDEmpresa As Integer) As List(Of DALDTOs.DTOMonitorEmpresa)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOMonitorEmpresa)

        dt = DB.Select.From(DAL.MonitorEmpresa.Schema).Where(DAL.MonitorEmpresa.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).OrderAsc(DAL.MonitorEmpresa.Columns.Nome).ExecuteDataSet()

        For Each dtRow As DataRow In dt.Tables(0).Rows
            res.Add(New DALDTOs.DTOMonitorEmpresa(dtRow("PK_MonitorEmpresa"), dtRow("FK_Empresa"), dtRow("Nome"), dtRow("NomeReduzido"), dtRow("Cargo"), dtRow("Telefone"), dtRow("Email")))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Saves each DTO in turn. A PK_MonitorEmpresa of 0 creates a monitor and any other value
    ''' updates that row. Each Save is separate, so if one fails, the ones before it stay saved.
    ''' </summary>
    Public Sub GravaMonitoresEmpresa(Lista As List(Of DALDTOs.DTOMonitorEmpresa), UtilizadorLOG As String)
        For Each Mon In Lista
            Dim mMonitor As New DAL.MonitorEmpresa(Mon.PK_MonitorEmpresa)

            mMonitor.Fk_Empresa = Mon.FK_Empresa
            mMonitor.Nome = Mon.Nome
            mMonitor.NomeReduzido = Mon.NomeReduzido
            mMonitor.Cargo = Mon.Cargo
            mMonitor.Telefone = Mon.Telefone
            mMonitor.EMail = Mon.Email

            mMonitor.Save(UtilizadorLOG)
        Next

    End Sub

    Public Sub ApagaMonitor(IDMonitor As Integer)
        DAL.MonitorEmpresa.Delete(IDMonitor)
    End Sub

#End Region

#Region "CONTRATOS"

    ''' <summary>
    ''' Builds a list of distinct protocol names across all companies, each paired with the company
    ''' name. Only protocols that have at least one clause in ProtocoloEmpresa appear, because both
    ''' joins are inner joins.
    ''' </summary>
    Public Function DaListaProtocolosFCTJaExistentes() As List(Of DALDTOs.DTOContratos)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOContratos)
        ' Groups by protocol name and company name and keeps the highest protocol key per group.
        ' For example, two protocols with the same name and company give a single row carrying the
        ' larger key.
        dt = DB.Select(New Aggregate(Protocolo.Pk_ProtocoloColumn, "IDProtocolo", AggregateFunction.Max), New Aggregate(DAL.Protocolo.ProtocoloXColumn, "Protocolo", AggregateFunction.GroupBy), New Aggregate(Empresa.DesignacaoSocialColumn, "NomeEmpresa", AggregateFunction.GroupBy)).From(ProtocoloEmpresa.Schema).InnerJoin(Protocolo.Pk_ProtocoloColumn, ProtocoloEmpresa.Fk_ProtocoloColumn).InnerJoin(Empresa.Pk_EmpresaColumn, ProtocoloEmpresa.Fk_EmpresaColumn).OrderAsc(Empresa.Columns.DesignacaoSocial).ExecuteDataSet()

        Dim myListaIDProtocolos As New List(Of Integer)

        For Each dtRow As DataRow In dt.Tables(0).Rows
            ' Keeps only the first row for each protocol key, in company-name order. The clause
            ' slot of the DTO is left as "" because these entries describe whole protocols.
            If myListaIDProtocolos.Contains(dtRow("IDProtocolo")) = False Then
                res.Add(New DALDTOs.DTOContratos(dtRow("IDProtocolo"), "", dtRow("Protocolo"), dtRow("NomeEmpresa")))
                myListaIDProtocolos.Add(dtRow("IDProtocolo"))
            End If
        Next


        Return res
    End Function

    ''' <summary>
    ''' Returns every clause of a company across all its protocols, in key order, which follows
    ''' insertion order for new rows.
    ''' </summary>
    Public Function DaListaProtocolosEmpresa(IDEmpresa As Integer) As List(Of DALDTOs.DTOContratos)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOContratos)

        dt = DB.Select.From(ProtocoloEmpresa.Schema).Where(DAL.ProtocoloEmpresa.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).OrderAsc(DAL.ProtocoloEmpresa.Columns.Pk_ProtocoloEmpresa).ExecuteDataSet

        For Each dtRow As DataRow In dt.Tables(0).Rows
            res.Add(New DALDTOs.DTOContratos(dtRow.Try("PK_ProtocoloEmpresa", 0), dtRow.Try(Of String)("Clausula", ""), dtRow.Try(Of String)("TituloClausula", ""), dtRow.Try(Of String)("Contrato", "")))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Same as DaListaProtocolosEmpresa but narrowed to one protocol. CopiaProtocoloEmpresa uses it
    ''' to read the clauses it duplicates.
    ''' </summary>
    Public Function DaListaProtocolosEmpresaPeloIDProtocolo(IDEmpresa As Integer, IDProtocolo As Integer) As List(Of DALDTOs.DTOContratos)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOContratos)


        dt = DB.Select.From(ProtocoloEmpresa.Schema).Where(DAL.ProtocoloEmpresa.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).And(DAL.ProtocoloEmpresa.Columns.Fk_Protocolo).IsEqualTo(IDProtocolo).OrderAsc(DAL.ProtocoloEmpresa.Columns.Pk_ProtocoloEmpresa).ExecuteDataSet


        For Each dtRow As DataRow In dt.Tables(0).Rows
            res.Add(New DALDTOs.DTOContratos(dtRow.Try("PK_ProtocoloEmpresa", 0), dtRow.Try(Of String)("Clausula", ""), dtRow.Try(Of String)("TituloClausula", ""), dtRow.Try(Of String)("Contrato", "")))
        Next

        Return res

    End Function

    ''' <summary>
    ''' Creates or updates a student's FCT enrolment and returns its key.
    ''' </summary>
    Public Function GravaMatriculaAlunoFCT(IDMatriculaAlunoFCT As Integer, IDTurma As Integer, IDAluno As Integer, IDEmpresa As Integer, IDMonitor As Integer, IDOrientador As Integer, UtilizadorLOG As String) As Integer
        Dim mFCT As DAL.MatriculaAlunoFCT

        ' With no id given, the existing enrolment is looked up by student and class, so saving
        ' again for the same pair updates that row instead of adding a second one.
        If IDMatriculaAlunoFCT = 0 Then
            Dim mFCTService As New FCTService
            IDMatriculaAlunoFCT = mFCTService.DaIDMatriculaFCT(IDAluno, IDTurma)
        End If

        mFCT = New DAL.MatriculaAlunoFCT(IDMatriculaAlunoFCT)
        mFCT.Fk_Turma = IDTurma
        mFCT.Fk_Aluno = IDAluno
        mFCT.Fk_Empresa = IDEmpresa
        mFCT.Fk_Monitor = IDMonitor
        mFCT.Fk_ProfessorOrientador = IDOrientador
        mFCT.Save(UtilizadorLOG)

        Return mFCT.Pk_MatriculaAlunoFCT
    End Function

    ''' <summary>
    ''' Creates or updates a PAP enrolment and returns its key. An id of 0 gives a new row.
    ''' </summary>
    Public Function GravaMatriculaAlunoPAP(IDMatriculaAlunoPAP As Integer, IDTurma As Integer, IDAluno As Integer, Projecto As String, IDOrientador As Integer, DataNota As String, UtilizadorLOG As String) As Integer

        Dim mPAP As New MatriculaAlunoPAP(IDMatriculaAlunoPAP)

        mPAP.Fk_Turma = IDTurma
        mPAP.Fk_Aluno = IDAluno
        mPAP.Projecto = Projecto
        mPAP.Fk_ProfessorOrientador = IDOrientador

        ' An empty DataNota clears the stored date by marking it as having no value. Any other
        ' text is converted with UtilService.CDateMinha.
        If DataNota <> "" Then
            mPAP.DataNota = UtilService.CDateMinha(DataNota)
        Else
            mPAP.DataNotaHasValue = False
        End If


        mPAP.Save(UtilizadorLOG)

        Return mPAP.Pk_MatriculaAlunoPAP

    End Function

    ''' <summary>
    ''' Lists the contract clauses attached to one student's FCT enrolment, in key order. Columns go
    ''' straight from the row with no DBNull defaults.
    ''' </summary>
    Public Function DaListaProtocolosAlunoEmpresa(IDMatriculaAlunoFCT As Integer) As List(Of DALDTOs.DTOContratos)
        Dim dt As New DataSet
        Dim res As New List(Of DALDTOs.DTOContratos)


        dt = DB.Select.From(ContratoAlunoEmpresa.Schema).Where(DAL.ContratoAlunoEmpresa.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(IDMatriculaAlunoFCT).OrderAsc(DAL.ContratoAlunoEmpresa.Columns.Pk_ContratoAlunoEmpresa).ExecuteDataSet


        For Each dtRow As DataRow In dt.Tables(0).Rows
            res.Add(New DALDTOs.DTOContratos(dtRow("PK_ContratoAlunoEmpresa"), dtRow("Clausula"), dtRow("TituloClausula"), dtRow("Contrato")))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Spreads one clause to every other FCT enrolment in the same class as the given enrolment,
    ''' skipping the given one.
    ''' </summary>
    Public Sub CopiaContratosAlunosEmpresa(IDMatriculaAlunoEmpresa As Integer, Clausula As String, Titulo As String, Contrato As String)
        Dim myDT As DataSet
        Dim myDT2 As DataSet

        ' The subquery finds the class of IDMatriculaAlunoEmpresa. The outer query returns the
        ' other enrolments of that class.
        myDT = DB.Select(DAL.MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT).From(DAL.MatriculaAlunoFCT.Schema).Where(DAL.MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT).IsNotEqualTo(IDMatriculaAlunoEmpresa).And(DAL.MatriculaAlunoFCT.Columns.Fk_Turma).In(DB.Select(DAL.MatriculaAlunoFCT.Columns.Fk_Turma).From(DAL.MatriculaAlunoFCT.Schema).Where(DAL.MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT).IsEqualTo(IDMatriculaAlunoEmpresa)).ExecuteDataSet

        For Each dtRow As DataRow In myDT.Tables(0).Rows
            ' Clause and title are matched with LIKE. Any % or _ in the text therefore acts as a
            ' wildcard when checking for an existing copy.
            myDT2 = DB.Select(DAL.ContratoAlunoEmpresa.Columns.Pk_ContratoAlunoEmpresa).From(ContratoAlunoEmpresa.Schema).Where(DAL.ContratoAlunoEmpresa.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(dtRow("Pk_MatriculaAlunoFCT")).And(ContratoAlunoEmpresa.Columns.Clausula).Like(Clausula).And(ContratoAlunoEmpresa.Columns.TituloClausula).Like(Titulo).ExecuteDataSet

            ' A clause is added only where no clause with the same clause text and title exists
            ' yet, so running the copy twice does not duplicate it.
            If myDT2.Tables(0).Rows.Count = 0 Then
                Dim myCont As New DAL.ContratoAlunoEmpresa(0)

                myCont.Fk_MatriculaAlunoFCT = dtRow("Pk_MatriculaAlunoFCT")
                myCont.Clausula = Clausula
                myCont.TituloClausula = Titulo
                myCont.Contrato = Contrato

                myCont.Save()

            End If

        Next

    End Sub

    ''' <summary>
    ''' Creates the clause when IDClausula is 0 and otherwise overwrites it. The clause is tied to
    ''' company, protocol and school year together.
    ''' </summary>
    Public Sub GravaClausulaProtocolo(IDClausula As Integer, IDEmpresa As Integer, IDProtocolo As Integer, AnoLectivo As Integer, Titulo As String, Clausula As String, Descricao As String, UtilizadorLOG As String)
        Dim mProtocolo As New DAL.ProtocoloEmpresa(IDClausula)
        mProtocolo.Fk_Empresa = IDEmpresa
        mProtocolo.AnoLectivo = AnoLectivo

        mProtocolo.Clausula = Clausula
        mProtocolo.TituloClausula = Titulo
        mProtocolo.Contrato = Descricao
        mProtocolo.Fk_Protocolo = IDProtocolo

        mProtocolo.Save(UtilizadorLOG)

    End Sub

    Public Sub ApagaClausulaEmpresa(IDClausula As Integer)
        DAL.ProtocoloEmpresa.Delete(IDClausula)
    End Sub

    ''' <summary>
    ''' Copies a protocol and all its clauses to another company under a new protocol with the same
    ''' name. The clauses are stored with the given school year.
    ''' </summary>
    Public Sub CopiaProtocoloEmpresa(IDProtocoloACopiar As Integer, IDNovaEmpresa As Integer, AnoLectivo As Integer, UtilizadorLOG As String)
        Dim myProtocolo As New Protocolo(IDProtocoloACopiar)
        Dim myNovoProto As New Protocolo(0)
        myNovoProto.Fk_Empresa = IDNovaEmpresa
        myNovoProto.ProtocoloX = myProtocolo.ProtocoloX
        ' The new protocol must be saved before the loop, because the clauses below need its
        ' generated Pk_Protocolo.
        myNovoProto.Save()

        Dim myListaClausulas As List(Of DALDTOs.DTOContratos)

        ' The source clauses are selected by the source protocol's own company, not by
        ' IDNovaEmpresa.
        myListaClausulas = DaListaProtocolosEmpresaPeloIDProtocolo(myProtocolo.Fk_Empresa, IDProtocoloACopiar)

        For Each Cla As DALDTOs.DTOContratos In myListaClausulas
            ' Passing 0 as the clause id makes every copy a new ProtocoloEmpresa row, so the
            ' source clauses are left untouched.
            GravaClausulaProtocolo(0, IDNovaEmpresa, myNovoProto.Pk_Protocolo, AnoLectivo, Cla.TituloClausula, Cla.Clausula, Cla.Contrato, UtilizadorLOG)
        Next

    End Sub

    ''' <summary>
    ''' Assembles a summary DTO for one FCT enrolment by loading the enrolment, then the student,
    ''' company, monitor and supervising teacher from its foreign keys.
    ''' </summary>
    Public Function DaDadosMatriculaAlunoFCT(IDMatriculaFCT As Integer) As DALDTOs.DTOAlunosFCT
        Dim uService As New UtilService

        Dim myMatAlunoEmpresa As New DAL.MatriculaAlunoFCT(IDMatriculaFCT)
        Dim myAluno As New Entidade
        myAluno.LoadAluno(myMatAlunoEmpresa.Fk_Aluno)
        Dim myEmpresa As New DAL.Empresa(myMatAlunoEmpresa.Fk_Empresa)
        Dim myMon As New DAL.MonitorEmpresa(myMatAlunoEmpresa.Fk_Monitor)
        Dim myProf As New BriteRix.DALIDENT.Professor(myMatAlunoEmpresa.Fk_ProfessorOrientador)

        ' When the teacher's short name is blank or only spaces, the name is derived from the full
        ' name with DaNomeReduzido. IIf evaluates both branches, so DaNomeReduzido runs either
        ' way.
        Return New DALDTOs.DTOAlunosFCT(IDMatriculaFCT, myAluno.Processo, 0, myMatAlunoEmpresa.Fk_Aluno, myAluno.Nome, myMatAlunoEmpresa.Fk_Empresa, myEmpresa.DesignacaoSocial, myMatAlunoEmpresa.Fk_Monitor, myMon.Nome, myMon.NomeReduzido, myMatAlunoEmpresa.Fk_ProfessorOrientador, myProf.Nome, CStr(IIf(Trim(myProf.NomeReduzido) = "", uService.DaNomeReduzido(myProf.Nome), myProf.NomeReduzido)))

    End Function

    ''' <summary>
    ''' Creates or updates one contract clause of a student's enrolment and returns its key. Pass 0
    ''' to add a clause.
    ''' </summary>
    Public Function GravaContratoAlunoEmpresa(IDClausula As Integer, IDMatriculaAlunoFCT As Integer, Titulo As String, Clausula As String, Contrato As String) As Integer
        Dim myContr As New DAL.ContratoAlunoEmpresa(IDClausula)

        myContr.Fk_MatriculaAlunoFCT = IDMatriculaAlunoFCT
        myContr.TituloClausula = Titulo
        myContr.Clausula = Clausula
        myContr.Contrato = Contrato

        myContr.Save()

        Return myContr.Pk_ContratoAlunoEmpresa
    End Function

#End Region

#Region "FCT"

    ''' <summary>
    ''' Returns the attendance entries of one FCT enrolment in date order. A null Faltou is read as
    ''' False, meaning no absence.
    ''' </summary>
    Public Function DaListaAssiduidadeAlunoFCT(IDMatriculaAlunoFCT As Integer) As List(Of DALDTOs.DTOFCTAssiduidade)
        Dim dt As DataSet
        Dim res As New List(Of DALDTOs.DTOFCTAssiduidade)

        dt = DB.Select.From(MatriculaAlunoAssiduidadeFCT.Schema).Where(MatriculaAlunoAssiduidadeFCT.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(IDMatriculaAlunoFCT).OrderAsc(MatriculaAlunoAssiduidadeFCT.Columns.Data).ExecuteDataSet()
        Dim myFaltou As Boolean
        For Each dtRow As DataRow In dt.Tables(0).Rows
            myFaltou = dtRow.Try(Of Boolean)("Faltou", False)
            res.Add(New DALDTOs.DTOFCTAssiduidade(dtRow("PK_MatriculaAlunoAssiduidadeFCT"), dtRow("Fk_MatriculaAlunoFCT"), dtRow("Data"), dtRow("Horas"), myFaltou))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Creates or updates an attendance entry and returns its key.
    ''' </summary>
    Public Function GravaAssiduidadeAlunoFCT(IDMatriculaAssiduidade As Integer, IDMatriculaFCT As Integer, Data As Date, Horas As Double, Faltou As Boolean, LogUtilizadorIP As String) As Integer
        Dim myAss As New MatriculaAlunoAssiduidadeFCT(IDMatriculaAssiduidade)

        myAss.Fk_MatriculaAlunoFCT = IDMatriculaFCT
        ' Only the date part is stored. For example, a value with a time of 14:30 is saved at
        ' midnight of that day, so entries compare by day.
        myAss.Data = Data.Date
        myAss.Horas = Horas
        myAss.Faltou = Faltou

        myAss.Save(LogUtilizadorIP)

        Return myAss.Pk_MatriculaAlunoAssiduidadeFCT
    End Function

    Public Sub ApagaAssiduidadeAlunoFCT(ID As Integer)
        MatriculaAlunoAssiduidadeFCT.Delete(ID)
    End Sub

#End Region

#Region "PAP's"

    ''' <summary>
    ''' Lists supervisor summaries, newest first. TipoSumario chooses the query, and a value of
    ''' "PAP" takes precedence over the id checks.
    ''' </summary>
    Public Function DaListaSumariosOrientadorAluno(IDMatriculaAlunoFCT As Integer, IDTurma As Integer, IDProfessorPAP As Integer, TipoSumario As String) As List(Of DALDTOs.DTOSumarioOrientadorAluno)
        Dim dt As DataSet
        Dim res As New List(Of DALDTOs.DTOSumarioOrientadorAluno)

        dt = New DataSet

        ' The PAP branch joins summaries to PAP enrolments through Fk_MatriculaAlunoFCT, which
        ' holds the PAP enrolment key for PAP summaries, as GravaSumarioPAP writes. It returns all
        ' of the teacher's PAP summaries for the class's school year, not only for IDTurma, and
        ' ignores IDMatriculaAlunoFCT.
        If TipoSumario = "PAP" Then
            Dim myTurma As New DAL.Turma(IDTurma)
            dt = DB.Select(DAL.SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno, DAL.SumarioOrientadorAluno.Columns.DataSumario, DAL.SumarioOrientadorAluno.Columns.Sumario, DAL.SumarioOrientadorAluno.Columns.HoraInicioSumario, DAL.SumarioOrientadorAluno.Columns.HoraFimSumario, DAL.SumarioOrientadorAluno.Columns.Fk_TipoSumario). _
    From(SumarioOrientadorAluno.Schema).InnerJoin(MatriculaAlunoPAP.Pk_MatriculaAlunoPAPColumn, SumarioOrientadorAluno.Fk_MatriculaAlunoFCTColumn).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.MatriculaAlunoPAP.Fk_TurmaColumn). _
    Where(DAL.MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).IsEqualTo(IDProfessorPAP).And(DAL.Turma.Columns.AnoLectivo).IsEqualTo(myTurma.AnoLectivo).And(SumarioOrientadorAluno.Columns.TipoSumario).Like(TipoSumario).OrderDesc(SumarioOrientadorAluno.Columns.DataSumario).ExecuteDataSet
        ElseIf IDMatriculaAlunoFCT = 0 Then
            ' With no enrolment given, this branch returns all summaries of the teacher's FCT
            ' students in that class.
            dt = DB.Select.From(SumarioOrientadorAluno.Schema).InnerJoin(MatriculaAlunoFCT.Pk_MatriculaAlunoFCTColumn, DAL.SumarioOrientadorAluno.Fk_MatriculaAlunoFCTColumn).Where(DAL.MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador).IsEqualTo(IDProfessorPAP).And(DAL.MatriculaAlunoFCT.Columns.Fk_Turma).IsEqualTo(IDTurma).And(DAL.SumarioOrientadorAluno.Columns.TipoSumario).Like(TipoSumario).OrderDesc(SumarioOrientadorAluno.Columns.DataSumario).ExecuteDataSet
        Else
            ' Otherwise only the summaries of the given enrolment are returned.
            dt = DB.Select.From(SumarioOrientadorAluno.Schema).Where(DAL.SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT).IsEqualTo(IDMatriculaAlunoFCT).And(DAL.SumarioOrientadorAluno.Columns.TipoSumario).Like(TipoSumario).OrderDesc(SumarioOrientadorAluno.Columns.DataSumario).ExecuteDataSet
        End If


        For Each dtRow As DataRow In dt.Tables(0).Rows
            ' Missing start and end times default to "00:00", the same value GravaSumarioPAP
            ' writes for new PAP summaries.
            Dim DOIni As String = "00:00"
            Dim DOFim As String = "00:00"

            If dtRow("HoraInicioSumario") Is DBNull.Value = False Then DOIni = dtRow("HoraInicioSumario")
            If dtRow("HoraFimSumario") Is DBNull.Value = False Then DOFim = dtRow("HoraFimSumario")

            res.Add(New DALDTOs.DTOSumarioOrientadorAluno(dtRow("PK_SumarioOrientadorAluno"), UtilService.CDateMinha(dtRow("DataSumario")), DOIni, DOFim, dtRow("Sumario"), dtRow.Try(Of Integer)("Fk_TipoSumario", 0)))
        Next

        Return res

    End Function

    ''' <summary>
    ''' Saves each summary in the list against one enrolment. The single TipoSumario argument is
    ''' stamped on every row, whatever type the rows had before.
    ''' </summary>
    Public Sub GravaSumarioOrientadorAluno(IDMatriculaAlunoFCT As Integer, Lista As List(Of DALDTOs.DTOSumarioOrientadorAluno), TipoSumario As String, UtilizadorLOG As String)
        For Each mSumario As DALDTOs.DTOSumarioOrientadorAluno In Lista
            Dim myO As New SumarioOrientadorAluno(mSumario.PK_SumarioOrientadorAluno)

            myO.Fk_MatriculaAlunoFCT = IDMatriculaAlunoFCT
            myO.DataSumario = mSumario.DataSumario
            myO.Sumario = mSumario.Sumario
            myO.HoraInicioSumario = mSumario.Hora_Inicio
            myO.HoraFimSumario = mSumario.Hora_Fim
            myO.TipoSumario = TipoSumario
            myO.Fk_TipoSumario = mSumario._FKTipoSumario

            myO.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Creates or updates a PAP summary. The PAP enrolment key is stored in the
    ''' Fk_MatriculaAlunoFCT column, and the date keeps only its day part.
    ''' </summary>
    Public Sub GravaSumarioPAP(IDSumario As Integer, IDMatriculaAlunoPAP As Integer, DataSumario As Date, TextoSumario As String, UtilizadorLOG As String)
        Dim mPAP As New SumarioOrientadorAluno(IDSumario)

        mPAP.Fk_MatriculaAlunoFCT = IDMatriculaAlunoPAP
        mPAP.DataSumario = DataSumario.Date
        mPAP.Sumario = TextoSumario
        mPAP.TipoSumario = "PAP"

        ' Default times are set only on new rows, so editing an existing summary keeps the times
        ' it already has.
        If mPAP.IsNew Then
            mPAP.HoraInicioSumario = "00:00"
            mPAP.HoraFimSumario = "00:00"
        End If

        mPAP.Save(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Writes a log entry and then deletes the summary. The log is written before the delete runs,
    ''' so it exists even if the delete fails.
    ''' </summary>
    Public Sub ApagaSumarioPAP(IDSumario As Integer, EnderecoIP As String, Utilizador As String)
        Dim myL As New LogService

        myL.SaveLog("APAGOU SUMÁRIO PAP", EnderecoIP, "Apagou Sumário PK:" & IDSumario & "", "", Nothing, Utilizador)

        DAL.SumarioOrientadorAluno.Delete(IDSumario)
    End Sub

    ''' <summary>
    ''' Lists every student placed at a company, with the school year and class label, sorted by
    ''' school year. Each row triggers a separate student load to get the name.
    ''' </summary>
    Public Function DaRelacaoAlunosEmpresa(IDEmpresa As Integer) As List(Of DALDTOs.DTORelacaoAlunosEmpresa)
        Dim dt As DataSet
        Dim res As New List(Of DALDTOs.DTORelacaoAlunosEmpresa)

        dt = DB.Select(DAL.MatriculaAlunoFCT.Columns.Fk_Aluno, DAL.Turma.Columns.AnoLectivo, DAL.MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT, DAL.Turma.Columns.Fk_Ano, DAL.Turma.Columns.Pk_Turma, DAL.Turma.Columns.Designacao).
            From(DAL.MatriculaAlunoFCT.Schema).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.MatriculaAlunoFCT.Fk_TurmaColumn).
            Where(DAL.MatriculaAlunoFCT.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).OrderAsc(DAL.Turma.Columns.AnoLectivo).ExecuteDataSet

        For Each dtRow As DataRow In dt.Tables(0).Rows
            Dim myAluno As New Entidade
            myAluno.LoadAluno(dtRow("FK_Aluno"))
            Dim myAnoL As String
            Dim myCA As String = ""

            ' FK_Ano values 14, 15 and 16 each map to a fixed prefix in front of the class
            ' designation. Any other value leaves the label as "".
            Select Case CInt(dtRow("FK_Ano"))
                Case 14
                    myCA = "10(1) - " & dtRow("Designacao")
                Case 15
                    myCA = "11(2) - " & dtRow("Designacao")
                Case 16
                    myCA = "12(3) - " & dtRow("Designacao")
            End Select

            ' Formats the school year as start year, slash, and the last two digits of the next
            ' year. For example, 2019 becomes "2019/" plus Mid("2020", 3, 2), giving "2019/20".
            myAnoL = dtRow("AnoLectivo") & "/" & Mid(CStr(CInt(dtRow("AnoLectivo")) + 1), 3, 2)
            res.Add(New DALDTOs.DTORelacaoAlunosEmpresa(myAnoL, myAluno.Nome, dtRow("FK_Aluno"), dtRow("Pk_MatriculaAlunoFCT"), myCA, dtRow("PK_Turma")))

        Next

        Return res
    End Function

    ''' <summary>
    ''' Returns True only when no FCT enrolment references the company.
    ''' </summary>
    Public Function VerificaPodeApagarEmpres(IDEmpresa As Integer) As Boolean
        Dim dt As DataSet

        dt = DB.Select(DAL.MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT).From(DAL.MatriculaAlunoFCT.Schema).Where(DAL.MatriculaAlunoFCT.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).ExecuteDataSet

        If dt.Tables(0).Rows.Count = 0 Then Return True Else Return False
    End Function

#End Region

#Region "JURI PAP"

    ''' <summary>
    ''' Lists the jury members of a PAP enrolment in name order. A null grade is returned as 0.
    ''' </summary>
    Public Function DaListaJurisPAP(IDMatriculaAlunoPAP As Integer) As List(Of DALDTOs.DTOJuriPAP)
        Dim res As New List(Of DALDTOs.DTOJuriPAP)
        Dim dt As New DataSet
        Dim myNota As Double

        dt = DB.Select.From(DAL.MatriculaAlunoPAPJuri.Schema).Where(DAL.MatriculaAlunoPAPJuri.Columns.Fk_MatriculaAlunoPAP).IsEqualTo(IDMatriculaAlunoPAP).OrderAsc(DAL.MatriculaAlunoPAPJuri.Columns.NomeJuri).ExecuteDataSet

        For Each dtRow As DataRow In dt.Tables(0).Rows
            myNota = 0
            If dtRow("Nota") Is DBNull.Value = False Then myNota = dtRow("Nota")
            res.Add(New DALDTOs.DTOJuriPAP(dtRow("PK_MatriculaAlunoPAPJuri"), dtRow("FK_MatriculaAlunoPAP"), dtRow("NomeJuri"), myNota))
        Next

        Return res
    End Function

    ''' <summary>
    ''' Loads the minutes by the PAP enrolment foreign key instead of by their own primary key.
    ''' </summary>
    Public Function DaActaJuriPAP(IDMatriculaPAP As Integer) As String
        Dim myActa As New DAL.MatriculaAlunoPAPJuriActum(DAL.MatriculaAlunoPAPJuriActum.Columns.Fk_MatriculaAlunoPAP, IDMatriculaPAP)

        Return myActa.Acta
    End Function

    ''' <summary>
    ''' Creates or updates jury members from the DTOs. Web decides whether grades come from the
    ''' input.
    ''' </summary>
    Public Sub GravaJuriPAP(Lista As List(Of DALDTOs.DTOJuriPAP), Web As Boolean, UtilizadorLOG As String)
        For Each Jur As DALDTOs.DTOJuriPAP In Lista
            Dim myJ As New DAL.MatriculaAlunoPAPJuri(Jur.PK_MatriculaAlunoPAPJuri)
            myJ.Fk_MatriculaAlunoPAP = Jur.FK_MatriculaAlunoPAP
            myJ.NomeJuri = Jur.NomeJuri

            ' With Web set, the grade is taken from the DTO. Otherwise only new members get a
            ' grade of 0, and existing members keep the grade already stored.
            If Web Then myJ.Nota = Jur.Nota_Juri Else If myJ.IsNew Then myJ.Nota = 0

            myJ.Save(UtilizadorLOG)

        Next
    End Sub

    ''' <summary>
    ''' Looks up the minutes by PAP enrolment, so there is one set per enrolment, updated in place
    ''' when it exists.
    ''' </summary>
    Public Sub GravaActaJuriPAP(IDMatriculaPAP As Integer, TextoActa As String, UtilizadorLOG As String)
        Dim mActa As New DAL.MatriculaAlunoPAPJuriActum(DAL.MatriculaAlunoPAPJuriActum.Columns.Fk_MatriculaAlunoPAP, IDMatriculaPAP)

        ' The foreign key is set explicitly because, when no minutes matched the lookup, the new
        ' record does not have it yet.
        mActa.Fk_MatriculaAlunoPAP = IDMatriculaPAP
        mActa.Acta = TextoActa

        mActa.Save(UtilizadorLOG)
    End Sub

    Public Sub ApagaJuriPAP(IDJuriPAP As Integer)
        DAL.MatriculaAlunoPAPJuri.Delete(IDJuriPAP)
    End Sub

    ''' <summary>
    ''' Writes a log entry, then removes the enrolment's jury rows before the enrolment itself, so
    ''' no jury row is left pointing at a deleted enrolment.
    ''' </summary>
    Public Sub ApagaMatriculaPAP(IDPAP As Integer, EnderecoIP As String, Utilizador As String)
        Dim myL As New LogService

        myL.SaveLog("APAGOU MATRICULA PAP", EnderecoIP, "Apagou Matricula PK:" & IDPAP & "", "", Nothing, Utilizador)

        DAL.MatriculaAlunoPAPJuri.Delete(DAL.MatriculaAlunoPAPJuri.Columns.Fk_MatriculaAlunoPAP, IDPAP)
        DAL.MatriculaAlunoPAP.Delete(IDPAP)

    End Sub

#End Region

#Region "PROTOCOLOS/EMPRESAS"

    ''' <summary>
    ''' Creates or updates a company from the DTO and returns its key. An id of 0 gives a new row.
    ''' </summary>
    Public Function GravaEmpresa(IDEmpresa As Integer, IDEscola As Integer, Emp As DALDTOs.DTOListaEmpresas, UtilizadorLOG As String) As Integer
        Dim myNova As New DAL.Empresa(IDEmpresa)

        myNova.Fk_Escola = IDEscola
        myNova.DesignacaoSocial = Emp.DesignacaoSocial
        myNova.Nif = Emp.NIF
        myNova.Morada = Emp.Morada
        ' A company read with no postal code carries 0 in its DTO, and that 0 is the value written
        ' back here.
        myNova.Fk_CodigoPostal = Emp.FK_CodigoPostal
        myNova.Telefone = Emp.Telefone
        myNova.EMail = Emp.Email
        myNova.NaturezaJuridica = Emp.NaturezaJuridica
        myNova.ActividadePrincipal = Emp.ActividadePrincipal
        myNova.Cae = Emp.CAE
        myNova.RepresentanteEmpresa = Emp.RepresentanteEmpresa
        myNova.CargoRepresentante = Emp.CargoRepresentante
        myNova.Observacoes = Emp.Observacoes

        myNova.Save(UtilizadorLOG)

        Return myNova.Pk_Empresa
    End Function

    ''' <summary>
    ''' Returns the protocol of the lowest-keyed clause for a company and school year. It returns 0
    ''' when there is no such clause or when its protocol column is null.
    ''' </summary>
    Public Function DaIDProtocolo(IDEmpresa As Integer, AnoLectivo As Integer) As Integer
        Dim Protocolo As New DataSet

        Protocolo = DB.Select(DAL.ProtocoloEmpresa.Columns.Fk_Protocolo).From(DAL.ProtocoloEmpresa.Schema).Where(DAL.ProtocoloEmpresa.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).And(DAL.ProtocoloEmpresa.Columns.AnoLectivo).IsEqualTo(AnoLectivo).OrderAsc(DAL.ProtocoloEmpresa.Columns.Pk_ProtocoloEmpresa).ExecuteDataSet

        If Protocolo.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            If Protocolo.Tables(0).Rows(0)(0) Is DBNull.Value Then Return 0
            Return CInt(Protocolo.Tables(0).Rows(0)(0))
        End If
    End Function

    ''' <summary>
    ''' Maps protocol key to protocol name for one company, sorted by name. Keys are primary keys,
    ''' so Add does not meet a duplicate.
    ''' </summary>
    Public Function DaListaIDProtocolosDaEmpresa(IDEmpresa As Integer) As Dictionary(Of Integer, String)
        Dim dt As New DataSet
        Dim res As New Dictionary(Of Integer, String)

        dt = DB.Select.From(Protocolo.Schema).Where(Protocolo.Columns.Fk_Empresa).IsEqualTo(IDEmpresa).OrderAsc(Protocolo.Columns.ProtocoloX).ExecuteDataSet

        For Each dtRow As DataRow In dt.Tables(0).Rows
            res.Add(dtRow("PK_Protocolo"), dtRow("Protocolo"))
        Next

        Return res

    End Function

    ''' <summary>
    ''' Returns True when another protocol of the same company already uses this name. Excluding
    ''' IDProtocolo lets a protocol keep its own name when edited. Pass 0 when checking a new
    ''' protocol.
    ''' </summary>
    Public Function VerificaNomeProtocoloJaExiste(IDEmpresa As Integer, Protocolo As String, IDProtocolo As Integer) As Boolean
        Dim dt As DataSet

        dt = DB.Select(DAL.Protocolo.Columns.Pk_Protocolo).From(DAL.Protocolo.Schema).Where(DAL.Protocolo.Columns.Fk_Empresa).IsEqualTo(IDEmpresa). _
        And(DAL.Protocolo.Columns.Pk_Protocolo).IsNotEqualTo(IDProtocolo). _
        And(DAL.Protocolo.Columns.ProtocoloX).IsEqualTo(Protocolo).ExecuteDataSet
        If dt.Tables(0).Rows.Count = 0 Then Return False
        If dt.Tables(0).Rows(0)(0) Is DBNull.Value Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Creates or renames a protocol. Callers can run VerificaNomeProtocoloJaExiste first, because
    ''' this method saves without checking for a duplicate name.
    ''' </summary>
    Public Sub GravaProtocolo(IDProtocolo As Integer, IDEmpresa As Integer, Protocolo As String, UtilizadorLOG As String)
        Dim myP As New DAL.Protocolo(IDProtocolo)

        myP.Fk_Empresa = IDEmpresa
        myP.ProtocoloX = Protocolo

        myP.Save(UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Returns True only when no clause in ProtocoloEmpresa references the protocol.
    ''' </summary>
    Public Function VerificaPodeApagarProtocolo(IDProtocolo As Integer) As Boolean
        Dim dt As DataSet

        dt = DB.Select(DAL.ProtocoloEmpresa.Columns.Pk_ProtocoloEmpresa).From(DAL.ProtocoloEmpresa.Schema).Where(DAL.ProtocoloEmpresa.Columns.Fk_Protocolo).IsEqualTo(IDProtocolo).ExecuteDataSet
        If dt.Tables(0).Rows.Count = 0 Then Return True
        If dt.Tables(0).Rows(0)(0) Is DBNull.Value Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Deletes the protocol by key. VerificaPodeApagarProtocolo reports whether clauses still
    ''' reference it.
    ''' </summary>
    Public Sub ApagaProtocolo(IDProtocolo As Integer)
        DAL.Protocolo.Delete(IDProtocolo)
    End Sub

#End Region

End Class
End Namespace
