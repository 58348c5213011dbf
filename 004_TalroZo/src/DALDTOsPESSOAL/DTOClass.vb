' Data-transfer classes that carry per-person records between layers: monthly overtime-hour
' figures, monthly notes tagged with a location label and a note type, training-action hour
' balances, and service time split into two values, each with its own detail list. Apart from the
' two stored detail lists, these types hold no shared state and call nothing outside themselves,
' so they can be filled in any order. Only DTOConfHorasExtraPessoal and DTONotasMensais carry
' logic beyond their constructors: a nonzero-hours check, and the default location list, note-type
' labels and filter criteria.
Namespace DALDTOsPESSOAL
Public Class DTOConfHorasExtraPessoal
    Public Property Pk_PessoalHorasExtra As Integer
    Public Property Fk_Pessoal As Integer
    Public Property Mes As Integer

    Public Property Horas1H_N As Double
    Public Property Horas1H_D As Double
    Public Property Horas2H_N As Double
    Public Property Horas2H_D As Double

    Public Property Horas1H_N_AA As Double
    Public Property Horas1H_D_AA As Double
    Public Property Horas2H_N_AA As Double
    Public Property Horas2H_D_AA As Double

    Public Property Nome As String
    Public Property Processo As Integer

    Public Property Horas1D_L As Double
    Public Property Horas2D_L As Double
    Public Property Horas1N_L As Double
    Public Property Horas2N_L As Double

    Public Property Horas1D_LR As Double
    Public Property Horas2D_LR As Double
    Public Property Horas1N_LR As Double
    Public Property Horas2N_LR As Double


    ''' <summary>
    ''' Parameter names match the property names apart from letter case, and Visual Basic ignores
    ''' case, so each assignment below needs Me. to reach the property. Without it, the parameter
    ''' would just be assigned to itself.
    ''' </summary>
    Public Sub New(pk_PessoalHorasExtra As Integer, fk_Pessoal As Integer, mes As Integer,
                   horas1H_N As Double, horas1H_D As Double, horas2H_N As Double, horas2H_D As Double,
                   horas1H_N_AA As Double, horas1H_D_AA As Double, horas2H_N_AA As Double, horas2H_D_AA As Double,
                   nome As String, processo As Integer,
                   Horas1D_L As Double, Horas2D_L As Double, Horas1N_L As Double, Horas2N_L As Double,
                   Horas1D_LR As Double, Horas2D_LR As Double, Horas1N_LR As Double, Horas2N_LR As Double)
        Me.Pk_PessoalHorasExtra = pk_PessoalHorasExtra
        Me.Fk_Pessoal = fk_Pessoal
        Me.Mes = mes

        Me.Horas1H_N = horas1H_N
        Me.Horas1H_D = horas1H_D
        Me.Horas2H_N = horas2H_N
        Me.Horas2H_D = horas2H_D

        Me.Horas1H_N_AA = horas1H_N_AA
        Me.Horas1H_D_AA = horas1H_D_AA
        Me.Horas2H_N_AA = horas2H_N_AA
        Me.Horas2H_D_AA = horas2H_D_AA

        Me.Nome = nome
        Me.Processo = processo

        Me.Horas1D_L = Horas1D_L
        Me.Horas2D_L = Horas2D_L
        Me.Horas1N_L = Horas1N_L
        Me.Horas2N_L = Horas2N_L

        Me.Horas1D_LR = Horas1D_LR
        Me.Horas2D_LR = Horas2D_LR
        Me.Horas1N_LR = Horas1N_LR
        Me.Horas2N_LR = Horas2N_LR

    End Sub

    ''' <summary>
    ''' Returns True when any of the sixteen hour fields is nonzero. The last field is tested apart
    ''' from the first fifteen, but the result is the same as checking all sixteen together. For
    ''' example, if every field is 0 except Horas2N_LR = 1.5, the first test gives False and the
    ''' second gives True, so the result is True. A NaN value compares unequal to 0 and therefore
    ''' also counts as having hours.
    ''' </summary>
    Public Function TemHoras() As Boolean
        If Not (Me.Horas1H_N = 0 AndAlso Me.Horas1H_D = 0 AndAlso Me.Horas2H_N = 0 AndAlso Me.Horas2H_D = 0 AndAlso Me.Horas1H_N_AA = 0 AndAlso Me.Horas1H_D_AA = 0 AndAlso Me.Horas2H_N_AA = 0 AndAlso Me.Horas2H_D_AA = 0 AndAlso Me.Horas1D_L = 0 AndAlso Me.Horas2D_L = 0 AndAlso Me.Horas1N_L = 0 AndAlso Me.Horas2N_L = 0 AndAlso Me.Horas1D_LR = 0 AndAlso Me.Horas2D_LR = 0 AndAlso Me.Horas1N_LR = 0) OrElse Not (Me.Horas2N_LR = 0) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Leaves every number at 0 and Nome at Nothing, so TemHoras returns False until values are
    ''' set.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
Public Class DTONotasMensais
    Public Property PK_NotasMensais As Integer
    Public Property Fk_Pessoal As Integer
    Public Property Nome As String
    Public Property Processo As String
    Public Property Local As String
    Public Property Descricao As String
    Public Property Montante As Double
    Public Property Mes As Integer
    Public Property Conclusao As Nullable(Of DateTime)

    ''' <summary>
    ''' Location labels for a note; Local is a plain string, so the property itself does not
    ''' restrict it to these values.
    ''' </summary>
    Public Const LOCAL_ABONOS As String = "Abonos"
    Public Const LOCAL_FOLHAS As String = "Folhas"
    Public Const LOCAL_PESSOAL As String = "Pessoal"
    Public Const LOCAL_CGA As String = "CGA"
    Public Const LOCAL_SS As String = "SS"
    Public Const LOCAL_ADSE As String = "ADSE"
    Public Const LOCAL_ADM As String = "ADM"
    Public Const LOCAL_IRS_M As String = "IRS-M"
    Public Const LOCAL_IRS_A As String = "IRS-A"
    Public Const LOCAL_RFUNDOS As String = "R. Fundos"
    Public Const LOCAL_GUIAS As String = "Guias"

    Public Property TipoNota As Tipo


    'sempre que esteja a true, deve ser actualizado por programação e como tal, se alterado quando soubermos, os valores devem ser sincronizados
    Public Property RegAutomatico As Boolean

    ''' <summary>
    ''' Builds a new list on every call with all eleven location constants, in the alphabetical
    ''' order of the constant names. Callers may change the returned list without affecting later
    ''' calls.
    ''' </summary>
    Public Shared Function GetLocaisPorDefeito() As List(Of String)
        Dim lst As New List(Of String)
        lst.Add(DTONotasMensais.LOCAL_ABONOS)
        lst.Add(DTONotasMensais.LOCAL_ADM)
        lst.Add(DTONotasMensais.LOCAL_ADSE)
        lst.Add(DTONotasMensais.LOCAL_CGA)
        lst.Add(DTONotasMensais.LOCAL_FOLHAS)
        lst.Add(DTONotasMensais.LOCAL_GUIAS)
        lst.Add(DTONotasMensais.LOCAL_IRS_A)
        lst.Add(DTONotasMensais.LOCAL_IRS_M)
        lst.Add(DTONotasMensais.LOCAL_PESSOAL)
        lst.Add(DTONotasMensais.LOCAL_RFUNDOS)
        lst.Add(DTONotasMensais.LOCAL_SS)
        Return lst
    End Function

    Public Sub New(pkNotasMensais As Integer, fkPessoal As Integer, nome As String, processo As String, local As String, descricao As String, montante As Double, mes As Integer, conclusao As Nullable(Of DateTime), tipoNota As Tipo, registoAutomatico As Boolean)
        Me.PK_NotasMensais = pkNotasMensais
        Me.Fk_Pessoal = fkPessoal
        Me.Nome = nome
        Me.Processo = processo
        Me.Local = local
        Me.Descricao = descricao
        Me.Montante = montante
        Me.Mes = mes
        Me.Conclusao = conclusao
        Me.TipoNota = tipoNota
        Me.RegAutomatico = registoAutomatico
    End Sub
    ''' <summary>
    ''' Processo, Local and Descricao start as empty strings rather than Nothing, while Nome stays
    ''' Nothing. Montante and Mes stay 0, Conclusao has no value, and the note type defaults to
    ''' Funcionario.
    ''' </summary>
    Public Sub New()
        Me.TipoNota = Tipo.Funcionario
        Me.Processo = ""
        Me.Local = ""
        Me.Descricao = ""
        Me.RegAutomatico = False
    End Sub

    Public Enum Tipo
        Outro = 0
        Funcionario = 1
    End Enum
    ''' <summary>
    ''' Criteria for selecting notes by location, by a list of person keys, by a list of months and
    ''' by completion state.
    ''' </summary>
    Public Class FiltroDados
        Public Enum EstadoAtual
            Todos = 0
            Concluido = 1
            NaoConcluido = 2
        End Enum
        Public Property Local As String
        Public Property LstFkPessoal As List(Of Integer)
        Public Property LstMeses As List(Of Integer)
        Public Property Estado As EstadoAtual
        Public Sub New(local As String)
            Me.Local = local
            Me.LstFkPessoal = Nothing
            Me.LstMeses = Nothing
            Me.Estado = EstadoAtual.Todos
        End Sub
        ''' <summary>
        ''' The list is stored by reference, so later changes the caller makes to it are seen
        ''' through this filter.
        ''' </summary>
        Public Sub New(local As String, lstFkPessoal As List(Of Integer))
            Me.Local = local
            Me.LstFkPessoal = lstFkPessoal
            Me.LstMeses = Nothing
            Me.Estado = EstadoAtual.Todos
        End Sub
        Public Sub New(local As String, lstFkPessoal As List(Of Integer), lstMeses As List(Of Integer))
            Me.Local = local
            Me.LstFkPessoal = lstFkPessoal
            Me.LstMeses = lstMeses
            Me.Estado = EstadoAtual.Todos
        End Sub
    End Class

    ''' <summary>
    ''' Returns a new dictionary with a display label for each of the two Tipo members. The indexer
    ''' assignment adds the key when it is missing.
    ''' </summary>
    Public Shared Function GetDictTiposNotas() As Dictionary(Of Tipo, String)
        Dim dict As New Dictionary(Of Tipo, String)
        dict(Tipo.Funcionario) = "Funcionário"
        dict(Tipo.Outro) = "Outro"
        Return dict
    End Function
End Class
''' <summary>
''' Holds a person's training action with its year as text, the hours recorded, the hours tied to
''' the pay grade, the hours still to use and the corrected hours, plus the key of the linked
''' record.
''' </summary>
Public Class DTOAccaoFormacaoHorasPUtilizar
#Region "Var"
    Public Property _PKPessoal As Integer
    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _Formacao As String
    Public Property _AnoFormacao As String
    Public Property _Horas As Double
    Public Property _HorasEscalao As Double
    Public Property _HorasPorUtilizar As Double
    Public Property _HorasCorretas As Double
    Public Property _PKRegBioAccaoFormacao As Integer
