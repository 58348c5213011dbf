' Reads and changes personnel records and their service-time history through SubSonic queries,
' turning result rows into DTOs. Staff lists for salary administration are filtered by active
' flag, responsible employee and teaching type. Deleting a person is a soft delete that also
' writes a log entry and removes that person's profile memberships from the separate users
' database. Salary steps are either found by exact match or inserted as new additional steps.
' Service-time rows are filled in from lookup tables held in memory and from each row's absences,
' which DaListaPessoalTempoServico gets by calling DaListaPessoalTempoServicoFaltas once per row.
Imports System.Data.SqlClient
Imports SubSonic.Utilities
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Imports TalroZo.DALDTOs
Imports TalroZo.BaseDados_DTOs

Namespace Pessoal
Partial Public Class PessoalService


 ''' <summary>
 ''' Returns the staff whose responsible employee is IDFuncResponsavel, whose Activo matches Ativo,
 ''' who are not deleted and whose AbonadoNestaEscola is not 0, sorted by Nome.
 ''' UsaGestaoProcessosVencimentos chooses the column that holds the responsible employee:
 ''' Fk_FuncionarioResponsavelVenc when True, Id_FuncResponsavel when False. TipoDocente adds a
 ''' filter on Docente: 0 adds none, 1 keeps rows matching "S" and 2 keeps rows matching "N". Apart
 ''' from these differences, the six queries select the same eight columns.
 ''' </summary>
 Public Function DaListaPessoalParaAdministrativo_Vencimentos(ByVal Ativo As Boolean, ByVal IDFuncResponsavel As Integer, ByVal TipoDocente As Integer, ByVal UsaGestaoProcessosVencimentos As Boolean) As List(Of DTOListaPessoal)

  Dim ResDTOListaPessoal As New List(Of DTOListaPessoal)
  Dim serUtil As New GLOBAL_.UtilService
  Dim ds As New DataSet

  Select Case TipoDocente
   Case 0  'Docente ou não docente
    If UsaGestaoProcessosVencimentos Then
     ' IIf(Ativo, 1, 0) turns the Boolean into the 1 or 0 stored in Activo, so Ativo False lists
     ' only inactive staff rather than all staff.
     ds = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, _
                    GalmelioDal.DALPESSOAL.Pessoal.Columns.Email, GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo, GalmelioDal.DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
         .From(GalmelioDal.DALPESSOAL.Pessoal.Schema) _
         .Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
         .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
         .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Fk_FuncionarioResponsavelVenc).IsEqualTo(IDFuncResponsavel) _
         .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0) _
         .OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet()
    Else
     ds = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, _
                     GalmelioDal.DALPESSOAL.Pessoal.Columns.Email, GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo, GalmelioDal.DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
         .From(GalmelioDal.DALPESSOAL.Pessoal.Schema) _
         .Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
         .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
         .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Id_FuncResponsavel).IsEqualTo(IDFuncResponsavel) _
         .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0) _
         .OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet
    End If

   Case 1  'Docente
    If UsaGestaoProcessosVencimentos Then
     ' Same filters as the case 0 query, plus Docente Like "S".
     ds = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, _
                    GalmelioDal.DALPESSOAL.Pessoal.Columns.Email, GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo, GalmelioDal.DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
           .From(GalmelioDal.DALPESSOAL.Pessoal.Schema) _
           .Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Fk_FuncionarioResponsavelVenc).IsEqualTo(IDFuncResponsavel) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente).Like("S") _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0) _
           .OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet

    Else
     ds = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, _
                    GalmelioDal.DALPESSOAL.Pessoal.Columns.Email, GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo, GalmelioDal.DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
           .From(GalmelioDal.DALPESSOAL.Pessoal.Schema) _
           .Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Id_FuncResponsavel).IsEqualTo(IDFuncResponsavel) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente).Like("S") _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0) _
           .OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet
    End If

   Case 2  'Não Docente   
    If UsaGestaoProcessosVencimentos Then
     ' Same filters as the case 0 query, plus Docente Like "N".
     ds = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, _
                    GalmelioDal.DALPESSOAL.Pessoal.Columns.Email, GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo, GalmelioDal.DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
           .From(GalmelioDal.DALPESSOAL.Pessoal.Schema) _
           .Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Fk_FuncionarioResponsavelVenc).IsEqualTo(IDFuncResponsavel) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente).Like("N") _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0) _
           .OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet
    Else
     ds = DB.Select(GalmelioDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal, GalmelioDal.DALPESSOAL.Pessoal.Columns.Numproc, GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome, GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente, GalmelioDal.DALPESSOAL.Pessoal.Columns.Cf, _
                       GalmelioDal.DALPESSOAL.Pessoal.Columns.Email, GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo, GalmelioDal.DALPESSOAL.Pessoal.EmailInstitucionalColumn.QualifiedName) _
           .From(GalmelioDal.DALPESSOAL.Pessoal.Schema) _
           .Where(GalmelioDal.DALPESSOAL.Pessoal.Columns.Activo).IsEqualTo(IIf(Ativo, 1, 0)) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Deleted).IsEqualTo(0) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Id_FuncResponsavel).IsEqualTo(IDFuncResponsavel) _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.Docente).Like("N") _
           .And(GalmelioDal.DALPESSOAL.Pessoal.Columns.AbonadoNestaEscola).IsNotEqualTo(0) _
           .OrderAsc(GalmelioDal.DALPESSOAL.Pessoal.Columns.Nome).ExecuteDataSet
    End If


  End Select

  ' Each column is read through DataRows.Try, which is given a default of 0, an empty string or
  ' False for when the value cannot be read.
  For Each dr As DataRow In ds.Tables(0).Rows
   Dim CF = DataRows.[Try](Of String)(dr, "CF", "")
   Dim EmailPessoal = DataRows.[Try](Of String)(dr, "Email", "")

   ResDTOListaPessoal.Add(New DTOListaPessoal(DataRows.[Try](Of Integer)(dr, "Pk_Pessoal", 0), _
                                    DataRows.[Try](Of Integer)(dr, "NumProc", 0), _
                                    DataRows.[Try](Of String)(dr, "Nome", ""), _
                                    Trim(DataRows.[Try](Of String)(dr, "Docente", "")), _
                                    CF, _
                                    EmailPessoal, _
                                    "", _
                                    DataRows.[Try](Of Boolean)(dr, "Activo", False), _
                                    DataRows.[Try](Of String)(dr, "EmailInstitucional", ""), _
                                    False))
  Next


  Return ResDTOListaPessoal


 End Function

 ''' <summary>
 ''' Soft-deletes an employee. The Pessoal row is kept, with Deleted set and its user-account link
 ''' negated. A log entry is written, and the employee's profile memberships for the
 ''' GestPessoalAcores application are deleted from the users database.
 ''' </summary>
 Public Sub ApagaPessoal(ByVal IDFuncionario As Integer, ByVal LogUtilizadorIP As String)

  Dim fun As New GalmelioDal.DALPESSOAL.Pessoal(IDFuncionario)
  Dim serv As New GLOBAL_.UtilService


  fun.Deleted = True

  If fun.Fk_TabelaUtilizadoresHasValue Then
   ' The stored link is negated, so 57 becomes -57; the number stays on the row, but the row no
   ' longer holds the positive key. A link of 0 stays 0.
   fun.Fk_TabelaUtilizadores = -1 * fun.Fk_TabelaUtilizadores
  End If

  ' The record is saved before the log entry and the membership deletes, so the soft delete is
  ' already stored if those later steps fail.
  fun.Save(LogUtilizadorIP)

  Dim serviceTabGer As New TabelasGeraisService
  ' The log text uses Nome and Numproc from the record loaded above, so it names the employee even
  ' though the row is now marked deleted.
  serviceTabGer.SaveRegistoLOG(Now.Year, "APAGOU FUNCIONARIO", "Apagou o Funcionário PK:" & IDFuncionario & " Nome:" & fun.Nome & " Processo:" & fun.Numproc & "", Nothing, LogUtilizadorIP)

  ' Fk_TabelaUtilizadores already holds the negated value at this point, so the profile lookup
  ' below receives it negated back to the value it had before this call.
  If fun.Fk_TabelaUtilizadoresHasValue AndAlso fun.Fk_TabelaUtilizadores <> 0 Then

   ' This runs only for a non-zero link: a link that was 0 is still 0 after negation and is
   ' excluded by the condition above.
   Dim ListPKsUtilizadorNoPerfil As List(Of Integer) = getPKsUtilizadorNoPerfilDaAplicacao(-1 * fun.Fk_TabelaUtilizadores, "GestPessoalAcores")

   Dim strUpdateIDTabUtiliz As String = ""

   ' Each membership key is deleted by its own parameterized statement on the users connection
   ' from BuildConnectionUtilizadores, not on the personnel database. An empty list deletes
   ' nothing.
   For I As Integer = 0 To ListPKsUtilizadorNoPerfil.Count - 1
    strUpdateIDTabUtiliz = "DELETE FROM UtilizadorNoPerfil WHERE (PK_UtilizadorNoPerfil = @PK_UtilizadorNoPerfil)"

    SQL.X( _
          GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.BuildConnectionUtilizadores(), _
          strUpdateIDTabUtiliz, _
          SQL.Parameter(Of Integer)("PK_UtilizadorNoPerfil", ListPKsUtilizadorNoPerfil(I)))

   Next

  End If


 End Sub

 ''' <summary>
 ''' Returns the key of the salary step (Escalo) in the category's step group that matches Escalao,
 ''' Indice, Anos and Vencimento, and inserts a new step when none matches. PosicaoRemuneratoria is
 ''' stored on insert but not used in the match, so an existing step with a different value is
 ''' returned unchanged.
 ''' </summary>
 Public Function AlteraIndiceManualmente(ByVal IDCategoriaProf As Integer, ByVal Escalao As String, ByVal Anos As Integer, ByVal Indice As Integer, _
                                          ByVal Vencimento As Double, _
                                          ByVal PosicaoRemuneratoria As String, ByVal LogUtilizadorIP As String) As Integer


  ' The step group is loaded by its IDCategoria column rather than by its key. Its Pk_GrupoEscalao
  ' limits both the search and the insert to that group.
  Dim fun As New GalmelioDal.DALPESSOAL.GrupoEscalao(GalmelioDal.DALPESSOAL.GrupoEscalao.Columns.IDCategoria, IDCategoriaProf)
  Dim IDGrupoEscalao = fun.Pk_GrupoEscalao

  '1- VERIFICA SE JÁ EXISTE ESTE MESMO REGISTO
  Dim dsExiste As DataSet = DB.Select(Escalo.Columns.Pk_Escaloes) _
                                   .From(Escalo.Schema) _
                                   .Where(Escalo.Columns.IDGrupoEscalao).IsEqualTo(IDGrupoEscalao) _
                                   .And(Escalo.Columns.Escalao).Like(Escalao) _
                                   .And(Escalo.Columns.Indice).IsEqualTo(Indice) _
                                   .And(Escalo.Columns.Anos).IsEqualTo(Anos) _
                                   .And(Escalo.Columns.Vencimento).IsEqualTo(Vencimento) _
                                   .ExecuteDataSet

  'A) SIM EXISTE… VAI AO ESCALO e BUSCA O PK_ESCALAO e RETORNA
  If dsExiste.Tables(0).Rows.Count <> 0 Then

   ' Item(0) is Pk_Escaloes, the only column selected, and the first row is taken when several
   ' match. For example, if a step with Escalao "3", Indice 188, Anos 4 and Vencimento 1500 exists
   ' in the group, its key is returned and nothing is inserted. Vencimento is compared for
   ' equality, so 1500 and 1500.5 count as different steps.
   Return CInt(dsExiste.Tables(0).Rows(0).Item(0))

  Else
  '2- NÂO EXISTE… INSERE NA TABELA ESCALÕES (RETORNA ID INSERIDO)
   Dim DalEscalao As New GalmelioDal.DALPESSOAL.Escalo(0)
   ' The record is created with key 0 and filled in here. After Save, its Pk_Escaloes is returned,
   ' so callers receive an Escalo key whether the step was found or inserted.
   DalEscalao.IDGrupoEscalao = IDGrupoEscalao
   DalEscalao.Escalao = Escalao
   DalEscalao.Indice = Indice
   DalEscalao.Anos = Anos
   DalEscalao.Vencimento = Vencimento
   ' Every step inserted here gets Adicional set to True.
   DalEscalao.Adicional = True
   DalEscalao.PosicaoRemuneratoria = PosicaoRemuneratoria
   DalEscalao.Save(LogUtilizadorIP)

   Return DalEscalao.Pk_Escaloes

  End If

 End Function

 ''' <summary>
 ''' Builds the service-time history of one employee, newest DataInicio first. Each row's bond,
 ''' group and evaluation keys are turned into display text, and the row's absences are attached.
 ''' EscolaContinente chooses which bond wording is shown.
 ''' </summary>
 Public Function DaListaPessoalTempoServico(ByVal IDFuncionario As Integer, ByVal EscolaContinente As Boolean) As List(Of DTOPessoalTempoServico)

  Dim ListaPessoalTempoServico As New List(Of DTOPessoalTempoServico)
  ' The three lookup tables are loaded whole once per call and searched in memory for every row,
  ' instead of being queried once per key.
  Dim ListaAcesso As List(Of Me_Acesso) = (New GalmelioDal.DALPESSOAL.Me_AcessoCollection).Load().GetList
  Dim ListaGrupoPessoal As List(Of CodigosGrupo) = (New GalmelioDal.DALPESSOAL.CodigosGrupoCollection).Load().GetList
  Dim ListaAvaliacaoDesempenho As List(Of GalmelioDal.DALPESSOAL.TabelaAvaliacaoDesempenho) = (New GalmelioDal.DALPESSOAL.TabelaAvaliacaoDesempenhoCollection).Load().GetList()


  Dim dsPessoalTempoServico As DataSet = DB.Select().From(PessoalTempoServico.Schema) _
                                            .Where(PessoalTempoServico.Fk_PessoalColumn).IsEqualTo(IDFuncionario) _
                                            .OrderDesc(PessoalTempoServico.Columns.DataInicio) _
                                            .ExecuteDataSet

  For Each Drw As DataRow In dsPessoalTempoServico.Tables(0).Rows

   Dim DataInicioString = ""
   Dim DataFimString = ""
   Dim AbvVinc As String = ""
   Dim Vinculo As String = ""
   Dim PK_GrupoPessoal As String = ""
   Dim DescGrupoPessoal As String = ""
   Dim DataDR As String = ""
   Dim DescAvaliacao As String = ""

   ' Dates are formatted as zero-padded dd/mm/yyyy only when the column is not null. A null date
   ' leaves an empty string rather than the 1900-01-01 fallback.
   If Not Drw("DataInicio") Is DBNull.Value Then DataInicioString = MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(Drw, "DataInicio", New Date(1900, 1, 1)).Date.To_ddmmyyyy_ZeroPadded
   If Not Drw("DataFim") Is DBNull.Value Then DataFimString = MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(Drw, "DataFim", New Date(1900, 1, 1)).Date.To_ddmmyyyy_ZeroPadded
   If Not Drw("DataDR") Is DBNull.Value Then DataDR = MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(Drw, "DataDR", New Date(1900, 1, 1)).Date.To_ddmmyyyy_ZeroPadded

   ' A FK_Vinculo of 0 skips the lookup and leaves the bond text and abbreviation empty.
   If DataRows.[Try](Of Integer)(Drw, "FK_Vinculo", 0) <> 0 Then

    Dim curVinculo As Me_Acesso = ListaAcesso.FirstOrDefault(Function(t) t.Pk_MeAcesso = DataRows.[Try](Of Integer)(Drw, PessoalTempoServico.Columns.Fk_Vinculo, 0))
    ' The same Me_Acesso row carries two wordings of the bond: EscolaContinente True takes
    ' VinculoContinente, False takes VinculoIlhas.
    If EscolaContinente Then
     Vinculo = curVinculo.VinculoContinente
    Else
     Vinculo = curVinculo.VinculoIlhas
    End If

    AbvVinc = curVinculo.Abreviatura


   End If

   ' FK_Grupo points to three lookups by range. Positive values are category IDs in CodigosGrupo,
   ' values at or below -2000 are dance teaching groups, and values from -1999 to -1000 are music
   ' teaching groups. Values from -999 to -1 look up nothing.
   If DataRows.[Try](Of Integer)(Drw, "FK_Grupo", 0) <> 0 Then


    Dim CategoriaDoc As Integer = DataRows.[Try](Drw, "FK_Grupo", 0)

    If CategoriaDoc > 0 Then
     Dim CodigoGrupoPessoal As CodigosGrupo = ListaGrupoPessoal.FirstOrDefault(Function(t) t.IDCategoria = DataRows.[Try](Drw, "FK_Grupo", 0))

     If Not CodigoGrupoPessoal Is Nothing Then
      ' Despite the names, PK_GrupoPessoal holds the description text and DescGrupoPessoal holds
      ' the code. A category with no matching CodigosGrupo row leaves both empty.
      PK_GrupoPessoal = CodigoGrupoPessoal.DescricaoGrupo
      DescGrupoPessoal = CodigoGrupoPessoal.CodGrupo
     End If
    ElseIf CategoriaDoc <= -2000 Then

     ' The offset is removed to get the dance group key: FK_Grupo -2003 gives -1 * (2000 + -2003)
     ' = 3. The -2000 test must come before the -1000 test, because every value at or below -2000
     ' is also at or below -1000.
     Dim CodigoGrupoDoc As Me_GrupoDocenciaDanca = New Me_GrupoDocenciaDanca(-1 * (2000 + DataRows.[Try](Drw, "FK_Grupo", 0)))
     If Not CodigoGrupoDoc Is Nothing Then
      PK_GrupoPessoal = CodigoGrupoDoc.Sigla & " / " & CodigoGrupoDoc.GrupoDanca
      DescGrupoPessoal = CodigoGrupoDoc.CodGrupo
     End If

    ElseIf CategoriaDoc <= -1000 Then

     ' Same calculation with an offset of 1000: FK_Grupo -1005 gives -1 * (1000 + -1005) = 5 as
     ' the music group key.
     Dim CodigoGrupoDoc As Me_GrupoDocenciaMusica = New Me_GrupoDocenciaMusica(-1 * (1000 + DataRows.[Try](Drw, "FK_Grupo", 0)))
     If Not CodigoGrupoDoc Is Nothing Then
      PK_GrupoPessoal = CodigoGrupoDoc.Sigla & " / " & CodigoGrupoDoc.GrupoMusica
      DescGrupoPessoal = CodigoGrupoDoc.CodGrupo
     End If

    End If


   End If


   If DataRows.[Try](Of Integer)(Drw, "FK_Avaliacao", 0) <> 0 Then

    ' DescAvaliacao takes the evaluation's Nota. An FK_Avaliacao with no matching row leaves the
    ' text empty, while the key itself still reaches the DTO.
    Dim curAval As GalmelioDal.DALPESSOAL.TabelaAvaliacaoDesempenho = ListaAvaliacaoDesempenho.FirstOrDefault(Function(t) t.Pk_TabelaAvaliacaoDesempenho = DataRows.[Try](Of Integer)(Drw, PessoalTempoServico.Columns.Fk_Avaliacao, 0))

    If Not curAval Is Nothing Then
     DescAvaliacao = curAval.Nota
    End If

   End If

   '====================== FALTAS
   Dim ListaFaltas = DaListaPessoalTempoServicoFaltas(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "PK_PessoalTempoServico", 0))


   ' The absences above cost one extra query per service row. HorarioFonteFinanc123 is read
   ' directly from the row and converted to Double only when it is not null, rather than through
   ' DataRows.Try like its sibling columns; a null keeps 0.
   Dim DblHorarioFonteFinanc123 As Double = 0
   If Not Drw("HorarioFonteFinanc123") Is DBNull.Value Then DblHorarioFonteFinanc123 = Drw("HorarioFonteFinanc123")


   ' Each lookup key (FK_Vinculo, FK_Grupo, FK_Avaliacao) goes into the DTO next to its text, so a
   ' key that found no lookup row still arrives, with empty text.
   ListaPessoalTempoServico.Add(New DTOPessoalTempoServico(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "PK_PessoalTempoServico", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "Ano", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(Drw, "AnoDescricao", ""), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(Drw, "Escola", ""), _
                                                               DataInicioString, DataFimString, _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "Aposentacao", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "Antiguidade", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "Progressao", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "ConcursoAntes", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "ConcursoDepois", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(Drw, "Observacoes", ""), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "TempoDecorrido", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "TempoDescontar", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(Drw, "EstaEscola", False), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FK_Vinculo", 0), AbvVinc, Vinculo, DescGrupoPessoal, MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FK_Grupo", 0), PK_GrupoPessoal, _
                                                               DataDR, _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(Drw, "HorarioFonteFinanc111", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(Drw, "HorarioFonteFinanc242", 0), DblHorarioFonteFinanc123, _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "HorarioCompleto", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FK_Avaliacao", 0), DescAvaliacao, ListaFaltas, _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FeriasConcedidas", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FeriasAcumuladas", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FeriasGozadas", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(Drw, "FeriasFaltas", 0), _
                                                               MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(Drw, "MeiaJornada", False), MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(Drw, "DocenteAEC", False), MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(Drw, "NovoPostoDeTrabalho", False), MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(Drw, "FaltasInjustifDescFerias", False), MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(Drw, "CodigoEscolaME", ""), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Drw, "FK_CategoriaProfissionalRB", 0)))
  Next

  Return ListaPessoalTempoServico

 End Function

 ''' <summary>
 ''' Deletes one service-time row. When the row exists, the deletion is first recorded in the
 ''' employee's identification change history.
 ''' </summary>
 Public Sub ApagaPessoalTempoServico(ByVal PK_PessoalTempoServico As Integer, ByVal UtilizadorLOG As String)

  Dim reg As New PessoalTempoServico(PK_PessoalTempoServico)

  ' The history entry needs Fk_Pessoal and AnoDescricao from the loaded row, so it is written
  ' before the delete. For a key with no row, no entry is written, but the delete below still
  ' runs.
  If Not reg.IsNew() Then
   Dim serNew As PessoalServiceNew = New PessoalServiceNew
   serNew.SaveAlteracaoIdentificacao(reg.Fk_Pessoal, "REG. BIOGRÁFICO", "Apagou registo de " & reg.AnoDescricao & "", "--", UtilizadorLOG)
  End If

  SubSonic.ActiveRecord(Of PessoalTempoServico).Delete(PK_PessoalTempoServico)

 End Sub

 ''' <summary>
 ''' Returns the absences recorded against one service-time row, each joined to Falta for its
 ''' description and sorted by that description.
 ''' </summary>
 Public Function DaListaPessoalTempoServicoFaltas(ByVal IDTempoServico As Integer) As List(Of DTOPessoalTempoServFaltas)

  Dim ListaPessoalTempoServicoFaltas As New List(Of DTOPessoalTempoServFaltas)
  Dim ds As DataSet = DB.Select(PessoalTempoServicoFalta.Columns.Pk_PessoalTempoServicoFaltas, PessoalTempoServicoFalta.Columns.Fk_Falta, _
                                Falta.Columns.Descr, PessoalTempoServicoFalta.Columns.Dias, PessoalTempoServicoFalta.Columns.Tempos, _
                                PessoalTempoServicoFalta.Columns.DescontarDias, PessoalTempoServicoFalta.Columns.DescontarTempos) _
                                       .From(PessoalTempoServicoFalta.Schema) _
                                       .InnerJoin(Falta.Pk_FaltaColumn, PessoalTempoServicoFalta.Fk_FaltaColumn) _
                                       .Where(PessoalTempoServicoFalta.Fk_PessoalTempoServicoColumn) _
                                       .IsEqualTo(IDTempoServico).OrderAsc(Falta.Columns.Descr) _
                                       .ExecuteDataSet()

  For Each tab As DataRow In ds.Tables(0).Rows
   ' Column values go to the DTO as they come from the row, with no default values as in the other
   ' mappings. IDTempoServico comes from the parameter, not from the query.
   ListaPessoalTempoServicoFaltas.Add(New DTOPessoalTempoServFaltas(tab("Pk_PessoalTempoServicoFaltas"), IDTempoServico, tab("FK_Falta"), tab("Descr"),
                                                    tab("Dias"), tab("Tempos"), tab("DescontarDias"), tab("DescontarTempos")))
  Next

  Return ListaPessoalTempoServicoFaltas

 End Function

End Class
End Namespace
