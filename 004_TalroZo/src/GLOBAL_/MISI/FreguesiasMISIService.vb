' Supports moving students' residence parishes from parishes flagged 'Extinta' to parishes flagged
' 'Nova' in the MISI parish table. DaListaFreguesiaExtintasIdentificacao finds the extinct parish
' keys that students still use and returns them as pairs with an empty new side.
' DaListaDeFreguesias offers 'Nova' candidates that share the first four code characters.
' UpdateFreguesiasIdentificacao then logs and applies each filled-in pair to the student
' identification table.
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL

Namespace GLOBAL_.MISI

Public Class FreguesiasMISIService

    '===================================================================================
    '=== DALs
    '===================================================================================

    Public Class UpdateDeFreguesias

        ''' <summary>
        ''' Pairs an original parish with its replacement. The two keys drive the update, and the
        ''' codes and names are used only in the log text.
        ''' </summary>
        Public Sub New(_PkFreguesiaOriginal As Integer, _CodFreguesiaOriginal As String, _NomeFreguesiaOriginal As String, _PkFreguesiaNova As Integer, _CodFreguesiaNova As String, _NomeFreguesiaNova As String)
            Pk_FreguesiaOriginal = _PkFreguesiaOriginal
            CodFreguesiaOriginal = _CodFreguesiaOriginal
            NomeFreguesiaOriginal = _NomeFreguesiaOriginal
            Pk_FreguesiaNova = _PkFreguesiaNova
            CodFreguesiaNova = _CodFreguesiaNova
            NomeFreguesiaNova = _NomeFreguesiaNova
        End Sub

        Public Property Pk_FreguesiaOriginal As Integer
        Public Property CodFreguesiaOriginal As String
        Public Property NomeFreguesiaOriginal As String
        Public Property Pk_FreguesiaNova As Integer
        Public Property CodFreguesiaNova As String
        Public Property NomeFreguesiaNova As String

    End Class

    '===================================================================================
    '=== public
    '===================================================================================

    Public Function DaListaDeFreguesias(codFreguesia As String) As List(Of DALDTOs.DTOFreguesia)
        ' Only the first four characters are compared, so every 'Nova' parish whose codfreg has
        ' the same four-character prefix is returned.
        Dim codigo As String = Mid(codFreguesia, 1, 4)
        Dim lista As List(Of DALDTOs.DTOFreguesia) = New List(Of DALDTOs.DTOFreguesia)

        Dim dt As DataTable = [SQL].Q(BD.Misi, "select * from freguesias_misi where left(codfreg, 4)  = @codigo and observacoes = 'Nova'", [SQL].[Parameter](Of String)("codigo", codigo))
        For Each row As DataRow In dt.Rows
            lista.Add(New DALDTOs.DTOFreguesia(DataRows.Try(row, "PK_Freguesiasmisi", 0), DataRows.Try(Of String)(row, "codfreg", ""), DataRows.Try(Of String)(row, "freguesia", "")))
        Next

        Return lista
    End Function

    Public Sub UpdateFreguesiasIdentificacao(updateFreguesia As List(Of UpdateDeFreguesias), utilizador As String, ip As String)

        Dim log As EnsinoBasico.LogService = New EnsinoBasico.LogService(utilizador, ip)

        ' Each pair is logged before its update runs, and the update rewrites every student whose
        ' residence key equals the original key. Pairs are applied in list order, so a pair whose
        ' original key is an earlier pair's new key also moves the students that pair just moved.
        ' A pair still holding the initial 0 writes 0 as the new key.
        For Each freg As UpdateDeFreguesias In updateFreguesia
            log.SetLog("ATUALIZACAO DE FREGUESIAS IDENTIFICACAO", "Atualizou a freguesia: " & freg.Pk_FreguesiaOriginal & " com o código: " & freg.CodFreguesiaOriginal & " e o nome: " & freg.NomeFreguesiaOriginal & " para a freguesia: " & freg.Pk_FreguesiaNova & " com o código: " & freg.CodFreguesiaNova & " e o nome: " & freg.NomeFreguesiaNova, Nothing, "")
            [SQL].X(BD.DB_I9, "update i_identaluno set id_freguesia_residencia = @Pk_FreguesiaNova where id_freguesia_residencia = @Pk_FreguesiaOriginal",
              [SQL].[Parameter](Of Integer)("Pk_FreguesiaNova", freg.Pk_FreguesiaNova),
              [SQL].[Parameter](Of Integer)("Pk_FreguesiaOriginal", freg.Pk_FreguesiaOriginal)
              )
        Next
    End Sub

    ''' <summary>
    ''' Returns the keys of parishes whose observacoes is exactly 'Extinta'.
    ''' </summary>
    Private Function DaPksFreguesiasExtintas() As List(Of Integer)

        Dim lista As List(Of Integer) = New List(Of Integer)
        Dim dt As DataTable = [SQL].Q(BD.Misi, "select pk_freguesiasmisi from freguesias_misi where observacoes = 'Extinta'", [SQL].EmptyParam)

        For Each row As DataRow In dt.Rows
            lista.Add(DataRows.Try(row, "pk_freguesiasmisi", 0))
        Next
        Return lista
    End Function

    Public Function DaListaFreguesiaExtintasIdentificacao() As List(Of UpdateDeFreguesias)
        Dim lista As List(Of UpdateDeFreguesias) = New List(Of UpdateDeFreguesias)
        Dim listaFreguesiasExtintas = DaPksFreguesiasExtintas()

        ' A placeholder key is added so that the IN clause built below is never empty.
        If listaFreguesiasExtintas.Count = 0 Then
            listaFreguesiasExtintas.Add(-99)
        End If
        ' DISTINCT gives one pair per extinct parish still in use, however many students reference
        ' it.
        Dim dt As DataTable = [SQL].Q(BD.DB_I9, "select distinct id_freguesia_residencia from i_identaluno where id_freguesia_residencia IN " & UtilService.BuildIN(listaFreguesiasExtintas, "") & " ", [SQL].EmptyParam)

        For Each row As DataRow In dt.Rows
            Dim idFreg As Integer = DataRows.Try(row, "id_freguesia_residencia", 0)
            ' Loads the parish row by key to supply the original code and name, one lookup per
            ' returned key.
            Dim freg = New Freguesias_Misi(idFreg)
            ' The new side starts as key 0 with an empty code and name, for the caller to fill in
            ' before passing the list to UpdateFreguesiasIdentificacao.
            lista.Add(New UpdateDeFreguesias(idFreg, freg.CodFreg, freg.Freguesia, 0, "", ""))
        Next


        Return lista
    End Function

End Class

End Namespace
