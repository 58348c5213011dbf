' Holds the values of one falta record and has no behaviour of its own. Most values sit in private
' fields behind plain get/set properties, while the later values are public auto-properties whose
' underscore names are their real public names. A full constructor fills every value in one call.
' An empty constructor leaves each value at its type default, for callers that set properties one
' by one. Per-period detail lives in a separate DTOComunicacaoFaltasTempos object reached through
' TemposLectivos_Falta.
Namespace DALDTOs
Public Class DTOComunicacaoFaltas

    ''' <summary>
    ''' Backing field for the property PK_ComunicacaoFalta; the field is spelled differently from
    ''' the property, so trace uses by the property name.
    ''' </summary>
    Private _PK_ComunicacoFalta As Integer
    Private _FK_Funcionario As Integer
    Private _Tipo_Falta As String
    Private _Motivo_Falta As String
    ''' <summary>
    ''' _Dia_Falta keeps the day as text, while the auto-property _DiaFaltaDate keeps a Date; the
    ''' two are set separately, and nothing here converts one into the other or keeps them equal.
    ''' </summary>
    Private _Dia_Falta As String
    ''' <summary>
    ''' _NumDias_Falta, _Tempos_Falta and _Horas_Falta are plain counts with no range check, so any
    ''' Integer, including zero or a negative, is stored as given.
    ''' </summary>
    Private _NumDias_Falta As Integer
    Private _Tempos_Falta As Integer
    ''' <summary>
    ''' Holds a reference to the per-period flags object; it is Nothing after the empty constructor,
    ''' so check it before reading its flags.
    ''' </summary>
    Private _TemposLectivos_Falta As DTOComunicacaoFaltasTempos
    Private _SegundaFalta_Dia As Boolean
    Private _Horas_Falta As Integer
    Private _Meio_Dia As Boolean
    Private _Hora_Disciplina As String
    Private _Entregou_Plano As Boolean
    Private _FK_Falta As Integer
    Private _Cedula_Medico As String
    Private _FK_Convencao As Integer
    Private _Num_Convencao As String
    Private _Autorizacao_Falta As String
    Private _Despacho_Falta As String
    Private _Data_Despacho As String
    Private _Observacoes_Falta As String
    Private _Falta_RegistadaSecretaria As Boolean
    ''' <summary>
    ''' From here on the members are auto-properties rather than field-plus-property pairs, and the
    ''' constructor writes them through their setters.
    ''' </summary>
    Public Property _FKClassificacaoFalta As Integer
    Public Property _FKDocenteRecebeuPlano As Integer
    Public Property _NomeDocenteRecebeuPlano As String
    Public Property _CentroSaudeCodigo As String
    Public Property _CentroSaudeDescricao As String
    Public Property _ObservacoesAutorizacao As String
    ''' <summary>
    ''' An unset Date reads as Date.MinValue, which in VB also compares equal to Nothing, so a
    ''' missing day can be tested either way.
    ''' </summary>
    Public Property _DiaFaltaDate As Date

    Public Property PK_ComunicacaoFalta() As Integer
        Get
            Return _PK_ComunicacoFalta
        End Get
        Set(ByVal Value As Integer)
            _PK_ComunicacoFalta = Value
        End Set
    End Property
    Public Property FK_Funcionario() As Integer
        Get
            Return _FK_Funcionario
        End Get
        Set(ByVal Value As Integer)
            _FK_Funcionario = Value
        End Set
    End Property
    Public Property Tipo_Falta() As String
        Get
            Return _Tipo_Falta
        End Get
        Set(ByVal Value As String)
            _Tipo_Falta = Value
        End Set
    End Property
    Public Property Motivo_Falta() As String
        Get
            Return _Motivo_Falta
        End Get
        Set(ByVal Value As String)
            _Motivo_Falta = Value
        End Set
    End Property
    Public Property Dia_Falta() As String
        Get
            Return _Dia_Falta
        End Get
        Set(ByVal Value As String)
            _Dia_Falta = Value
        End Set
    End Property
    Public Property NumDias_Falta() As Integer
        Get
            Return _NumDias_Falta
        End Get
        Set(ByVal Value As Integer)
            _NumDias_Falta = Value
        End Set
    End Property
    Public Property Tempos_Falta() As Integer
        Get
            Return _Tempos_Falta
        End Get
        Set(ByVal Value As Integer)
            _Tempos_Falta = Value
        End Set
    End Property
    ''' <summary>
    ''' Get returns and Set stores the same object reference, so changes made through the returned
    ''' object show through this record too; nothing keeps that object's FK_ComunicacaoFalta equal
    ''' to this record's PK_ComunicacaoFalta.
    ''' </summary>
    Public Property TemposLectivos_Falta() As DTOComunicacaoFaltasTempos
        Get
            Return _TemposLectivos_Falta
        End Get
        Set(ByVal Value As DTOComunicacaoFaltasTempos)
            _TemposLectivos_Falta = Value
        End Set
    End Property
    Public Property SegundaFalta_Dia() As Boolean
        Get
            Return _SegundaFalta_Dia
        End Get
        Set(ByVal Value As Boolean)
            _SegundaFalta_Dia = Value
        End Set
    End Property
    Public Property Horas_Falta() As Integer
        Get
            Return _Horas_Falta
        End Get
        Set(ByVal Value As Integer)
            _Horas_Falta = Value
        End Set
    End Property
    Public Property Meio_Dia() As Boolean
        Get
            Return _Meio_Dia
        End Get
        Set(ByVal Value As Boolean)
            _Meio_Dia = Value
        End Set
    End Property
    Public Property Hora_Disciplina() As String
        Get
            Return _Hora_Disciplina
        End Get
        Set(ByVal Value As String)
            _Hora_Disciplina = Value
        End Set
    End Property
    Public Property Entregou_Plano() As Boolean
        Get
            Return _Entregou_Plano
        End Get
        Set(ByVal Value As Boolean)
            _Entregou_Plano = Value
        End Set
    End Property
    Public Property FK_Falta() As Integer
        Get
            Return _FK_Falta
        End Get
        Set(ByVal Value As Integer)
            _FK_Falta = Value
        End Set
    End Property
    Public Property Cedula_Medico() As String
        Get
            Return _Cedula_Medico
        End Get
        Set(ByVal Value As String)
            _Cedula_Medico = Value
        End Set
    End Property
    Public Property FK_Convencao() As Integer
        Get
            Return _FK_Convencao
        End Get
        Set(ByVal Value As Integer)
            _FK_Convencao = Value
        End Set
    End Property
    Public Property Num_Convencao() As String
        Get
            Return _Num_Convencao
        End Get
        Set(ByVal Value As String)
            _Num_Convencao = Value
        End Set
    End Property
    Public Property Autorizacao_Falta() As String
        Get
            Return _Autorizacao_Falta
        End Get
        Set(ByVal Value As String)
            _Autorizacao_Falta = Value
        End Set
    End Property
    Public Property Despacho_Falta() As String
        Get
            Return _Despacho_Falta
        End Get
        Set(ByVal Value As String)
            _Despacho_Falta = Value
        End Set
    End Property
    Public Property Data_Despacho() As String
        Get
            Return _Data_Despacho
        End Get
        Set(ByVal Value As String)
            _Data_Despacho = Value
        End Set
    End Property
    Public Property Observacoes_Falta() As String
        Get
            Return _Observacoes_Falta
        End Get
        Set(ByVal Value As String)
            _Observacoes_Falta = Value
        End Set
    End Property
    Public Property Falta_RegistadaSecretaria() As Boolean
        Get
            Return _Falta_RegistadaSecretaria
        End Get
        Set(ByVal Value As Boolean)
            _Falta_RegistadaSecretaria = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigns each argument to its member in order and does no validation. Many neighbouring
    ''' parameters share a type, so a call that swaps two of them still compiles and silently stores
    ''' the values in the wrong members; for example, passing the DataDespacho text where
    ''' DespachoFalta is expected is accepted.
    ''' </summary>
    Public Sub New(ByVal PKComunicacoFalta As Integer, ByVal FKFuncionario As Integer, ByVal TipoFalta As String, ByVal MotivoFalta As String, _
                   ByVal DiaFalta As String, ByVal NumDiasFalta As Integer, ByVal TemposFalta As Integer, ByVal TemposLectivosFalta As DTOComunicacaoFaltasTempos, _
                   ByVal SegundaFaltaDia As Boolean, ByVal HorasFalta As Integer, ByVal MeioDia As Boolean, ByVal HoraDisciplina As String, _
                   ByVal EntregouPlano As Boolean, ByVal FKFalta As Integer, ByVal CedulaMedico As String, ByVal FKConvencao As Integer, ByVal NumConvencao As String, ByVal AutorizacaoFalta As String, _
                   ByVal DespachoFalta As String, ByVal DataDespacho As String, ByVal ObservacoesFalta As String, ByVal FaltaRegistadaSecretaria As Boolean, _
                   ByVal FKClassificacaoFalta As Integer, ByVal FKDocenteRecebeuPlano As Integer, ByVal NomeDocenteRecebeuPlano As String, ByVal CentroSaudeCodigo As String, _
                   ByVal CentroSaudeDescricao As String, ByVal ObservacoesAutorizacao As String, ByVal DiaFaltaDate As Date)
        _PK_ComunicacoFalta = PKComunicacoFalta
        _FK_Funcionario = FKFuncionario
        _Tipo_Falta = TipoFalta
        _Motivo_Falta = MotivoFalta
        _Dia_Falta = DiaFalta
        _NumDias_Falta = NumDiasFalta
        _Tempos_Falta = TemposFalta
        ' Tempos_Falta is taken as given and is not derived from the Tempos object; with three of
        ' its flags True, Tempos_Falta still holds whatever number was passed in.
        _TemposLectivos_Falta = TemposLectivosFalta
        _SegundaFalta_Dia = SegundaFaltaDia
        _Horas_Falta = HorasFalta
        _Meio_Dia = MeioDia
        _Hora_Disciplina = HoraDisciplina
        _Entregou_Plano = EntregouPlano
        _FK_Falta = FKFalta
        _Cedula_Medico = CedulaMedico
        _FK_Convencao = FKConvencao
        _Num_Convencao = NumConvencao
        _Autorizacao_Falta = AutorizacaoFalta
        _Despacho_Falta = DespachoFalta
        _Data_Despacho = DataDespacho
        _Observacoes_Falta = ObservacoesFalta
        _Falta_RegistadaSecretaria = FaltaRegistadaSecretaria
        _FKClassificacaoFalta = FKClassificacaoFalta
        _FKDocenteRecebeuPlano = FKDocenteRecebeuPlano
        _NomeDocenteRecebeuPlano = NomeDocenteRecebeuPlano
        _CentroSaudeCodigo = CentroSaudeCodigo
        _CentroSaudeDescricao = CentroSaudeDescricao
        _ObservacoesAutorizacao = ObservacoesAutorizacao
        _DiaFaltaDate = DiaFaltaDate
    End Sub

    ''' <summary>
    ''' Leaves Integers at 0, Booleans at False, Strings and TemposLectivos_Falta at Nothing, and
    ''' _DiaFaltaDate at Date.MinValue; a record built this way needs each required property set
    ''' afterwards.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
End Namespace
