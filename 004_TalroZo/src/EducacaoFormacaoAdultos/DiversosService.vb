' Reads and writes the adult-education settings record and docente data, and builds a per-teacher
' table of class and subject assignments with their recorded workload. DaConfiguracoes and
' IsSumariosPorDisciplina read the configuration row with key 1. GuardaConfiguracoes writes a row
' chosen by the caller's key and stores the timetable grid as serialized text, which
' DaConfiguracoes turns back into an object. DaDisciplinasTurmaDoProfessor joins SQL query results
' with in-memory lists of workload records and schools.
Imports TalroZo.DALDTOs.EducacaoFormacaoAdultos

Namespace EducacaoFormacaoAdultos
Public Class DiversosService

  ''' <summary>
  ''' Returns the SumariosPorArea column of configuration row 1 as one scalar. GuardaConfiguracoes
  ''' writes that column from its sumariosPorDisciplina argument. Being Shared, it needs no service
  ''' instance.
  ''' </summary>
  Public Shared Function IsSumariosPorDisciplina() As Boolean
    Return InovarDal.DALEducacaoFormacaoAdultos.DB _
      .Select(InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversos.Columns.SumariosPorArea) _
      .From(InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversos.Schema) _
      .Where(InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversos.Columns.Pk_ConfiguracaoDiversos).IsEqualTo(1) _
      .ExecuteScalar(Of Boolean)()
  End Function

  Public Function DaConfiguracoes() As TalroZo.DALDTOs.DTOConfiguracoes
    Dim a As New InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversos(1)
    Dim g As New ConfigTurmaGrelhaHoraria
    ' An empty GrelhaHoraria keeps the default grid, so callers always get a grid object and
    ' deserialization only runs on stored text.
    If a.GrelhaHoraria <> "" Then
      g = MilaLia.Core.Extensions.WcfSerialization.Deserialize(Of ConfigTurmaGrelhaHoraria)(a.GrelhaHoraria)
    End If
    ' The DTO constructor takes its arguments by position, so this order must match its parameter
    ' list exactly.
    Return New TalroZo.DALDTOs.DTOConfiguracoes(a.AnoLectivo, a.AnoLectivoActivo, a.SumariosRegistoDiario, a.UsaProgramaWinga, a.UsaProgramaGestReq, a.UsaProgramaGestReqP, a.ServidorSMTP, a.LoginSMTP, a.PasswordSMTP, a.Pk_ConfiguracaoDiversos, a.NumOrdemTurma, a.SumariosPorArea, a.OrdenacaoAlfabetica, g, a.UsaGrelha, a.NumMimutosPorTempo, a.UsaSSL, a.Porta)
  End Function

  Public Function DaTodosProfessoresDasTurmas() As InovarDal.DALIDENT.ProfessorCollection
    Dim listaa As List(Of Integer) = InovarDal.DataAcessFactorys.EFAFactory.GetAllIdProfessores()
    ' Returning an empty collection here means the query never runs with an empty IN list.
    If Not listaa.Any Then Return New InovarDal.DALIDENT.ProfessorCollection
    Return InovarDal.DALIDENT.DB _
      .Select() _
      .From(InovarDal.DALIDENT.Professor.Schema) _
      .Where(InovarDal.DALIDENT.Professor.Columns.Pk_Professor).In(listaa) _
      .ExecuteAsCollection(Of InovarDal.DALIDENT.ProfessorCollection)()
  End Function

  Public Function DaDisciplinasTurmaDoProfessor(idProfessor As Integer) As DataTable
    ' The result columns are declared up front so the table has this shape even when the teacher
    ' has no assignments.
    Dim dt As New DataTable
    dt.Columns.Add("PkRegistoCargaHaria", GetType(Integer))
    dt.Columns.Add("PkCurso", GetType(Integer))
    dt.Columns.Add("Curso", GetType(String))
    dt.Columns.Add("PkTurma", GetType(Integer))
    dt.Columns.Add("NomeTurma", GetType(String))
    dt.Columns.Add("PkDisciplina", GetType(Integer))
    dt.Columns.Add("NomeDisciplina", GetType(String))
    dt.Columns.Add("CargaHoraria", GetType(Double))
    dt.Columns.Add("Nome", GetType(String))
    dt.Columns.Add("Escola", GetType(String))
    dt.AcceptChanges()
    ' The second UNION branch adds one row per class where the teacher has a module with
    ' IdModuloUFCD > 0. That row uses a fixed subject id and the fixed name 'Formação Tecnologica'
    ' in place of the real subject. UNION also drops rows that are exact duplicates across both
    ' branches.
    Dim sql As String = "Select DISTINCT  Pk_Curso,  c.Designacao NomeCurso,  t.Id Pk_Turma,  t.NomeReferencial NomeTurma,  t.IdEscola Fk_Escola,  d.Pk_Disciplina,  d.Designacao NomeDisciplina,  p.IdProfessor, t.Designacao Nome " &
                   "from c_curso c join EFA_Turma t on Pk_Curso = t.IdTipologia " &
                   "join EFA_TurmaModulo m on t.Id = m.IdTurma " &
                   "join EFA_TurmaModuloProfessor p on m.Id = p.IdTurmaModulo " &
                   "join C_Modulo mm on m.IdModuloEscolar = mm.Pk_Modulo " &
                   "join C_Disciplina d on mm.Fk_Disciplina = d.Pk_Disciplina " &
                   "where IdProfessor = @idProfessor " &
                   "union " &
                   "SELECT DISTINCT  Pk_Curso,  c.Designacao NomeCurso,  t.Id Pk_Turma,  t.NomeReferencial NomeTurma,  t.IdEscola Fk_Escola,  99917 Pk_Disciplina,  'Formação Tecnologica' NomeDisciplina,  p.IdProfessor, t.Designacao " &
                   "from c_curso c join EFA_Turma t on Pk_Curso = t.IdTipologia " &
                   "join EFA_TurmaModulo m on t.Id = m.IdTurma " &
                   "join EFA_TurmaModuloProfessor p on m.Id = p.IdTurmaModulo " &
                   "where IdProfessor = @idProfessor and m.IdModuloUFCD > 0"
    Dim dt2 As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.MainBD, sql,
      MilaLia.Core.SQL.Parameter(Of Integer)("idProfessor", idProfessor))
    ' The teacher's workload records are loaded once and then searched in memory for each query
    ' row.
    Dim listaCargaH = (New InovarDal.DALEducacaoFormacaoAdultos.CargaHorariaProfessorCollection) _
      .Where(InovarDal.DALEducacaoFormacaoAdultos.CargaHorariaProfessor.Columns.Fk_Professor, idProfessor) _
      .Load.ToList
    Dim escolas = (New InovarDal.DALIDENT.EscolasAgrupamentoCollection).Load
    ' Maps school key to school name for the Escola column. ToDictionary throws if two schools
    ' share a key.
    Dim dic = escolas.ToDictionary(Function(x) x.Pk_EscolaAgrupamento, Function(f) f.NomeEscola)
    For Each r As DataRow In dt2.Rows
      Dim Fk_Disciplina As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(r, InovarDal.DALEducacaoFormacaoAdultos.Disciplina.Columns.Pk_Disciplina, 0)
      Dim fkTurma As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(r, "Pk_Turma", 0)
      Dim pk As Integer = 0
      Dim carga As Double = 0
      Dim fkEscola As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(r, "Fk_Escola", 0)
      ' Matches on both subject and class. For example, a row with Pk_Turma 5 and Pk_Disciplina 12
      ' takes its key and hours from the first record with Fk_Disciplina 12 and Fk_Turma 5. With
      ' no match, both stay 0.
      Dim ch As InovarDal.DALEducacaoFormacaoAdultos.CargaHorariaProfessor = listaCargaH.Find(Function(x) x.Fk_Disciplina = Fk_Disciplina And x.Fk_Turma = fkTurma)
      If Not ch Is Nothing Then
        pk = ch.Pk_CargaHorariaProfessor
        carga = ch.CargaHoraria
      End If
      ' Values are added in the order of the columns declared above. A school key missing from dic
      ' gives an empty Escola.
      dt.Rows.Add(
       pk,
       MilaLia.Core.Extensions.Data.DataRows.Try(r, InovarDal.DALEducacaoFormacaoAdultos.Curso.Columns.Pk_Curso, 0),
       MilaLia.Core.Extensions.Data.DataRows.Try(r, "NomeCurso"),
       MilaLia.Core.Extensions.Data.DataRows.Try(r, "Pk_Turma", 0),
       MilaLia.Core.Extensions.Data.DataRows.Try(r, "NomeTurma"),
       MilaLia.Core.Extensions.Data.DataRows.Try(r, InovarDal.DALEducacaoFormacaoAdultos.Disciplina.Columns.Pk_Disciplina, 0),
       MilaLia.Core.Extensions.Data.DataRows.Try(r, "NomeDisciplina"),
       carga,
       MilaLia.Core.Extensions.Data.DataRows.Try(r, "Nome"),
       MilaLia.Core.Extensions.Collections.Dictionaries.Try(dic, fkEscola, "")
       )
    Next
    MilaLia.Core.Extensions.Data.DataTables.UnNullify(dt)
    Return dt
  End Function

  ''' <summary>
  ''' Looks up the docente by process number and treats a positive key as meaning a record already
  ''' exists.
  ''' </summary>
  Public Function VerificaDocenteJaExistente(Processo As Integer) As Boolean
    Dim d As New InovarDal.DALEducacaoFormacaoAdultos.Docente(InovarDal.DALEducacaoFormacaoAdultos.Docente.Columns.Processo, Processo)
    Return d.Pk_Docente > 0
  End Function

  Public Function VerificaGestReq() As Boolean
    ' Checks every configuration row, not just row 1. One row with either GestReq flag set is
    ' enough to return True.
    For Each conf As InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversos In (New InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversosCollection).Load
      If conf.UsaProgramaGestReq Or conf.UsaProgramaGestReqP Then Return True
    Next
    Return False
  End Function

  Public Sub GuardaDocente(Pk_Docente As Integer, Fk_Docente As Integer, Processo As Integer)
    ' Loads the docente by its key, overwrites the professor link and process number, then saves
    ' it.
    Dim docente As New InovarDal.DALEducacaoFormacaoAdultos.Docente(Pk_Docente)
    docente.Fk_Professor = Fk_Docente
    docente.Processo = Processo
    docente.Save()
  End Sub

  Public Sub GuardaConfiguracoes(Pk As Integer, UsaNumeracao As Boolean, GestReq As Boolean, GestReqP As Boolean, ServidorSMTP As String, LoginSMTP As String, PasswordSMTP As String, sumariosPorDisciplina As Boolean, ordenacaoAlf As Boolean, grelha As ConfigTurmaGrelhaHoraria, usaGrelha As Boolean, numMinutos As Integer, porta As String, ssl As Boolean)
    ' Every listed setting is overwritten from the arguments. Fields not assigned here, such as
    ' the school-year values, keep their stored values.
    Dim conf As New InovarDal.DALEducacaoFormacaoAdultos.ConfiguracaoDiversos(Pk)
    conf.NumOrdemTurma = UsaNumeracao
    conf.UsaProgramaGestReq = GestReq
    conf.UsaProgramaGestReqP = GestReqP
    conf.ServidorSMTP = ServidorSMTP
    conf.LoginSMTP = LoginSMTP
    conf.PasswordSMTP = PasswordSMTP
    conf.SumariosPorArea = sumariosPorDisciplina
    conf.OrdenacaoAlfabetica = ordenacaoAlf
    ' Stored as serialized text so that DaConfiguracoes can deserialize it back into a
    ' ConfigTurmaGrelhaHoraria.
    conf.GrelhaHoraria = MilaLia.Core.Extensions.WcfSerialization.Serialize(grelha)
    conf.UsaGrelha = usaGrelha
    conf.NumMimutosPorTempo = numMinutos
    conf.UsaSSL = ssl
    conf.Porta = porta
    conf.Save()
  End Sub

  Public Sub ApagaDocente(linha As TalroZo.DALDTOs.DTODocentes)
    ' Deletes by key only; no other field of the DTO is used.
    InovarDal.DALEducacaoFormacaoAdultos.Docente.Delete(linha.Pk_Docente)
  End Sub


End Class
End Namespace
