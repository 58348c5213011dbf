' Provides service calls over two data layers: a check on whether a teacher already has a user
' link, teacher and school-year lists turned into DTOs, teacher record saves and lookups, and a
' check for duplicate ID-card numbers. It also manages a table of extra ASE levels, which supports
' soft delete and an active flag. GetListaEscaloesParaMatricula merges a fixed, year-dependent
' list of levels with the active extra levels from that table. The result is a key/value table for
' enrolment choices.
Imports System.Data.SqlClient
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL

Namespace GLOBAL_
    Public Class DiversosService

        ''' <summary>
        ''' Returns True only when no user link rows reference the given key in the Fk_Professor
        ''' column. Any match returns False.
        ''' </summary>
        Public Function VerificaUtilizadorJaExistente(ByVal Fk_Pessoal As Integer) As Boolean

            Dim LigacaoUtilizadorProfessor As DALIDENT.LigacaoUtilizadorProfessorCollection = DALIDENT.DB.Select().From(DALIDENT.LigacaoUtilizadorProfessor.Schema).Where(DALIDENT.LigacaoUtilizadorProfessor.Columns.Fk_Professor).IsEqualTo(Fk_Pessoal).ExecuteAsCollection(Of DALIDENT.LigacaoUtilizadorProfessorCollection)()

            ' Count is an Integer used as a Boolean, so any non-zero count takes this branch.
            If LigacaoUtilizadorProfessor.Count Then
                Return False
            End If
            Return True
        End Function

        Public Function LoadDocentesParaPesquisa() As List(Of DALDTOs.DTODocentes)
            Dim ListaDocentes As New List(Of DALDTOs.DTODocentes)
            ' Only teachers whose Apagado column equals 0 are listed.
            Dim DCollDocentes As DALIDENT.ProfessorCollection = DALIDENT.DB.Select().From(DALIDENT.Professor.Schema).Where(DALIDENT.Professor.Columns.Apagado).IsEqualTo(0).ExecuteAsCollection(Of DALIDENT.ProfessorCollection)()

            For Each item In DCollDocentes
                ListaDocentes.Add(New DALDTOs.DTODocentes(item.Nome, item.NomeReduzido, item.Fk_Pessoal, item.NumID, item.NumeroContribuinte, item.Email, item.Telefone, item.Pk_Professor, item.Pk_Professor))
            Next

            Return ListaDocentes
        End Function

        Public Function LoadAnosLectivos() As List(Of DALDTOs.DTOAnoLectivoEFA)
            Dim ListaAnosLectivos As New List(Of DALDTOs.DTOAnoLectivoEFA)
            Dim DCollAnosLectivos As DALIDENT.AnoLectivoCollection

            DCollAnosLectivos = New DALIDENT.AnoLectivoCollection().Load()

            For Each item In DCollAnosLectivos
                ListaAnosLectivos.Add(New DALDTOs.DTOAnoLectivoEFA(item.Pk_AnoLectivo, item.Ano))
            Next

            Return ListaAnosLectivos
        End Function

        Public Sub SaveDocenteIDENT(ByVal Pk_Docente As Integer, ByVal Nome As String, ByVal NomeReduzido As String, ByVal NIF As Integer, ByVal BI As String, ByVal Email As String, ByVal Telefone As String)
            ' The Professor is built from the given key, and all seven fields are then overwritten
            ' before Save.
            Dim ProfessorNovo As New DALIDENT.Professor(Pk_Docente)
            ProfessorNovo.Nome = Nome
            ProfessorNovo.NomeReduzido = NomeReduzido
            ProfessorNovo.NumeroContribuinte = NIF
            ProfessorNovo.NumID = BI
            ProfessorNovo.Email = Email
            ProfessorNovo.Telefone = Telefone

            ProfessorNovo.Save()

        End Sub

        Public Function DaInfoPessoal(ByVal NumeroBI As String) As DALIDENT.Professor
            ' Looks the teacher up by the NumID column rather than by primary key, so the ID-card
            ' number acts as the lookup key.
            Dim ProfIDENT As New DALIDENT.Professor(DALIDENT.Professor.Columns.NumID, NumeroBI)
            Return ProfIDENT

        End Function


        Public Function VerificaBIsIguais(ByVal TextoAComparar As String) As Boolean

            ' Searches the staff table of the other data layer, not the teacher table.
            Dim DC_PESSOAL As DALGESTREC.PessoalCollection = DALGESTREC.DB.Select().From(DALGESTREC.Pessoal.Schema).Where(DALGESTREC.Pessoal.Columns.Numero_Bi).IsEqualTo(TextoAComparar).ExecuteAsCollection(Of DALGESTREC.PessoalCollection)()

            If DC_PESSOAL.Count > 0 Then
                Return True
            Else
                Return False
            End If

        End Function


