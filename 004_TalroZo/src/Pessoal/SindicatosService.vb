' Looks up, checks, saves and deletes union (Sindicato) records, using the Nome column as the
' lookup key and Numero as the numeric id. The two existence checks let a caller reject a
' duplicate name before calling GravaSindicato. The overload that takes an id is for edits, where
' the record's own row must not count as a duplicate.
Imports InovarDal.DALVENC
Imports Milalia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace Pessoal
Public Class SindicatosService

    ''' <summary>
    ''' Loads the record whose Nome equals Sigla; the record exists when IsNew is false after
    ''' loading.
    ''' </summary>
    Public Function VerificaExisteSindicato(ByVal Sigla As String) As Boolean
        Dim DALS As New GalmelioDal.DALVENC.Sindicato(Sindicato.Columns.Nome, Sigla)
        Return Not DALS.IsNew
    End Function

    ''' <summary>
    ''' Excludes the row whose Numero equals IgnoraId. For example, renaming record 5 to a name that
    ''' only record 5 has gives a count of 0, so the result is False.
    ''' </summary>
    Public Function VerificaExisteSindicato(ByVal Sigla As String, IgnoraId As Integer) As Boolean
        Dim nrs As Integer = DB.Select.From(Sindicato.Schema).Where(Sindicato.Columns.Nome).IsEqualTo(Sigla).And(Sindicato.Columns.Numero).IsNotEqualTo(IgnoraId).ExecuteDataSet().Tables(0).Rows.Count
        Return nrs > 0
    End Function


    ''' <summary>
    ''' Returns Nothing when no row matches; when several rows match, only the first is mapped.
    ''' </summary>
    Public Function DevSindicato(ByVal Sigla As String) As DTOSindicatos
        Dim dt As DataTable = DB.Select.From(Sindicato.Schema).Where(Sindicato.Columns.Nome).IsEqualTo(Sigla).ExecuteDataSet().Tables(0)

        Dim Temp As DTOSindicatos = Nothing
        If dt.Rows.Count > 0 Then
            Temp = New DTOSindicatos
            Dim dr As DataRow = dt.Rows(0)
            ' Numero is converted with CInt and has no fallback value, unlike the other fields.
            Temp.Id = CInt(DataRows.Try(dr, Sindicato.Columns.Numero))
            Temp.Email = DataRows.Try(Of String)(dr, Sindicato.Columns.Email, "")
            Temp.IdCodPostal = DataRows.Try(Of Integer)(dr, Sindicato.Columns.IDCodigoPostal, 0)
            Temp.Morada1 = DataRows.Try(Of String)(dr, Sindicato.Columns.Morada, "")
            Temp.Morada2 = DataRows.Try(Of String)(dr, Sindicato.Columns.Morada2, "")
            Temp.NIB = DataRows.Try(Of String)(dr, Sindicato.Columns.NConta, "")
            Temp.Nome = DataRows.Try(Of String)(dr, Sindicato.Columns.Nome, "")

        End If

        Return Temp
    End Function


    Public Sub GravaSindicato(ByVal S As DTOSindicatos, ByVal Utilizador As String)
        ' The record is loaded by S.Id, and Save either updates it or writes it as a new record,
        ' depending on whether that id was found.
        Dim DT As New Sindicato(S.Id)
        DT.Nome = S.Nome
        DT.NConta = S.NIB
        DT.Email = S.Email
        DT.Morada = S.Morada1
        DT.Morada2 = S.Morada2
        DT.IDCodigoPostal = S.IdCodPostal

        DT.Save(Utilizador)
    End Sub

    Public Sub ApagarSindicato(ByVal Id As Integer, ByVal Utilizador As String)
        ' Deletes by Numero, and Utilizador is passed along with the delete.
        Sindicato.Delete(Sindicato.Columns.Numero, Id, Utilizador)
    End Sub

End Class
End Namespace
