Namespace DALDTOs
    ''' <summary>
    ''' The characterisation of a private school for MISI: autonomy, parallelism, contracts, entity and licences.
    ''' </summary>
    Public Class DTOCaracterizacaoEscolaMISI

        Public Property PK_Caracterizacao As Integer
        ''' <summary>
        ''' The constructor assigns its argument over this initial empty list. The instance
        ''' therefore holds the caller's own list, or Nothing if Nothing was passed.
        ''' </summary>
        Public Property Tipos_Autonomia As New List(Of DTOEscolaAutonomiaMISI)
        Public Property Tipos_Pararelismo As New List(Of DTOEscolaParalelismoMISI)
        ''' <summary>
        ''' Tipos_Contratos holds plain integer codes, unlike the autonomy and parallelism lists,
        ''' which hold DTO objects.
        ''' </summary>
        Public Property Tipos_Contratos As New List(Of Integer)
        ''' <summary>
        ''' Cod_TipoEntidade and Designacao_Entidade are stored as given, and nothing checks that
        ''' the text agrees with the code.
        ''' </summary>
        Public Property Cod_TipoEntidade As Integer
        Public Property Designacao_Entidade As String
        Public Property Elementos_Entidade As New List(Of DTOElementosEntidadeEscolaMISI)
        ''' <summary>
        ''' All the dates and licence texts here are strings that are never parsed.
        ''' </summary>
        Public Property Data_Provisoria As String
        Public Property Nome_Alvara As String
        Public Property Data_Alvara As String
        Public Property Autorizacao_Def As String
        Public Property Data_Autorizacao As String
        ''' <summary>
        ''' No range check is made, so a zero or negative capacity is kept.
        ''' </summary>
        Public Property Lotacao_Turmas As Integer

        ''' <summary>
        ''' The three lists are stored by reference. Adding to the caller's list after construction
        ''' changes this object too.
        ''' </summary>
        Public Sub New(ByVal PK_Caracterizacao As Integer, ByVal Tipos_Autonomia As List(Of DTOEscolaAutonomiaMISI), ByVal Tipos_Pararelismo As List(Of DTOEscolaParalelismoMISI), ByVal Tipos_Contratos As List(Of Integer), ByVal Cod_TipoEntidade As Integer, ByVal Designacao_Entidade As String, ByVal Elementos_Entidade As List(Of DTOElementosEntidadeEscolaMISI), ByVal Data_Provisoria As String, ByVal Nome_Alvara As String, ByVal Data_Alvara As String, ByVal Autorizacao_Def As String, ByVal Data_Autorizacao As String, ByVal Lotacao_Turmas As Integer)
            Me.PK_Caracterizacao = PK_Caracterizacao
            Me.Tipos_Autonomia = Tipos_Autonomia
            Me.Tipos_Pararelismo = Tipos_Pararelismo
            Me.Tipos_Contratos = Tipos_Contratos
            Me.Cod_TipoEntidade = Cod_TipoEntidade
            Me.Designacao_Entidade = Designacao_Entidade
            Me.Elementos_Entidade = Elementos_Entidade
            Me.Data_Provisoria = Data_Provisoria
            Me.Nome_Alvara = Nome_Alvara
            Me.Data_Alvara = Data_Alvara
            Me.Autorizacao_Def = Autorizacao_Def
            Me.Data_Autorizacao = Data_Autorizacao
            Me.Lotacao_Turmas = Lotacao_Turmas
        End Sub

    End Class
End Namespace
