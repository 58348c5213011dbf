' Reads one staff member's service-time recovery figures, training hours per escalao,
' professor-estagiario rows and a few category and manager lookups, and maps them into DTOs or
' writes DTO lists back. Reads go through two paths: DAL objects loaded by key (DALPESSOAL.Pessoal
' and friends) or parameterized SELECTs via SQL.Q over the GestaoRecursosHumanos database, read
' row by row with dr.Try. Writes build a DAL object from each DTO's key and call Save with the
' user name for auditing. Deletes are soft: they stamp DeletedON/DeletedBy, and the matching Get
' queries filter on DeletedON IS NULL, so each Get/Save/Delete trio shares that convention.
Imports InovarDal
Imports InovarDal.SQLGeneratedTables
Imports System.Xml.Serialization
Imports nephrite.web
Imports System.Data.SqlClient
Imports SubSonic
Imports System.Web
Imports InovarDal.CoreModule
Imports InovarDal.InquiridoresModule
Imports i9.Services.Models
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal
Imports TalroZo.DALDTOs.DTOPessoalIdentificacao
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.DALDTOs.DTOPessoalFichaMatricula

Namespace Pessoal
    Partial Public Class PessoalServiceNew

#Region "Tempo de Servico Recuperacao Tempo Serviço"
    ''' <summary>
    ''' Loads the Pessoal row once and copies every nullable Ts_ column into a local that already
    ''' holds a neutral default, so the DTO receives a concrete value for each of its 25 arguments
    ''' even when the column is unset.
    ''' </summary>
    Public Function GetPessoalTempoServRecupera(PKPessoal As Integer) As DALDTOs.DTOPessoalTempoServRecuperacao


        Dim db As New InovarDal.DALPESSOAL.Pessoal(PKPessoal)

        ' Defaults used when a column has no value: 0 for numbers, False for flags, an empty
        ' string for dates and indices; callers cannot tell an unset value from a real zero or
        ' False.
        Dim ts_NumDias1P As Double = 0
        Dim ts_NumDias2P As Double = 0
        Dim ts_NumDiasTrans As Double = 0
        Dim ts_NumDiasArt74 As Double = 0
        Dim ts_CalculoCongelamento1P As Double = 0
        Dim ts_CalculoCongelamento2P As Double = 0
        Dim ts_BeneficiaDL74 As Boolean = False
        Dim ts_FormacaoB18002577F As Boolean = False
        Dim ts_CumpreModuloArt37ECD As Boolean = False
        Dim ts_DiasRemanConcReposicao As Double = 0
        Dim ts_DiasEmListaProg57Esc As Double = 0
        Dim ts_DiasNaoUtilDescong As Double = 0
        Dim ts_DataB18002577F As String = ""
        Dim ts_Prog1T_Data As String = ""
        Dim ts_Prog1T_Indice As String = ""
        Dim ts_Prog1T_Dias As Integer = 0
        Dim ts_Prog2T_Data As String = ""
        Dim ts_Prog2T_Indice As String = ""
        Dim ts_Prog2T_Dias As Integer = 0
        Dim ts_Prog3T_Data As String = ""
        Dim ts_Prog3T_Indice As String = ""
        Dim ts_Prog3T_Dias As Integer = 0
        Dim ts_Prog4T_Data As String = ""
        Dim ts_Prog4T_Indice As String = ""
        Dim ts_Prog4T_Dias As Integer = 0

        If db.Ts_NumDias1PHasValue Then
            ts_NumDias1P = db.Ts_NumDias1P
        End If
        If db.Ts_NumDias2PHasValue Then
            ts_NumDias2P = db.Ts_NumDias2P
        End If
        If db.Ts_NumDiasTransHasValue = True Then
            ts_NumDiasTrans = db.Ts_NumDiasTrans
        End If
        If db.Ts_NumDiasArt74HasValue Then
            ts_NumDiasArt74 = db.Ts_NumDiasArt74
        End If
        If db.Ts_CalculoCongelamento1PHasValue Then
            ts_CalculoCongelamento1P = db.Ts_CalculoCongelamento1P
        End If
        If db.Ts_CalculoCongelamento2PHasValue Then
            ts_CalculoCongelamento2P = db.Ts_CalculoCongelamento2P
        End If
        If db.Ts_BeneficiaDL74HasValue Then
            ts_BeneficiaDL74 = db.Ts_BeneficiaDL74
        End If
        If db.Ts_FormacaoB18002577FHasValue Then
            ts_FormacaoB18002577F = db.Ts_FormacaoB18002577F
        End If
        If db.Ts_CumpreModuloArt37ECDHasValue Then
            ts_CumpreModuloArt37ECD = db.Ts_CumpreModuloArt37ECD
        End If
        If db.Ts_DiasRemanConcReposicaoHasValue Then
            ts_DiasRemanConcReposicao = db.Ts_DiasRemanConcReposicao
        End If
        If db.Ts_DiasEmListaProg57EscHasValue Then
            ts_DiasEmListaProg57Esc = db.Ts_DiasEmListaProg57Esc
        End If
        If db.Ts_DiasNaoUtilDescongHasValue Then
            ts_DiasNaoUtilDescong = db.Ts_DiasNaoUtilDescong
        End If
        ' Dates are handed over as zero-padded day-month-year strings rather than Date values, so
        ' an unset date becomes an empty string.
        If db.Ts_DataB18002577FHasValue Then
            ts_DataB18002577F = db.Ts_DataB18002577F.To_ddmmyyyy_ZeroPadded
        End If
        If db.Ts_Prog1T_DataHasValue Then
            ts_Prog1T_Data = db.Ts_Prog1T_Data.To_ddmmyyyy_ZeroPadded
        End If
        ' The Indice fields are strings, so they are tested against Nothing instead of a HasValue
        ' flag and then passed through UnNullifyString.
        If Not db.Ts_Prog1T_Indice Is Nothing Then
            ts_Prog1T_Indice = db.Ts_Prog1T_Indice.UnNullifyString
        End If
        If db.Ts_Prog1T_DiasHasValue Then
            ts_Prog1T_Dias = db.Ts_Prog1T_Dias
        End If
        If db.Ts_Prog2T_DataHasValue Then
            ts_Prog2T_Data = db.Ts_Prog2T_Data.To_ddmmyyyy_ZeroPadded
        End If
        If Not db.Ts_Prog2T_Indice Is Nothing Then
            ts_Prog2T_Indice = db.Ts_Prog2T_Indice.UnNullifyString
        End If
        If db.Ts_Prog2T_DiasHasValue Then
            ts_Prog2T_Dias = db.Ts_Prog2T_Dias
        End If
        If db.Ts_Prog3T_DataHasValue Then
            ts_Prog3T_Data = db.Ts_Prog3T_Data.To_ddmmyyyy_ZeroPadded
        End If
        If Not db.Ts_Prog3T_Indice Is Nothing Then
            ts_Prog3T_Indice = db.Ts_Prog3T_Indice.UnNullifyString
        End If
        If db.Ts_Prog3T_DiasHasValue Then
            ts_Prog3T_Dias = db.Ts_Prog3T_Dias
        End If
        If db.Ts_Prog4T_DataHasValue Then
            ts_Prog4T_Data = db.Ts_Prog4T_Data.To_ddmmyyyy_ZeroPadded
        End If
        If Not db.Ts_Prog4T_Indice Is Nothing Then
            ts_Prog4T_Indice = db.Ts_Prog4T_Indice.UnNullifyString
        End If
        If db.Ts_Prog4T_DiasHasValue Then
            ts_Prog4T_Dias = db.Ts_Prog4T_Dias
        End If

        ' Arguments are positional and many share a type (Double, String, Integer), so the order
        ' here must match the DTO constructor exactly; swapping two of them still compiles and
        ' silently mislabels the data.
        Dim tsrec As New DALDTOs.DTOPessoalTempoServRecuperacao( _
            ts_NumDias1P, _
            ts_NumDias2P, _
            ts_NumDiasTrans, _
            ts_NumDiasArt74, _
            ts_CalculoCongelamento1P, _
            ts_CalculoCongelamento2P, _
            ts_BeneficiaDL74, _
            ts_FormacaoB18002577F, _
            ts_CumpreModuloArt37ECD, _
            ts_DiasRemanConcReposicao, _
            ts_DiasEmListaProg57Esc, _
            ts_DiasNaoUtilDescong, _
            ts_DataB18002577F, _
            ts_Prog1T_Data, _
            ts_Prog1T_Indice, _
            ts_Prog1T_Dias, _
            ts_Prog2T_Data, _
            ts_Prog2T_Indice, _
            ts_Prog2T_Dias, _
            ts_Prog3T_Data, _
            ts_Prog3T_Indice, _
            ts_Prog3T_Dias, _
            ts_Prog4T_Data, _
            ts_Prog4T_Indice, _
            ts_Prog4T_Dias)

        Return tsrec

    End Function


#End Region
    ''' <summary>
    ''' Returns the live (not soft-deleted) hour rows for one training action, ordered by Escalao
    ''' descending; an action with no rows gives an empty list, not Nothing.
    ''' </summary>
    Public Function GetPessoalAcaoFormacaoHorasEscalao(PKAcaoFormacao As Integer) As List(Of DALDTOs.DTOPessoalAcaoFormHorasEscalao)
        Dim L As New List(Of DALDTOs.DTOPessoalAcaoFormHorasEscalao)

        Dim cmdText As String = "SELECT * "
        cmdText += "FROM PessoalFormacaoHorasEscalao "
        cmdText += "WHERE (DeletedON IS NULL) AND (FK_PessoalFormacao = @FKPessoalFormacao) "
        cmdText += "ORDER BY Escalao Desc "

        Dim db As DataTable = SQL.Q(BdItem.GestaoRecursosHumanos, cmdText, SQL.Parameter("FKPessoalFormacao", PKAcaoFormacao))

        For Each dr As DataRow In db.Rows
            ' The second argument of each dr.Try is the fallback value and fixes the type read:
            ' key 0, escalao "", hours 0.0.
            L.Add(New DALDTOs.DTOPessoalAcaoFormHorasEscalao(dr.Try("PK_PessoalFormacaoHorasEscalao", 0),
                                                             dr.Try("Escalao", ""),
                                                             dr.Try("HorasUtilizadas", 0.0)))
        Next

        Return L
    End Function
    ''' <summary>
    ''' Upserts each DTO: the DAL object is built from the DTO's own key, so the same loop serves
    ''' new and existing rows. The foreign key is always overwritten with PKAcaoFormacao, tying
    ''' every row to this action. Rows missing from L are left untouched; removal goes only through
    ''' DeletePessoalAcaoFormacaoHorasEscalao.
    ''' </summary>
    Public Sub SavePessoalAcaoFormacaoHorasEscalao(PKAcaoFormacao As Integer, L As List(Of DALDTOs.DTOPessoalAcaoFormHorasEscalao), UtilizadorLog As String)
        For Each dto In L
            'Insert?
            Dim db As New DALPESSOAL.PessoalFormacaoHorasEscalao(dto._PKPessoalAcaoFormacaoHorasEscalao)
            db.Fk_PessoalFormacao = PKAcaoFormacao
            db.Escalao = dto._Escalao
            db.HorasUtilizadas = dto._Horas
            db.Save(UtilizadorLog)
        Next
    End Sub

    ''' <summary>
    ''' Soft delete by direct UPDATE; a key of 0 returns without touching the database. The stamp
    ''' uses the database clock (GETDATE), and an unknown key simply updates no rows.
    ''' </summary>
    Public Sub DeletePessoalAcaoFormacaoHorasEscalao(PK As Integer, UtilizadorLog As String)
        If PK = 0 Then Return
        'Update DeleteON/By
        Dim vSQL As String = "UPDATE PessoalFormacaoHorasEscalao SET DeletedON = GETDATE(), DeletedBy = @DeleteBy WHERE (PK_PessoalFormacaoHorasEscalao = @PK) "
        SQL.X(BdItem.GestaoRecursosHumanos, vSQL, SQL.Parameter("DeleteBy", UtilizadorLog), SQL.Parameter("PK", PK))
    End Sub

    ''' <summary>
    ''' Returns the responsible employee's key, or 0 when the field is unset, so 0 means no manager.
    ''' </summary>
    Public Function GetFKGestorPessoal(PKPessoal As Integer) As Integer
        Dim db As New DALPESSOAL.Pessoal(PKPessoal)

        If db.Id_FuncResponsavelHasValue Then
            Return db.Id_FuncResponsavel
        End If

        Return 0
    End Function

    ''' <summary>
    ''' A positive FKCategoriaSeExistir is checked directly against the fixed category list with no
    ''' database access. For example, 266 returns True and 300 returns False. Zero or a negative
    ''' value falls back to loading the Pessoal row and testing its Id_Categoria; an unset category
    ''' returns False.
    ''' </summary>
    Public Function CheckDocente_1Ciclo(FKCategoriaSeExistir As Integer, PKPessoal As Integer) As Boolean

        'verifica se é Docente
        If (FKCategoriaSeExistir > 0) Then
            ' The same literal list appears again in the fallback branch below; both must be
            ' edited together or the two paths will disagree.
            If ({265, 266, 267, 268, 269, 270, 282, 290, 293, 296, 350, 351}.Contains(FKCategoriaSeExistir)) Then
                Return True
            Else
                Return False
            End If
        Else

            Dim db As New DALPESSOAL.Pessoal(PKPessoal)

            If (db.Id_CategoriaHasValue) Then
                If ({265, 266, 267, 268, 269, 270, 282, 290, 293, 296, 350, 351}.Contains(db.Id_Categoria)) Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same query pattern as the hours list, filtered by staff member. There is no ORDER BY, so row
    ''' order is whatever the database returns.
    ''' </summary>
    Public Function GetDadosProfessorEstagiario(FKPessoal As Integer) As List(Of DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario)
        Dim L As New List(Of DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario)

        Dim cmdText As String = "SELECT * "
        cmdText += "FROM PessoalProfessorEstagiario "
        cmdText += "WHERE (FK_Pessoal = @FKPessoal) AND (DeletedON IS NULL) "

        Dim db As DataTable = SQL.Q(BdItem.GestaoRecursosHumanos, cmdText, SQL.Parameter("FKPessoal", FKPessoal))

        For Each dr As DataRow In db.Rows
            L.Add(New DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario(dr.Try("PK_PessoalProfessorEstagiario", 0),
                                                                             dr.Try("NifOrientador", ""),
                                                                             dr.Try("Semestre", 0)))
        Next

        Return L
    End Function
    ''' <summary>
    ''' Same upsert pattern as SavePessoalAcaoFormacaoHorasEscalao; unlike
    ''' DeleteProfessorEstagiario, it writes no SaveAlteracaoIdentificacao entry.
    ''' </summary>
    Public Sub SaveProfessorEstagiario(FKPessoal As Integer, L As List(Of DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario), UtilizadorLog As String)
        For Each dto In L
            'Insert?
            Dim db As New DALPESSOAL.PessoalProfessorEstagiario(dto._PKPessoalProfEstagiario)
            db.Fk_Pessoal = FKPessoal
            db.NifOrientador = dto._Orientador
            db.Semestre = dto._Semestre
            db.Save(UtilizadorLog)
        Next
    End Sub

    ''' <summary>
    ''' Unlike the hours delete, this one loads the row first so it can log what is being removed. A
    ''' key of 0, or one that loads no existing row (IsNew), returns without logging or changing
    ''' anything.
    ''' </summary>
    Public Sub DeleteProfessorEstagiario(PKProfessorEstagiario As Integer, UtilizadorLog As String)
        If PKProfessorEstagiario = 0 Then Return
        Dim db As New DALPESSOAL.PessoalProfessorEstagiario(PKProfessorEstagiario)

        If db.IsNew Then Return

        'Regista log
        Dim DescRegisto As String = Left("Orientador: " & db.NifOrientador & "; Semestre: " & db.Semestre & "", 255)
        ' The log entry is written before the row is stamped, so if the later Save fails the log
        ' still records a deletion.
        SaveAlteracaoIdentificacao(db.Fk_Pessoal, "PROFESSOR ESTAGIARIO", DescRegisto, "Apagou registo", UtilizadorLog)

        'Update DeleteON/By
        db.DeletedOn = DateTime.Now
        db.DeletedBy = UtilizadorLog
        db.Save(UtilizadorLog)
    End Sub

    End Class

End Namespace
