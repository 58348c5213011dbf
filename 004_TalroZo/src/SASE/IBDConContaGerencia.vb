' Declares the data operations for DTOInfoContaGerencia records and their DTOContaGerencia values.
' It covers listing records by year, loading values for a date range and school, and saving them
' with cofre and deposito amounts before and after the period, plus handling DTODRE and DTOCargo
' data.
Namespace SASE
Public Interface IBDConContaGerencia

    Function GetListaContasGerencia(ano As Integer) As List(Of DALDTOsSASE.DTOInfoContaGerencia)

    Function GetValoresContaGerencia(datainicio As DateTime, datafim As DateTime, idescola As Integer, recalcular As Boolean, calculoRefeitorioFC As Boolean) As List(Of DALDTOsSASE.DTOContaGerencia)

    Function GetInfoDRE() As DALDTOsSASE.DTODRE

    Sub GravaValoresContaGerencia(ldto As List(Of DALDTOsSASE.DTOContaGerencia), datainicio As DateTime, datafim As DateTime, valorAnteriorEmCofre As Double, valorAnteriorEmDeposito As Double, valorSeguinteEmCofre As Double, valorSeguinteEmDeposito As Double, LOGUtilizadorIP As String)

    Sub GravaDre(dre As DALDTOsSASE.DTODRE)

    Function DevolveListaTipoCargos() As List(Of DALDTOsSASE.DTOCargo)

    ''' <summary>
    ''' Takes two separate DTOCargo lists, one of entries to save and one of entries to delete,
    ''' alongside the same DTOInfoContaGerencia.
    ''' </summary>
    Sub GravaInfoContaGerencia(cg As DALDTOsSASE.DTOInfoContaGerencia, lsave As List(Of DALDTOsSASE.DTOCargo), ldel As List(Of DALDTOsSASE.DTOCargo), LOGUtilizadorIP As String)

    Sub ApagaInfoContaGerencia(cg As DALDTOsSASE.DTOInfoContaGerencia)

    ''' <summary>
    ''' The result is typed as Object, so callers must cast it to the dictionary type they expect.
    ''' </summary>
    Function GetDicionarioSectoresEncargos(lsectores As List(Of String)) As Object

    Function GetUltimaDataAlteracao(cg As DALDTOsSASE.DTOInfoContaGerencia, ldto As List(Of DALDTOsSASE.DTOContaGerencia)) As String

    Sub AlteraDatasContaGerencia(ldatasold As List(Of Date), ldatasnew As List(Of Date))

    Function RefrescaListCargos(datainicio As DateTime, datafim As DateTime) As List(Of DALDTOsSASE.DTOCargo)


End Interface

End Namespace
