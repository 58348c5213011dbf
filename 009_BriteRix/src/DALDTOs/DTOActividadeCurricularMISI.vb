' Holds one curricular-activity record. The constructor copies its five arguments into the
' properties, keeping the start and end dates as unparsed text.
Option Strict On
Namespace DALDTOs
Public Class DTOActividadeCurricularMISI

    Public Property PK_ActividadeCurricularMISI As Integer

    ''' <summary>
    ''' Text as given; nothing here checks that Data_Inicio comes before Data_Fim or that either is
    ''' a valid date.
    ''' </summary>
    Public Property Data_Inicio As String

    Public Property Data_Fim As String

    Public Property Designacao_Actividade As String

    Public Property Objectivos_Actividade As String

    Public Sub New(
                PKActividadeCurricularMISI As Integer, 
                DataInicio As String, 
                DataFim As String, 
                DesignacaoActividade As String,
                ObjectivosActividade As String
                )

        Me.PK_ActividadeCurricularMISI = PKActividadeCurricularMISI 
        Me.Data_Inicio = DataInicio 
        Me.Data_Fim = DataFim 
        Me.Designacao_Actividade = DesignacaoActividade
        Me.Objectivos_Actividade = ObjectivosActividade

    End Sub
    
End Class 
End Namespace
