Namespace EnsinoBasico
    Partial Public Class UtilService
        ''' <summary>
        ''' The parts of a postal code (T_Codigos_Postais by its ID, the four digits from Codigo); empty parts when
        ''' the code is unknown. 004's callers read the parts, where 009's form joins them with "#".
        ''' </summary>
        Public Shared Shadows Function DaDadosCodigoPostal(idCodigoPostal As Integer) As DALDTOs.DTOCodigoPostal
            Dim cp As New InovarDal.DALMISI.T_Codigos_Postai(InovarDal.DALMISI.T_Codigos_Postai.Columns.Id, idCodigoPostal)
            If cp.IsNew Then Return New DALDTOs.DTOCodigoPostal("", "", "")
            Return New DALDTOs.DTOCodigoPostal(If(cp.CP3, ""), If(cp.Codigo, ""), If(cp.Localidade, ""))
        End Function
    End Class
End Namespace
