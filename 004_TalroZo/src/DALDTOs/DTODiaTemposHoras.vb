' Carries one ComunicacaoFalta entry as flat values, built either from the InovarDal
' ComunicacaoFalta entity or from a DTOComunicacaoFaltas through two shared factories. Both
' factories go through the seven-argument constructor, so they never set FKFalta or Manchas, which
' keep their defaults of 0 and Nothing. The Imports supplies the To_ddmmyyyy_ZeroPadded extension,
' which turns the entity's DiaFalta into the string this class stores.
Imports MilaLia.Core.Extensions

Namespace DALDTOs
Public Class DTODiaTemposHoras
    Public Property IdComunicacoFalta As Integer
    Public Property DiaFalta As String
    Public Property NumeroDias As Integer
    Public Property Tempos As Integer
    Public Property Horas As Integer
    Public Property MeioDia As Boolean
    Public Property Autorizacao As String
    Public Property FKFalta As Integer = 0
    ''' <summary>
    ''' It starts as Nothing rather than an empty list, so any code that reads it must check for
    ''' Nothing before iterating.
    ''' </summary>
    Public Property Manchas As List(Of InovarDal.PessoalOrmModel.ComunicacaoFaltaManchasHorario) = Nothing

    Public Sub New(ByVal idComunicacoFalta As Integer, ByVal diaFalta As String, ByVal numeroDias As Integer, ByVal tempos As Integer, ByVal horas As Integer, ByVal meioDia As Boolean, ByVal autorizacao As String)
        ' VB names are case-insensitive, so each parameter hides the property of the same name;
        ' the Me. prefix is what makes these lines assign the properties and not the parameters to
        ' themselves.
        Me.IdComunicacoFalta = idComunicacoFalta
        Me.DiaFalta = diaFalta
        Me.NumeroDias = numeroDias
        Me.Tempos = tempos
        Me.Horas = horas
        Me.MeioDia = meioDia
        Me.Autorizacao = autorizacao
    End Sub

    Public Shared Function FromDALComunicacaoFalta(obj As InovarDal.DALPESSOAL.ComunicacaoFalta) As DTODiaTemposHoras
        ' The entity's date goes through the To_ddmmyyyy_ZeroPadded extension to become the string
        ' held in DiaFalta; the other six values map one to one onto the constructor.
        Return New DTODiaTemposHoras(obj.Pk_ComunicacaoFaltas, _
                                     obj.DiaFalta.To_ddmmyyyy_ZeroPadded, _
                                     obj.NumDias, _
                                     obj.Tempos, _
                                     obj.Horas, _
                                     obj.MeioDia, _
                                     obj.Autorizacao)
    End Function

    Public Shared Function FromDTOComunicacaoFaltas(obj As DTOComunicacaoFaltas) As DTODiaTemposHoras
        ' Dia_Falta is passed through with no formatting step, so DiaFalta keeps whatever text the
        ' source DTO already holds.
        Return New DTODiaTemposHoras(obj.PK_ComunicacaoFalta, _
                                     obj.Dia_Falta, _
                                     obj.NumDias_Falta, _
                                     obj.Tempos_Falta, _
                                     obj.Horas_Falta, _
                                     obj.Meio_Dia, _
                                     obj.Autorizacao_Falta)
    End Function
End Class
End Namespace