#End Region
#Region "methods and functions"

    ''' <summary>
    ''' Copies each argument into the property of the same name prefixed with an underscore, without
    ''' any checks or calculation.
    ''' </summary>
    Public Sub New(PKPessoal As Integer, Processo As Integer, Nome As String,
                   Formacao As String, AnoFormacao As String, Horas As Double,
                   HorasEscalao As Double, HorasPorUtilizar As Double, HorasCorretas As Double,
                   PKRegBioAccaoFormacao As Integer)
        _PKPessoal = PKPessoal
        _Processo = Processo
        _Nome = Nome
        _Formacao = Formacao
        _AnoFormacao = AnoFormacao
        _Horas = Horas
        _HorasEscalao = HorasEscalao
        _HorasPorUtilizar = HorasPorUtilizar
        _HorasCorretas = HorasCorretas
        _PKRegBioAccaoFormacao = PKRegBioAccaoFormacao

    End Sub
#End Region
End Class
''' <summary>
''' Holds two service-time values for a person, each with the list of detail entries it comes from.
''' </summary>
Public Class DTOTempoServicoCongelamento
#Region "Var"
    Public Property _PKPessoal As Integer
    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _ValorP1 As Double
    Public Property _DetalheP1 As List(Of DTOTempoServicoCongDetalhe)
    Public Property _ValorP2 As Double
    Public Property _DetalheP2 As List(Of DTOTempoServicoCongDetalhe)
#End Region

#Region "methods and functions"
    ''' <summary>
    ''' Both detail lists are kept as the references passed in, so the caller and this object share
    ''' the same lists.
    ''' </summary>
    Public Sub New(PKPessoal As Integer, Processo As Integer, Nome As String,
                   ValorP1 As Double, DetalheP1 As List(Of DTOTempoServicoCongDetalhe),
                   ValorP2 As Double, DetalheP2 As List(Of DTOTempoServicoCongDetalhe))
        _PKPessoal = PKPessoal
        _Processo = Processo
        _Nome = Nome
        _ValorP1 = ValorP1
        _DetalheP1 = DetalheP1
        _ValorP2 = ValorP2
        _DetalheP2 = DetalheP2
    End Sub
#End Region
End Class
End Namespace
