Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace GLOBAL_
    ''' <summary>
    ''' The class director's records about an enrolment (D_RegistoDirectorTurma), typed by D_TipoRegisto and tagged with
    ''' the application they were written from.
    ''' </summary>
    Public Class RegistosDirectorTurmaService

        ''' <summary>The record types by id with their names.</summary>
        Public Shared Function DaListaTipoRegisto() As Dictionary(Of Integer, String)
            Dim tipos As New Dictionary(Of Integer, String)
            For Each t As TipoRegisto In New TipoRegistoCollection().Load()
                tipos(t.Pk_TipoRegisto) = If(t.Descricao, "")
            Next
            Return tipos
        End Function

        ''' <summary>
        ''' The records of the enrolment written from the application between the two days (both included), newest first.
        ''' The teacher, class, student and e-mails name who asks and for whom; the records are the enrolment's.
        ''' </summary>
        Public Shared Function DaListaRegistosDT(pkprofessor As Integer, pkturma As Integer, pkmatricula As Integer, pkaluno As Integer, emailAluno As String, emailEncarregado As String, datainicio As Date, datatermo As Date, app As AppItem) As List(Of DTORegistoDirectorTurma)
            Dim lista As New List(Of DTORegistoDirectorTurma)
            Dim tipos = DaListaTipoRegisto()
            Dim registos = DB.Select().From(RegistoDirectorTurma.Schema) _
                .Where(RegistoDirectorTurma.Columns.Fk_Matricula).IsEqualTo(pkmatricula) _
                .And(RegistoDirectorTurma.Columns.AppItem).IsEqualTo(CInt(app).ToString()) _
                .And(RegistoDirectorTurma.Columns.Data).IsBetweenAnd(datainicio.Date, datatermo.Date.AddDays(1).AddTicks(-1)) _
                .OrderDesc(RegistoDirectorTurma.Columns.Data) _
                .ExecuteAsCollection(Of RegistoDirectorTurmaCollection)()
            For Each r As RegistoDirectorTurma In registos
                Dim tipo As String = ""
                tipos.TryGetValue(r.Fk_TipoRegisto, tipo)
                lista.Add(New DTORegistoDirectorTurma(r.Pk_RegistoDirectorTurma, r.Data, tipo, r.Fk_TipoRegisto, r.Registo, r.Fk_Matricula, app))
            Next
            Return lista
        End Function

        ''' <summary>Records (inserts or updates) a class director's record, logged; returns its id.</summary>
        Public Function GravaRegistoDT(ByVal registo As DTORegistoDirectorTurma, ByVal user As String, ByVal ip As String) As Integer
            Dim r As New RegistoDirectorTurma(registo.PK_RegistoDirectorTurma)
            Dim log As New EnsinoBasico.LogService(user, ip)
            If Not r.IsNew Then log.SetLog(Of RegistoDirectorTurma)("GRAVOU REGISTO DIRECTOR TURMA", r)
            r.Data = registo.Data
            r.Fk_TipoRegisto = registo.FK_TipoRegisto
            r.Registo = registo.Registo
            r.Fk_Matricula = registo.FK_Matricula
            r.AppItem = CInt(registo.AppItem).ToString()
            r.Save(user)
            registo.PK_RegistoDirectorTurma = r.Pk_RegistoDirectorTurma
            Return r.Pk_RegistoDirectorTurma
        End Function

        ''' <summary>Deletes a class director's record, logging it first.</summary>
        Public Sub EliminaRegistoDT(ByVal pkregisto As Integer, ByVal user As String, ByVal ip As String)
            Dim r As New RegistoDirectorTurma(pkregisto)
            If r.IsNew Then Return
            Dim log As New EnsinoBasico.LogService(user, ip)
            log.SetLog(Of RegistoDirectorTurma)("APAGOU REGISTO DIRECTOR TURMA", r)
            RegistoDirectorTurma.Delete(pkregisto)
        End Sub

    End Class
End Namespace
