' Holds one discipline or module row of a class timetable together with its teacher. It carries
' paired curricular and modular keys for offer, matrix, distribution and option group, with an
' EModulo flag alongside them. Both constructors fill every paired key; the longer one chains to
' the shorter and then adds the teacher's key. Only two members compute instead of returning a
' field. Tempos converts the weekly hours into a count of lesson periods using the value read from
' MinutosPorTempoLectivoService. The Abreviatura getter derives and stores a dotted abbreviation
' from Descricao when none was given.
Namespace DALDTOs

    Public Class DtoModulosDisciplinasTurmaProfij

        Private _Categoria As String

        Private _Aulas_Apoio As Boolean

        Private _Abreviatura As String

        Private _PK_DisciplinaModulo As Int32

        ''' <summary>
        ''' Backs the property FK_OfertaDisciplinar, not one named Curricular. The same pairing of a
        ''' Curricular field with a Disciplinar property holds for the distribution and option-group
        ''' keys, while FK_MatrizCurricular keeps its field's name.
        ''' </summary>
        Private _FK_OfertaCurricular As Int32

        Private _FK_OfertaModular As Int32


        Private _FK_MatrizCurricular As Integer

        Private _FK_MatrizModular As Integer


        Private _FK_GrupoOpcaoCurricular As Int32

        Private _FK_GrupoOpcaoModular As Int32

        Private _FK_DistribuicaoCurricular As Int32

        Private _FK_DistribuicaoModular As Int32

        Private _Descricao As String

        Private _Ordem As Int32

        Private _Professor As String

        Private _Turno As Int32

        Private _TurnoInicial As Int32

        ''' <summary>
        ''' Weekly workload kept as a Double so fractional hours survive; Tempos rounds it up to
        ''' whole periods.
        ''' </summary>
        Private _CargaHorariaSemanal As Double

        Private _EModulo As Boolean

        ''' <summary>
        ''' Only the constructor that takes FKProfessor sets this; objects built with the shorter
        ''' constructor keep 0.
        ''' </summary>
        Private _FK_Professor As Integer


        ''' <summary>
        ''' Returns how many lesson periods cover the weekly hours. The service's Numero divided by
        ''' 60 gives the length of one period, and the hours are divided by that and rounded up, so
        ''' a partial period counts as a whole one. With 2.5 hours and a Numero of 45, 45/60 = 0.75
        ''' and 2.5/0.75 = 3.33, giving 4; with 3 hours the result is exactly 4. A zero workload
        ''' returns 0 without calling the service.
        ''' </summary>
        Public Function Tempos() As Integer
            If _CargaHorariaSemanal = 0 Then
                Return 0
            Else
                Dim tempoLectivoServiceInstance = MinutosPorTempoLectivoService.GetNumero
                ' Math.Ceiling yields a Double, which is narrowed implicitly to the Integer return
                ' type.
                Return Math.Ceiling((_CargaHorariaSemanal) / (tempoLectivoServiceInstance.Numero / 60))
            End If
        End Function

        Public Property PK_DisciplinaModulo As Integer
            Get
                Return _PK_DisciplinaModulo
            End Get
            Set(value As Integer)
                _PK_DisciplinaModulo = value
            End Set
        End Property

        Public Property FK_OfertaModular As Integer
            Get
                Return _FK_OfertaModular
            End Get
            Set(value As Integer)
                _FK_OfertaModular = value
            End Set
        End Property


        Public Property FK_OfertaDisciplinar As Integer
            Get
                Return _FK_OfertaCurricular
            End Get
            Set(value As Integer)
                _FK_OfertaCurricular = value
            End Set
        End Property

        Public Property FK_MatrizModular As Integer
            Get
                Return _FK_MatrizModular
            End Get
            Set(value As Integer)
                _FK_MatrizModular = value
            End Set
        End Property

        Public Property FK_MatrizCurricular As Integer
            Get
                Return _FK_MatrizCurricular
            End Get
            Set(value As Integer)
                _FK_MatrizCurricular = value
            End Set
        End Property

        Public Property FK_DistribuicaoDisciplinar As Integer
            Get
                Return _FK_DistribuicaoCurricular
            End Get
            Set(value As Integer)
                _FK_DistribuicaoCurricular = value
            End Set
        End Property

        Public Property FK_DistribuicaoModular As Integer
            Get
                Return _FK_DistribuicaoModular
            End Get
            Set(value As Integer)
                _FK_DistribuicaoModular = value
            End Set
        End Property

        Public Property FK_GrupoOpcaoDisciplinar As Integer
            Get
                Return _FK_GrupoOpcaoCurricular
            End Get
            Set(value As Integer)
                _FK_GrupoOpcaoCurricular = value
            End Set
        End Property

        Public Property FK_GrupoOpcaoModular As Integer
            Get
                Return _FK_GrupoOpcaoModular
            End Get
            Set(value As Integer)
                _FK_GrupoOpcaoModular = value
            End Set
        End Property

        Public Property Descricao As String
            Get
                Return _Descricao
            End Get
            Set(value As String)
                _Descricao = value
            End Set
        End Property

        ''' <summary>
        ''' The getter fills in and stores a default on read. An empty or Nothing abbreviation (VB
        ''' compares Nothing equal to "") becomes the first three characters of Descricao, and a
        ''' trailing dot is appended if missing. Because the result is written back to the field,
        ''' later reads return the same text without adding a second dot. Descricao "Matemática"
        ''' with no abbreviation gives "Mat."; a supplied "Port" becomes "Port."; "Fis." is returned
        ''' unchanged.
        ''' </summary>
        Public Property Abreviatura() As String
            Get
                ' Left returns the whole string when Descricao is shorter than three characters,
                ' and an empty string when it is Nothing.
                If _Abreviatura = "" Then _Abreviatura = Left(_Descricao, 3)
                If Not _Abreviatura.EndsWith(".") Then _Abreviatura &= "."
                Return _Abreviatura
            End Get
            Set(value As String)
                ' The setter stores the value raw; the dot is only added on the next read.
                _Abreviatura = value
            End Set
        End Property

        Public Property Ordem As Integer
            Get
                Return _Ordem
            End Get
            Set(value As Integer)
                _Ordem = value
            End Set
        End Property

        Public Property Professor As String
            Get
                Return _Professor
            End Get
            Set(value As String)
                _Professor = value
            End Set
        End Property

        Public Property Turno As Integer
            Get
                Return _Turno
            End Get
            Set(value As Integer)
                _Turno = value
            End Set
        End Property

        Public Property TurnoInicial As Integer
            Get
                Return _TurnoInicial
            End Get
            Set(value As Integer)
                _TurnoInicial = value
            End Set
        End Property

        Public Property CargaHorariaSemanal As Double
            Get
                Return _CargaHorariaSemanal
            End Get
            Set(value As Double)
                _CargaHorariaSemanal = value
            End Set
        End Property


        Public Property Aulas_Apoio As Boolean
            Get
                Return _Aulas_Apoio
            End Get
            Set(value As Boolean)
                _Aulas_Apoio = value
            End Set
        End Property

        Public Property Categoria As String
            Get
                Return _Categoria
            End Get
            Set(value As String)
                _Categoria = value
            End Set
        End Property

        Public Property EModulo As Boolean
            Get
                Return _EModulo
            End Get
            Set(value As Boolean)
                _EModulo = value
            End Set
        End Property

        Public Property FK_Professor As Integer
            Get
                Return _FK_Professor
            End Get
            Set(value As Integer)
                _FK_Professor = value
            End Set
        End Property

        ''' <summary>
        ''' Assigns every field except _FK_Professor and stores DiscAbrev unchanged, so the
        ''' abbreviation default is applied lazily by the getter. The parameters interleave
        ''' curricular and modular keys (offer, offer, matrix, matrix, and so on) in a different
        ''' order from the assignments below, so callers must follow the signature order.
        ''' </summary>
        Public Sub New(ByVal PKModuloDisciplina As Integer,
                       ByVal FKOfertaCurricular As Integer,
                       ByVal FKOfertaModular As Integer,
                       ByVal FKMatrizCurricular As Integer,
                       ByVal FKMatrizModular As Integer,
                       ByVal FKDistribuicaoCurricular As Integer,
                       ByVal FKDistribuicaoModular As Integer,
                       ByVal FKGrupoOpcaoDisciplinar As Integer,
                       ByVal FKGrupoOpcaoModular As Integer,
                       ByVal Nome As String,
                       ByVal DiscAbrev As String,
                       ByVal OrdemDisciplina As Integer,
                       ByVal NomeProfessor As String,
                       ByVal NumeroTurno As Integer,
                       ByVal NumTurnoInicial As Integer,
                       ByVal HorasSemanais As Double,
                       ByVal AulasApoio As Boolean, ByVal Cartegoria As String, ByVal eModulo As Boolean)

            MyBase.New()
            _Categoria = Cartegoria
            _PK_DisciplinaModulo = PKModuloDisciplina
            _FK_OfertaCurricular = FKOfertaCurricular
            _FK_MatrizCurricular = FKMatrizCurricular
            _FK_DistribuicaoCurricular = FKDistribuicaoCurricular
            _FK_GrupoOpcaoCurricular = FKGrupoOpcaoDisciplinar
            _Descricao = Nome
            _Abreviatura = DiscAbrev
            _Ordem = OrdemDisciplina
            _Professor = NomeProfessor
            _Turno = NumeroTurno
            _TurnoInicial = NumTurnoInicial
            _CargaHorariaSemanal = HorasSemanais
            _Aulas_Apoio = AulasApoio
            _EModulo = eModulo
            _FK_OfertaModular = FKOfertaModular
            _FK_MatrizModular = FKMatrizModular
            _FK_DistribuicaoModular = FKDistribuicaoModular
            _FK_GrupoOpcaoModular = FKGrupoOpcaoModular

        End Sub

        ''' <summary>
        ''' Adds the teacher's key on top of the first constructor. VB requires the Me.New call to
        ''' be the first statement, so this extra assignment runs after all other fields are set.
        ''' </summary>
        Public Sub New(ByVal PKModuloDisciplina As Integer,
                    ByVal FKOfertaCurricular As Integer,
                    ByVal FKOfertaModular As Integer,
                    ByVal FKMatrizCurricular As Integer,
                    ByVal FKMatrizModular As Integer,
                    ByVal FKDistribuicaoCurricular As Integer,
                    ByVal FKDistribuicaoModular As Integer,
                    ByVal FKGrupoOpcaoDisciplinar As Integer,
                    ByVal FKGrupoOpcaoModular As Integer,
                    ByVal Nome As String,
                    ByVal DiscAbrev As String,
                    ByVal OrdemDisciplina As Integer,
                    ByVal NomeProfessor As String,
                    ByVal NumeroTurno As Integer,
                    ByVal NumTurnoInicial As Integer,
                    ByVal HorasSemanais As Double,
                    ByVal AulasApoio As Boolean, ByVal Cartegoria As String, ByVal eModulo As Boolean, ByVal FKProfessor As Integer)

            Me.New(PKModuloDisciplina, FKOfertaCurricular, FKOfertaModular, FKMatrizCurricular, FKMatrizModular, FKDistribuicaoCurricular, FKDistribuicaoModular, FKGrupoOpcaoDisciplinar, FKGrupoOpcaoModular, Nome, DiscAbrev, OrdemDisciplina, NomeProfessor, NumeroTurno, NumTurnoInicial, HorasSemanais, AulasApoio, Cartegoria, eModulo)
            FK_Professor = FKProfessor

        End Sub

    End Class

End Namespace