#Region "Escaloes Aulas Servico Externo"

        ''' <summary>
        ''' Plain holder for one extra level row, shared by the list, save and enrolment-list
        ''' methods below.
        ''' </summary>
        Public Class DtoEscalaoExtra
            Public Sub New(PKEscalao As Integer, Escalao As String, Ativo As Boolean)
                _PKEscalao = PKEscalao
                _Escalao = Escalao
                _Ativo = Ativo
            End Sub
            Public Property _PKEscalao As Integer
            Public Property _Escalao As String
            Public Property _Ativo As Boolean
        End Class

        Public Function GetListaEscaloesAseExtra(SoAtivos As Boolean) As List(Of DtoEscalaoExtra)
            Dim L As New List(Of DtoEscalaoExtra)
            ' The query is built from library-provided table and column names only, so it runs
            ' with an empty parameter set.
            Dim strSql As String = $"SELECT * FROM {DALIDENT.Tables.EscalaoAseExtra} "
            ' Soft-deleted rows, meaning those with DeletedOn set, are always excluded, so
            ' DeleteEscaloesAseExtra hides a level from every caller.
            strSql &= $"WHERE ({DALIDENT.EscalaoAseExtra.DeletedOnColumn.QualifiedName} IS NULL) "
            If SoAtivos Then
                strSql &= $"AND ({DALIDENT.EscalaoAseExtra.AtivoColumn.QualifiedName} <> 0) "
            End If
            strSql &= $"ORDER BY {DALIDENT.EscalaoAseExtra.EscalaoColumn.QualifiedName}"
            Dim tb As DataTable = SQL.Q(BdItem.Ident, strSql, SQL.EmptyParam)
            For Each r As DataRow In tb.Rows
                ' Try falls back to 0, "" or False when a column value is unavailable, so each row
                ' still yields a DTO.
                Dim d As New DtoEscalaoExtra(r.Try(DALIDENT.EscalaoAseExtra.Columns.Pk_EscalaoAseExtra, 0),
                                             r.Try(DALIDENT.EscalaoAseExtra.Columns.Escalao, ""),
                                             r.Try(DALIDENT.EscalaoAseExtra.Columns.Ativo, False))
                L.Add(d)
            Next
            Return L
        End Function

        Public Sub DeleteEscaloesAseExtra(PKEscalao As Integer, UtilizadorLOG As String)
            Dim o As New DALIDENT.EscalaoAseExtra(PKEscalao)
            ' Nothing is written when the key does not match an existing record.
            If o.IsNew Then Exit Sub
            ' Marks the row as deleted instead of removing it, and records who deleted it and
            ' when.
            o.DeletedOn = Date.Now
            o.DeletedBy = UtilizadorLOG
            o.Save(UtilizadorLOG)
        End Sub

        Public Sub SaveEscaloesAseExtra(L As List(Of DtoEscalaoExtra), UtilizadorLOG As String)
            For Each d In L
                ' Each DTO is loaded by its key, and only Escalao and Ativo are copied before
                ' saving under the logging user.
                Dim o As New DALIDENT.EscalaoAseExtra(d._PKEscalao)
                o.Escalao = d._Escalao
                o.Ativo = d._Ativo
                o.Save(UtilizadorLOG)
            Next
        End Sub

        ''' <summary>
        ''' Fills the caller's table in place, so the table must already have two columns, the first
        ''' named Key. For example, a school year of 2017 adds C, NEEC and POPH through POPHS
        ''' including POPHC. A year of 2016 adds none of the three. A year of 2018 or later adds the
        ''' POCH set instead of the POPH set.
        ''' </summary>
        Public Sub GetListaEscaloesParaMatricula(EscAtual As String, AnoLetivo As Integer, DTEscaloesAse As DataTable)
            ' A null current level is turned into an empty string so the Trim check further down
            ' works.
            If String.IsNullOrEmpty(EscAtual) Then EscAtual = ""
            ' The first row is a blank choice.
            DTEscaloesAse.Rows.Add("", "")
            DTEscaloesAse.Rows.Add("<S/D>", "<S/D>")
            DTEscaloesAse.Rows.Add("A", "A")
            DTEscaloesAse.Rows.Add("B", "B")
            If AnoLetivo >= 2017 Then
                DTEscaloesAse.Rows.Add("C", "C")
            End If

            DTEscaloesAse.Rows.Add("NEEA", "NEEA")
            DTEscaloesAse.Rows.Add("NEEB", "NEEB")

            If AnoLetivo >= 2017 Then
                DTEscaloesAse.Rows.Add("NEEC", "NEEC")
            End If

            If AnoLetivo >= 2018 Then
                DTEscaloesAse.Rows.Add("POCH", "POCH")
                DTEscaloesAse.Rows.Add("POCHA", "POCHA")
                DTEscaloesAse.Rows.Add("POCHB", "POCHB")
                DTEscaloesAse.Rows.Add("POCHC", "POCHC")
                DTEscaloesAse.Rows.Add("POCHS", "POCHS")
            Else
                DTEscaloesAse.Rows.Add("POPH", "POPH")
                DTEscaloesAse.Rows.Add("POPHA", "POPHA")
                DTEscaloesAse.Rows.Add("POPHB", "POPHB")
                If AnoLetivo >= 2017 Then
                    DTEscaloesAse.Rows.Add("POPHC", "POPHC")
                End If

                DTEscaloesAse.Rows.Add("POPHS", "POPHS")
            End If
            Dim L As List(Of DtoEscalaoExtra) = GetListaEscaloesAseExtra(True)
            For Each item In L
                ' Active extra levels are appended only when their key is not already present.
                ' Single quotes are doubled because DataTable.Select parses the filter as an
                ' expression.
                If DTEscaloesAse.Select("Key = '" & Replace(item._Escalao, "'", "''") & "'").Length = 0 Then DTEscaloesAse.Rows.Add(item._Escalao, item._Escalao)
            Next

            If Trim(EscAtual) <> "" Then
                ' The lookup uses the upper-cased value but the original casing is added, so a
                ' level that is no longer offered can still appear as the current choice.
                If (DTEscaloesAse.Select("Key = '" & Replace(EscAtual.ToUpper, "'", "''") & "'").Length = 0) Then
                    DTEscaloesAse.Rows.Add(EscAtual, EscAtual)
                End If
            End If

            ' Marks every added row as unchanged, so the filled table carries no pending
            ' additions.
            DTEscaloesAse.AcceptChanges()
        End Sub

#End Region

    End Class
End Namespace
