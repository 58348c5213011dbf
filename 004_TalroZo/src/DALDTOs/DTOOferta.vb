Namespace DALDTOs
''' <summary>
''' A short training unit (UFCD) offered in the applications for modular training: its code, name,
''' hours and key.
''' </summary>
Public Class DTOOferta
    Public Property Codigo As String
    Public Property UFCD As String
    Public Property Horas As Double
    Public Property Pk_UFCD As Integer

    Public Sub New(ByVal codigo As String, ByVal ufcd As String, ByVal horas As Double, ByVal pkUFCD As Integer)
        Me.Codigo = codigo
        Me.UFCD = ufcd
        Me.Horas = horas
        Me.Pk_UFCD = pkUFCD
    End Sub
End Class

''' <summary>
''' An offered unit as an applicant sees it: the rank of the applicant's preference for it and the
''' preference's key (both 0 when the applicant did not choose it).
''' </summary>
Public Class DTOOfertaParaInscricao
    Inherits DTOOferta
    Public Property NumeroPreferencia As Integer
    Public Property Pk_Preferencia As Integer

    Public Sub New(ByVal codigo As String, ByVal ufcd As String, ByVal horas As Double, ByVal pkUFCD As Integer, ByVal numeroPreferencia As Integer, ByVal pkPreferencia As Integer)
        MyBase.New(codigo, ufcd, horas, pkUFCD)
        Me.NumeroPreferencia = numeroPreferencia
        Me.Pk_Preferencia = pkPreferencia
    End Sub
End Class

''' <summary>An applicant's preference: the unit chosen and its rank.</summary>
Public Class DTOPreferencia
    Public Property Pk_Preferencia As Integer
    Public Property Pk_UFCD As Integer
    Public Property Pk_Inscricao As Integer
    Public Property NumeroPreferencia As Integer

    Public Sub New(ByVal pkPreferencia As Integer, ByVal pkUFCD As Integer, ByVal pkInscricao As Integer, ByVal numeroPreferencia As Integer)
        Me.Pk_Preferencia = pkPreferencia
        Me.Pk_UFCD = pkUFCD
        Me.Pk_Inscricao = pkInscricao
        Me.NumeroPreferencia = numeroPreferencia
    End Sub
End Class

''' <summary>A unit of the national catalogue (UFCD or UC) as the modular training lists it.</summary>
Public Class DTOUFCD
    Public Property CodigoUFCD As String
    Public Property UFCD As String
    Public Property CargaHorariaUnidade As Integer
    Public Property CodigoReferencia As Integer
    Public Property CodigoArea As Integer
    Public Property Referencial As String
    Public Property Nivel As Integer
    Public Property CargaHorariaArea As Integer
    Public Property Componente As String
    Public Property Area As String
    Public Property Pk_Curso_Ufcd As Integer
    Public Property Uc As Boolean
    Public Property PontosDeCredito As Double

    Public Sub New(ByVal codigoUFCD As String, ByVal ufcd As String, ByVal cargaHorariaUnidade As Integer, ByVal codigoReferencia As Integer, ByVal codigoArea As Integer,
                   ByVal referencial As String, ByVal nivel As Integer, ByVal cargaHorariaArea As Integer, ByVal componente As String, ByVal area As String,
                   ByVal pkCursoUfcd As Integer, ByVal uc As Boolean, ByVal pontosDeCredito As Double)
        Me.CodigoUFCD = codigoUFCD
        Me.UFCD = ufcd
        Me.CargaHorariaUnidade = cargaHorariaUnidade
        Me.CodigoReferencia = codigoReferencia
        Me.CodigoArea = codigoArea
        Me.Referencial = referencial
        Me.Nivel = nivel
        Me.CargaHorariaArea = cargaHorariaArea
        Me.Componente = componente
        Me.Area = area
        Me.Pk_Curso_Ufcd = pkCursoUfcd
        Me.Uc = uc
        Me.PontosDeCredito = pontosDeCredito
    End Sub
End Class
End Namespace
