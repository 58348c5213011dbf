' Carries one row of a course's curriculum hours. The row is a discipline, or a module when
' Modular is True, and holds its total hours and its hours split into three year slots. Each slot
' pairs an hour count with the key of the distribution row it came from. A slot that is never
' filled stays 0. One constructor sets every property, and
' MapToDTODisciplinasTurmasCargasHorariasProfij rewrites only the slots.
Namespace DALDTOs
''' <summary>
''' Dto do ecra EduConsultasCargaCurriculoCursoProfij.aspx
''' </summary>
Public Class DTODisciplinasTurmasCargasHorariasProfij
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property CargaHorariaTotal As Integer

    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer

    ''' <summary>
    ''' Year slots are positional: slot 1 is the first year of the course's level, not a fixed
    ''' school year. For modular rows the Fk_ keys hold module distribution keys.
    ''' </summary>
    Public Property CargaHorariaAno1Modulares As Integer
    Public Property Fk_DistribuicaoCurricularAno1 As Integer

    Public Property CargaHorariaAno2Modulares As Integer
    Public Property Fk_DistribuicaoCurricularAno2 As Integer

    Public Property CargaHorariaAno3Modulares As Integer
    Public Property Fk_DistribuicaoCurricularAno3 As Integer

    Public Property Ordem As Integer
    Public Property MostraDisciplinaNaPauta As Boolean
    ''' <summary>
    ''' True marks module rows. In those rows Fk_Disciplina holds the module key and NomeExtenso
    ''' holds the UFCD code or an empty string.
    ''' </summary>
    Public Property Modular As Boolean

    ''' <summary>
    ''' Overwrites only the three year slots and leaves identity, totals, order and flags as they
    ''' were.
    ''' </summary>
    Public Sub MapToDTODisciplinasTurmasCargasHorariasProfij(ByVal cargaHorariaAno1 As Integer, ByVal fk_DistribuicaoCurricularAno1 As Integer, ByVal cargaHorariaAno2 As Integer,
                                                             ByVal fk_DistribuicaoCurricularAno2 As Integer, ByVal cargaHorariaAno3 As Integer, ByVal fk_DistribuicaoCurricularAno3 As Integer)

        Me.CargaHorariaAno1Modulares = cargaHorariaAno1
        Me.Fk_DistribuicaoCurricularAno1 = fk_DistribuicaoCurricularAno1

        Me.CargaHorariaAno2Modulares = cargaHorariaAno2
        Me.Fk_DistribuicaoCurricularAno2 = fk_DistribuicaoCurricularAno2

        Me.CargaHorariaAno3Modulares = cargaHorariaAno3
        Me.Fk_DistribuicaoCurricularAno3 = fk_DistribuicaoCurricularAno3

    End Sub

    ''' <summary>
    ''' Leaves every Integer at 0, NomeExtenso at Nothing and both flags False.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Each argument maps onto the property of the same meaning, in declaration order.
    ''' </summary>
    Public Sub New(fkCurso As Integer, fk_Disciplina As Integer, NomeExtenso As String, CargaHorariaTotal As Integer,
                   fk_GrupoOpcaoDisciplinar As Integer, pk_MatrizCurricular As Integer, cargaHorariaAno1 As Integer,
                   fk_DistribuicaoCurricularAno1 As Integer, cargaHorariaAno2 As Integer, fk_DistribuicaoCurricularAno2 As Integer,
                   cargaHorariaAno3 As Integer, fk_DistribuicaoCurricularAno3 As Integer, ordem As Integer, mostraDisciplinaNaPauta As Boolean,
                   modular As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fk_Disciplina
        Me.NomeExtenso = NomeExtenso
        Me.CargaHorariaTotal = CargaHorariaTotal

        Me.Fk_GrupoOpcaoDisciplinar = fk_GrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pk_MatrizCurricular

        Me.CargaHorariaAno1Modulares = cargaHorariaAno1
        Me.Fk_DistribuicaoCurricularAno1 = fk_DistribuicaoCurricularAno1

        Me.CargaHorariaAno2Modulares = cargaHorariaAno2
        Me.Fk_DistribuicaoCurricularAno2 = fk_DistribuicaoCurricularAno2

        Me.CargaHorariaAno3Modulares = cargaHorariaAno3
        Me.Fk_DistribuicaoCurricularAno3 = fk_DistribuicaoCurricularAno3

        Me.Ordem = ordem
        Me.MostraDisciplinaNaPauta = mostraDisciplinaNaPauta
        Me.Modular = modular

    End Sub

End Class
End Namespace
