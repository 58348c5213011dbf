' Holds plain data objects for staff maps and records. There are two per-category tables of counts
' split into M and F columns: one over the bands Menos20 to Mais70, one over the levels Menos4 to
' Doutoramento. There are also the reference year and month for each table, subject absence
' notices tied to a class, and DiretorCiclo records with their teacher entries. Every constructor
' copies each argument straight into storage, and no method computes, checks or derives anything.
' Table rows carry the staff identification list behind their counts, and a DiretorCiclo carries
' its DTODiretorCicloDocente list, both held by reference.
Imports System.Collections.Generic

Namespace DALDTOsPESSOAL


    ''' <summary>
    ''' One row of the banded table for a single category: each band holds a male (_M) and female
    ''' (_F) count, closed by Total_M, Total_F and Total_Total.
    ''' </summary>
    Public Class DTOMapaDGAEPQuadro4

        ''' <summary>
        ''' PK_Categoria and Nome_Categoria identify which category the row's counts belong to.
        ''' </summary>
        Public Property PK_Categoria As Integer
        Public Property Nome_Categoria As String

        Public Property Menos20_M As Integer
        Public Property Menos20_F As Integer

        Public Property I2024_M As Integer
        Public Property I2024_F As Integer

        Public Property I2529_M As Integer
        Public Property I2529_F As Integer

        Public Property I3034_M As Integer
        Public Property I3034_F As Integer

        Public Property I3539_M As Integer
        Public Property I3539_F As Integer

        Public Property I4044_M As Integer
        Public Property I4044_F As Integer

        Public Property I4549_M As Integer
        Public Property I4549_F As Integer

        Public Property I5054_M As Integer
        Public Property I5054_F As Integer

        Public Property I5559_M As Integer
        Public Property I5559_F As Integer

        Public Property I6064_M As Integer
        Public Property I6064_F As Integer

        Public Property I6569_M As Integer
        Public Property I6569_F As Integer

        Public Property Mais70_M As Integer
        Public Property Mais70_F As Integer

        Public Property Total_M As Integer
        Public Property Total_F As Integer

        Public Property Total_Total As Integer

        ''' <summary>
        ''' Staff records behind the row's counts; the constructor stores the caller's list
        ''' reference, so later changes to that list are visible here, and Nothing is kept if
        ''' passed.
        ''' </summary>
        Public Property Lista_Pessoal As List(Of DALDTOs.DTODadosFuncIdentificacao)

        ''' <summary>
        ''' Arguments follow the property order, each band as an M then F pair; because every count
        ''' is Integer, a swapped pair compiles and is stored without complaint.
        ''' </summary>
        Public Sub New(PKCategoria As Integer, NomeCategoria As String, _
                       Menos20M As Integer, Menos20F As Integer, _
                       I2024M As Integer, I2024F As Integer, _
                       I2529M As Integer, I2529F As Integer, _
                       I3034M As Integer, I3034F As Integer, _
                       I3539M As Integer, I3539F As Integer, _
                       I4044M As Integer, I4044F As Integer, _
                       I4549M As Integer, I4549F As Integer, _
                       I5054M As Integer, I5054F As Integer, _
                       I5559M As Integer, I5559F As Integer, _
                       I6064M As Integer, I6064F As Integer, _
                       I6569M As Integer, I6569F As Integer, _
                       Mais70M As Integer, Mais70F As Integer, _
                       TotalM As Integer, TotalF As Integer, _
                       TotalTotal As Integer, _
                       ListaPessoal As List(Of DALDTOs.DTODadosFuncIdentificacao)
                       )

            ' Assigning the compiler-generated backing fields (underscore plus property name) sets
            ' the auto-properties directly, with no setter logic in between.
            _PK_Categoria = PKCategoria
            _Nome_Categoria = NomeCategoria

            _Menos20_M = Menos20M
            _Menos20_F = Menos20F

            _I2024_M = I2024M
            _I2024_F = I2024F

            _I2529_M = I2529M
            _I2529_F = I2529F

            _I3034_M = I3034M
            _I3034_F = I3034F

            _I3539_M = I3539M
            _I3539_F = I3539F

            _I4044_M = I4044M
            _I4044_F = I4044F

            _I4549_M = I4549M
            _I4549_F = I4549F

            _I5054_M = I5054M
            _I5054_F = I5054F

            _I5559_M = I5559M
            _I5559_F = I5559F

            _I6064_M = I6064M
            _I6064_F = I6064F

            _I6569_M = I6569M
            _I6569_F = I6569F

            _Mais70_M = Mais70M
            _Mais70_F = Mais70F

            ' Totals are stored as passed and never recomputed; for M counts 2 and 1 the caller
            ' must itself supply Total_M as 3, and Total_Total as Total_M plus Total_F.
            _Total_M = TotalM
            _Total_F = TotalF

            _Total_Total = TotalTotal

            _Lista_Pessoal = ListaPessoal

        End Sub

    End Class

    ''' <summary>
    ''' Same row shape as the banded table, but over the levels Menos4 through Doutoramento, with
    ''' the same totals and staff list.
    ''' </summary>
    Public Class DTOMapaDGAEPQuadro5

        Public Property PK_Categoria As Integer
        Public Property Nome_Categoria As String

        ''' <summary>
        ''' Explicit backing field for Menos4_M; its spelling differs from the property, so code
        ''' must write _Meno4_M, since no _Menos4_M field exists.
        ''' </summary>
        Private _Meno4_M As Integer
        Public Property Menos4_M As Integer
            Get
                Return _Meno4_M
            End Get
            Set(value As Integer)
                _Meno4_M = value
            End Set
        End Property
        ''' <summary>
        ''' Auto-implemented, so its hidden field is _Menos4_F, which the constructor writes
        ''' directly.
        ''' </summary>
        Public Property Menos4_F As Integer

        Public Property Ano4_M As Integer
        Public Property Ano4_F As Integer

        Public Property Ano6_M As Integer
        Public Property Ano6_F As Integer

        Public Property Ano9_M As Integer
        Public Property Ano9_F As Integer

        Public Property Ano11_M As Integer
        Public Property Ano11_F As Integer

        Public Property Ano12_M As Integer
        Public Property Ano12_F As Integer

        Public Property Bacharelato_M As Integer
        Public Property Bacharelato_F As Integer

        Public Property Licenciatura_M As Integer
        Public Property Licenciatura_F As Integer

        Public Property Mestrado_M As Integer
        Public Property Mestrado_F As Integer

        Public Property Doutoramento_M As Integer
        Public Property Doutoramento_F As Integer

        Public Property Total_M As Integer
        Public Property Total_F As Integer

        Public Property Total_Total As Integer

        Public Property Lista_Pessoal As List(Of DALDTOs.DTODadosFuncIdentificacao)

        ''' <summary>
        ''' Parameter Meno4M reaches Menos4_M only through _Meno4_M; the other pairs map to
        ''' auto-property backing fields of matching names.
        ''' </summary>
        Public Sub New(PKCategoria As Integer, NomeCategoria As String, _
                       Meno4M As Integer, Menos4F As Integer, _
                       Ano4M As Integer, Ano4F As Integer, _
                       Ano6M As Integer, Ano6F As Integer, _
                       Ano9M As Integer, Ano9F As Integer, _
                       Ano11M As Integer, Ano11F As Integer, _
                       Ano12M As Integer, Ano12F As Integer, _
                       BacharelatoM As Integer, BacharelatoF As Integer, _
                       LicenciaturaM As Integer, LicenciaturaF As Integer, _
                       MestradoM As Integer, MestradoF As Integer, _
                       DoutoramentoM As Integer, DoutoramentoF As Integer, _
                       TotalM As Integer, TotalF As Integer, _
                       TotalTotal As Integer, _
                       ListaPessoal As List(Of DALDTOs.DTODadosFuncIdentificacao)
                       )

            _PK_Categoria = PKCategoria
            _Nome_Categoria = NomeCategoria

            _Meno4_M = Meno4M
            _Menos4_F = Menos4F

            _Ano4_M = Ano4M
            _Ano4_F = Ano4F

            _Ano6_M = Ano6M
            _Ano6_F = Ano6F

            _Ano9_M = Ano9M
            _Ano9_F = Ano9F

            _Ano11_M = Ano11M
            _Ano11_F = Ano11F

            _Ano12_M = Ano12M
            _Ano12_F = Ano12F

            _Bacharelato_M = BacharelatoM
            _Bacharelato_F = BacharelatoF

            _Licenciatura_M = LicenciaturaM
            _Licenciatura_F = LicenciaturaF

            _Mestrado_M = MestradoM
            _Mestrado_F = MestradoF

            _Doutoramento_M = DoutoramentoM
            _Doutoramento_F = DoutoramentoF

            ' As in the banded table, these totals are taken on trust from the caller and not
            ' checked against the level counts.
            _Total_M = TotalM
            _Total_F = TotalF

            _Total_Total = TotalTotal

            ' The staff list is shared with the caller, not copied.
            _Lista_Pessoal = ListaPessoal

        End Sub

    End Class

    ''' <summary>
    ''' Reference year and month for each table (Quadro1, Quadro3_1 to Quadro3_3, Quadro4, Quadro5),
    ''' plus DataReferenciaCessacao as a full DateTime.
    ''' </summary>
    Public Class DTOMapaPeriodoReferencia

        ''' <summary>
        ''' Property without a modifier is Public; because the names already start with an
        ''' underscore, the constructor assigns these properties themselves, and their hidden fields
        ''' are named with a double underscore.
        ''' </summary>
        Property _Quadro1AnoRef As Integer

        Property _Quadro1MesRef As Integer

        Property _Quadro3_1AnoRef As Integer

        Property _Quadro3_1MesRef As Integer

        Property _Quadro3_2AnoRef As Integer

        Property _Quadro3_2MesRef As Integer

        Property _Quadro3_3AnoRef As Integer

        Property _Quadro3_3MesRef As Integer

        Property _Quadro4AnoRef As Integer

        Property _Quadro4MesRef As Integer

        Property _Quadro5AnoRef As Integer

        Property _Quadro5MesRef As Integer

        Property _DataReferenciaCessacao As DateTime

        ''' <summary>
        ''' Years and months are plain Integers with no range check, so a month of 0 or 13 is stored
        ''' as given.
        ''' </summary>
        Public Sub New(Quadro1AnoRef As Integer, Quadro1MesRef As Integer, _
                       Quadro3_1AnoRef As Integer, Quadro3_1MesRef As Integer, _
                       Quadro3_2AnoRef As Integer, Quadro3_2MesRef As Integer, _
                       Quadro3_3AnoRef As Integer, Quadro3_3MesRef As Integer, _
                       Quadro4AnoRef As Integer, Quadro4MesRef As Integer, _
                       Quadro5AnoRef As Integer, Quadro5MesRef As Integer, _
                       DataReferenciaCessacao As DateTime)

            _Quadro1AnoRef = Quadro1AnoRef
            _Quadro1MesRef = Quadro1MesRef

            _Quadro3_1AnoRef = Quadro3_1AnoRef
            _Quadro3_1MesRef = Quadro3_1MesRef
            _Quadro3_2AnoRef = Quadro3_2AnoRef
            _Quadro3_2MesRef = Quadro3_2MesRef
            _Quadro3_3AnoRef = Quadro3_3AnoRef
            _Quadro3_3MesRef = Quadro3_3MesRef

            _Quadro4AnoRef = Quadro4AnoRef
            _Quadro4MesRef = Quadro4MesRef

            _Quadro5AnoRef = Quadro5AnoRef
            _Quadro5MesRef = Quadro5MesRef

            ' DateTime is a value type, so the stored date is independent of the caller's
            ' variable.
            _DataReferenciaCessacao = DataReferenciaCessacao

        End Sub

    End Class

    ''' <summary>
    ''' One absence notice for a subject taught to a class: class year, name and subject, start and
    ''' end time, and FKTurma linking to the class record.
    ''' </summary>
    Public Class DTOComunicacaoFaltaDisciplina

        Property _PKComunicacaoFaltaDisciplina As Integer
        Property _TurmaAno As String
        Property _TurmaNome As String
        Property _TurmaDisciplina As String
        ''' <summary>
        ''' Times are kept as strings, so nothing parses them or ensures HoraInicio comes before
        ''' HoraFim.
        ''' </summary>
        Property _HoraInicio As String
        Property _HoraFim As String
        Property _FKTurma As Integer

        Public Sub New(PKComunicacaoFaltaDisciplina As Integer, TurmaAno As String, TurmaNome As String, TurmaDisciplina As String, HoraInicio As String, HoraFim As String, FKTurma As Integer)

            _PKComunicacaoFaltaDisciplina = PKComunicacaoFaltaDisciplina

            _TurmaAno = TurmaAno

            _TurmaNome = TurmaNome

            _TurmaDisciplina = TurmaDisciplina

            _HoraInicio = HoraInicio

            _HoraFim = HoraFim

            _FKTurma = FKTurma

        End Sub

        ''' <summary>
        ''' Leaves Integers at 0 and Strings at Nothing, so an instance can be created empty and
        ''' filled through its public properties afterward.
        ''' </summary>
        Public Sub New()

        End Sub

    End Class

    ''' <summary>
    ''' A DiretorCiclo record: its own key, FKPessoal pointing at a staff record, a display name,
    ''' and the teacher entries under it.
    ''' </summary>
    Public Class DTODiretorCiclo

        Property _PKDiretorCiclo As Integer

        Property _FKPessoal As Integer

        Property _NomeDiretorCiclo As String

        ''' <summary>
        ''' Held by reference; adding to the caller's list after construction also changes this
        ''' record's list.
        ''' </summary>
        Property _ListaDocentes As List(Of DTODiretorCicloDocente)

        Public Sub New(PKDiretorCiclo As Integer, FKPessoal As Integer, NomeDiretorCiclo As String,
                       ListaDocentes As List(Of DTODiretorCicloDocente))

            _PKDiretorCiclo = PKDiretorCiclo

            _FKPessoal = FKPessoal

            _NomeDiretorCiclo = NomeDiretorCiclo

            _ListaDocentes = ListaDocentes

        End Sub

    End Class

    ''' <summary>
    ''' One teacher entry in a DiretorCiclo list: its own key, FKPessoalDocente pointing at the
    ''' teacher's staff record, NumeroProcesso and a display name.
    ''' </summary>
    Public Class DTODiretorCicloDocente

        Property _PKDiretorCicloDocente As Integer

        Property _FKPessoalDocente As Integer

        Property _NumeroProcesso As Integer

        Property _NomeDocente As String

        ''' <summary>
        ''' Unlike DTOComunicacaoFaltaDisciplina, this type has no parameterless constructor, so
        ''' every instance needs all four values up front.
        ''' </summary>
        Public Sub New(PKDiretorCicloDocente As Integer, FKPessoalDocente As Integer, NumeroProcesso As Integer, NomeDocente As String)

            _PKDiretorCicloDocente = PKDiretorCicloDocente

            _FKPessoalDocente = FKPessoalDocente

            _NumeroProcesso = NumeroProcesso

            _NomeDocente = NomeDocente

        End Sub

    End Class

End Namespace
