Imports MembershipRolesProfiles.RGPD
Imports MilaLia.Core
Imports MilaLia.Core.Shared

''' <summary>
''' Writes the RGPD access log (MembershipRolesProfiles.RGPD, in the membership database) when a print or screen shows
''' personal data: who saw which fields of which students, enrolments and guardians.
''' </summary>
Public Class RGPD_Helper

    ''' <summary>The kinds of person (or record of a person) whose data is seen.</summary>
    Public Enum TipoEntidadeRGPD
        Aluno
        Matricula
        Pai
        Mae
        EE
        Utilizador
    End Enum

    ''' <summary>One access by the user to the fields of the people given.</summary>
    Public Shared Function BuildLog(ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade,
                                    entidades As List(Of RGPD_LOG_Entidade), campos As List(Of String)) As RGPD_Log
        Return New RGPD_Log With {.Data = Now, .Ip = ip, .Modulo = modulo, .Vista = vista, .Utilizador = entUtilizador,
                                  .Entidades = If(entidades, New List(Of RGPD_LOG_Entidade)),
                                  .Campos = If(campos, New List(Of String))}
    End Function

    ''' <summary>Stores the access (nothing when it names nobody).</summary>
    Public Shared Sub SaveRGPDLog(log As RGPD_Log)
        RGPD_LogStore.Save(SQL.GetConnectionString(BdItem.MembershipRolesProfiles), log)
    End Sub

    ''' <summary>The guardians as people whose data was seen, from the database given.</summary>
    Public Shared Function GetEntidadesFromEncEdus(encEdus As IEnumerable(Of DALDTOs.DTOEncEducacao), bd As BdItem) As List(Of RGPD_LOG_Entidade)
        Return If(encEdus, Enumerable.Empty(Of DALDTOs.DTOEncEducacao)()) _
            .Where(Function(e) e IsNot Nothing AndAlso e.PK_EncarregadoEducacao > 0) _
            .GroupBy(Function(e) e.PK_EncarregadoEducacao) _
            .Select(Function(g) Entidade(TipoEntidadeRGPD.EE, g.Key, bd, g.First().Nome)).ToList()
    End Function

    ''' <summary>Logs that the user saw the fields of the students.</summary>
    Public Shared Sub SaveRGPDLogAlunos(idsAlunos As IEnumerable(Of Integer), ip As String, modulo As String, vista As String,
                                        entUtilizador As RGPD_LOG_Entidade, campos As List(Of String))
        Dim entidades = If(idsAlunos, Enumerable.Empty(Of Integer)()).Where(Function(id) id > 0).Distinct() _
                        .Select(Function(id) Entidade(TipoEntidadeRGPD.Aluno, id, BdItem.Identificacao, Nothing)).ToList()
        SaveRGPDLog(BuildLog(ip, modulo, vista, entUtilizador, entidades, campos))
    End Sub

    ''' <summary>
    ''' Logs what the user saw of each student's records: one access per kind of record shown (the flags say which:
    ''' the student, the enrolment, father, mother, guardian, the student's user account), with that kind's fields.
    ''' </summary>
    Public Shared Sub SaveRGPDLogAlunosMatriculas(alunos As IEnumerable(Of IdsAlunoMatricula), comAluno As Boolean, comMatricula As Boolean,
                                                  comPai As Boolean, comMae As Boolean, comEE As Boolean, comUtilizador As Boolean,
                                                  ip As String, modulo As String, vista As String, entUtilizador As RGPD_LOG_Entidade,
                                                  campos As Dictionary(Of TipoEntidadeRGPD, List(Of String)))
        Dim lista = If(alunos, Enumerable.Empty(Of IdsAlunoMatricula)()).Where(Function(a) a IsNot Nothing).ToList()
        Dim tipos As New Dictionary(Of TipoEntidadeRGPD, Boolean) From {
            {TipoEntidadeRGPD.Aluno, comAluno}, {TipoEntidadeRGPD.Matricula, comMatricula}, {TipoEntidadeRGPD.Pai, comPai},
            {TipoEntidadeRGPD.Mae, comMae}, {TipoEntidadeRGPD.EE, comEE}, {TipoEntidadeRGPD.Utilizador, comUtilizador}}

        For Each t In tipos.Where(Function(x) x.Value).Select(Function(x) x.Key)
            Dim camposDoTipo As List(Of String) = Nothing
            If campos Is Nothing OrElse Not campos.TryGetValue(t, camposDoTipo) OrElse camposDoTipo.Count = 0 Then Continue For
            Dim entidades As New List(Of RGPD_LOG_Entidade)
            Select Case t
                Case TipoEntidadeRGPD.Matricula
                    ' An enrolment's id belongs to the database of its application (regular or professional).
                    entidades = lista.Where(Function(a) a.IdMatricula > 0) _
                        .Select(Function(a) Entidade(t, a.IdMatricula, If(a.IdAplicacao = AppItem.Profissional, BdItem.Profissional, BdItem.EnsinoBasico), Nothing)).ToList()
                Case TipoEntidadeRGPD.EE
                    ' A student who is their own guardian is logged as the student.
                    entidades = lista.Where(Function(a) a.IdEncEdu > 0 AndAlso Not a.IsEncEduProprio) _
                        .Select(Function(a) Entidade(t, a.IdEncEdu, BdItem.Identificacao, Nothing)).ToList()
                Case Else
                    ' The student, their parents and their user account are all found by the student's id.
                    entidades = lista.Where(Function(a) a.IdAluno > 0) _
                        .Select(Function(a) Entidade(t, a.IdAluno, BdItem.Identificacao, Nothing)).ToList()
            End Select
            entidades = entidades.GroupBy(Function(e) Tuple.Create(e.Id, e.BaseDados)).Select(Function(g) g.First()).ToList()
            SaveRGPDLog(BuildLog(ip, modulo, vista, entUtilizador, entidades, camposDoTipo))
        Next
    End Sub

    Private Shared Function Entidade(tipo As TipoEntidadeRGPD, id As Integer, bd As BdItem, nome As String) As RGPD_LOG_Entidade
        Return New RGPD_LOG_Entidade With {.Tipo = tipo.ToString(), .Id = id, .BaseDados = CInt(bd), .Nome = nome}
    End Function

End Class
