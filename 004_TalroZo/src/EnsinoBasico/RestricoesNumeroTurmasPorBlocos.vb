' Reads and writes, for each block, a limit on its number of classes. The reader joins every block
' with its optional restriction row and returns DTOs keyed by the block's BlocoX value. The writer
' takes one such DTO and loads the restriction entity with its ID. It applies the DTO's block and
' maximum to that entity, saves it when changed, and returns the DTO carrying the entity's key.
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Public Class RestricoesNumeroTurmasPorBlocos

    Public Function GetRestricoesTurmasPorBloco() As Dictionary(Of Integer, TalroZo.DALDTOs.DTORetricoesTurmaPorBloco)
        Dim res As New Dictionary(Of Integer, TalroZo.DALDTOs.DTORetricoesTurmaPorBloco)


        Dim dataTable As DataTable

        ' The left outer join keeps blocks that have no restriction row, so those still yield a
        ' DTO.
        dataTable = InovarDal.DALENSINOBASICO.DB.Select(
            InovarDal.DALENSINOBASICO.Bloco.Columns.BlocoX,
            InovarDal.DALENSINOBASICO.Bloco.Columns.Pk_Blocos,
            InovarDal.DALENSINOBASICO.RestricoesNumeroTurmaBloco.Columns.MaximoTurmaBloco,
            InovarDal.DALENSINOBASICO.RestricoesNumeroTurmaBloco.Columns.Pk_RestricoesNumeroTurmaBloco) _
            .From(InovarDal.DALENSINOBASICO.Bloco.Schema) _
            .LeftOuterJoin(InovarDal.DALENSINOBASICO.RestricoesNumeroTurmaBloco.Fk_BlocoColumn, InovarDal.DALENSINOBASICO.Bloco.Pk_BlocosColumn) _
            .ExecuteDataSet.Tables(0)

        dataTable.UnNullify()

        For Each row As DataRow In dataTable.Rows
            Dim blocoX As Integer
            Dim IDBloco As Integer
            Dim IDRestricaoTurmaPorBloco As Integer
            Dim MaximoTurmasBloco As Integer

            ' Each column is read with 0 as its fallback.
            blocoX = row.Try(InovarDal.DALENSINOBASICO.Bloco.Columns.BlocoX, 0)
            IDBloco = row.Try(InovarDal.DALENSINOBASICO.Bloco.Columns.Pk_Blocos, 0)
            IDRestricaoTurmaPorBloco = row.Try(InovarDal.DALENSINOBASICO.RestricoesNumeroTurmaBloco.Columns.Pk_RestricoesNumeroTurmaBloco, 0)
            MaximoTurmasBloco = row.Try(InovarDal.DALENSINOBASICO.RestricoesNumeroTurmaBloco.Columns.MaximoTurmaBloco, 0)

            Dim d As New DALDTOs.DTORetricoesTurmaPorBloco(IDRestricaoTurmaPorBloco, IDBloco, blocoX, MaximoTurmasBloco)
            ' Keying by BlocoX means a later row with the same BlocoX replaces the earlier one.
            res(blocoX) = d
        Next

        Return res
    End Function

    Public Function SaveRestricoesTurmasPorBloco(d As DALDTOs.DTORetricoesTurmaPorBloco) As DALDTOs.DTORetricoesTurmaPorBloco
        Dim rest As New InovarDal.DALENSINOBASICO.RestricoesNumeroTurmaBloco(d.IDRestricaoTurmaPorBloco)

        rest.Fk_Bloco = d.IDBloco
        rest.MaximoTurmaBloco = d.MaximoTurmasBloco

        ' Saving is skipped when assigning the same values left the entity unchanged.
        If rest.IsDirty Then rest.Save()

        ' Copying the entity's key back gives the caller the key the entity reports after the
        ' save.
        d.IDRestricaoTurmaPorBloco = rest.Pk_RestricoesNumeroTurmaBloco

        Return d
    End Function

End Class
End Namespace
