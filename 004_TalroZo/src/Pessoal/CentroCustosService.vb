Imports TalroZo.DALDTOs
Imports SubSonic
Imports InovarDal.DALVENC

Namespace Pessoal
    Public Class CentroCustosService

        ''' <summary>
        ''' Recebe uma lista de entidades do tipo DTOCentroCustos e faz update , sendo que se o ID passado for 0 cria um novo registo
        ''' </summary>
        Public Sub GravarListaCentroCusto(Lst As List(Of DTOCentroCustos), Utilizador As String)

            For Each ObjDto In Lst
                ' With a non-zero Id the stored record is loaded, then its code and description
                ' are overwritten.
                Dim ObjDAL As CentroCusto = New CentroCusto(ObjDto.Id)
                ObjDAL.Codigo = ObjDto.Codigo
                ObjDAL.Descricao = ObjDto.Descricao
                ObjDAL.Save(Utilizador)
            Next

        End Sub

        Public Function PodeApagarCentroCusto(IdCentroCusto As Integer) As Boolean

            'Deve verificar se há ligação na tabela pessoal
            Dim consulta = DB.Select(GalmelioDal.DALVENC.Pessoal.Columns.Pk_Pessoal).From(GalmelioDal.DALVENC.Pessoal.Schema).Where(GalmelioDal.DALVENC.Pessoal.Columns.CentroCustos).IsEqualTo(IdCentroCusto)
            ' Only the key column is fetched; one linked employee row is enough to block deletion.
            Dim DT = consulta.ExecuteDataSet.Tables(0)

            If DT.Rows.Count > 0 Then
                Return False
            Else
                Return True
            End If

        End Function

        Public Sub ApagarCentroCusto(IdCentroCusto As Integer, UtilizadorLOG As String)

            ' Id 0 marks a record not yet created, so it is skipped with nothing logged or
            ' deleted.
            If IdCentroCusto <> 0 Then


                Dim DalCentroCusto As CentroCusto = New CentroCusto(IdCentroCusto)
                Dim TabelasGeraisService As TabelasGeraisService = New TabelasGeraisService
                ' The log is written before the delete, while Codigo and Descricao can still be
                ' read from the loaded record.
                TabelasGeraisService.SaveRegistoLOG(Date.Now.Year, "APAGOU CENTRO CUSTOS", "Apagou Centro Custos PK:" & IdCentroCusto & "; Codigo:" & DalCentroCusto.Codigo & "; Descr:" & DalCentroCusto.Descricao & "", Nothing, UtilizadorLOG)

                'Os TE associados são apagadas pela BASE DE DADOS - relação de cascade
                SubSonic.ActiveRecord(Of CentroCusto).Delete(IdCentroCusto)
            End If

        End Sub

    End Class

End Namespace
