' Reads a school's student-ordering settings for the given application and passes them, with
' caller-supplied key selectors, to UtilService.SetStudentsSorted. The constructor picks one of
' three configuration sources by AppItem and copies two flags into fields. The instance overloads
' forward those flags, and the shared overloads build an instance and call the matching instance
' overload.
Imports System.Data.SqlClient
Imports MilaLia.Core.Shared
Imports BriteRix.DAL
Imports InovarDal.DALENSINOBASICO
Imports SubSonic



Namespace GLOBAL_
Public Class AlunosSortingService

    ''' <summary>
    ''' Both flags stay False unless the chosen configuration sets them, and they are only read
    ''' after construction.
    ''' </summary>
    Private _ordemAlfabetica As Boolean = False
    Private _ordemProcesso As Boolean = False

    Public Sub New(appitem As AppItem, idEscola As Integer)

        If appitem = MilaLia.Core.Shared.AppItem.Profissional Then

            Dim configuracoes As New BriteRix.DAL.Configuracao(BriteRix.DAL.Configuracao.Columns.Fk_Escola, idEscola)

            _ordemAlfabetica = configuracoes.OrdemPautasAlfabetica
            _ordemProcesso = configuracoes.NumeroNaPautaProcesso

        ElseIf appitem = MilaLia.Core.Shared.AppItem.Recorrente Then


            ' Recorrente loads the configuration by the fixed argument 1, so idEscola has no
            ' effect on this branch.
            Dim configuracoes As New InovarRecorrenteDAL.DAL.Configuracao(1)

            _ordemAlfabetica = configuracoes.OrdemPautasAlfabetica
            _ordemProcesso = configuracoes.NumeroNaPautaProcesso

        Else

            Dim configuracoes As New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, idEscola)

            _ordemAlfabetica = configuracoes.OrdenarPautasAlfabeticamente
            _ordemProcesso = configuracoes.NumeroNaPautaProcesso

        End If

    End Sub

    Public Sub SetStudentsSorted(Of T)(ByRef students As IEnumerable(Of T), name As Func(Of T, String), number As Func(Of T, Integer), process As Func(Of T, Integer))
        UtilService.SetStudentsSorted(Of T)(students, name, number, process, _ordemAlfabetica, _ordemProcesso)
    End Sub

    ''' <summary>
    ''' For students, number is Matricula.Ordem, or 0 when Matricula is Nothing, so such a student
    ''' sorts as number 0. Process is Number converted with CInt.
    ''' </summary>
    Public Sub SetStudentsSorted(ByRef students As IEnumerable(Of DW.Entities.Student))
        UtilService.SetStudentsSorted(Of DW.Entities.Student)(
            students,
            Function(x) x.Nome,
            Function(x) If(x.Matricula IsNot Nothing, x.Matricula.Ordem, 0),
            Function(x) CInt(x.Number),
            _ordemAlfabetica,
            _ordemProcesso)
    End Sub

    ''' <summary>
    ''' Each call constructs a new instance, so the configuration is loaded again every time. To
    ''' sort several lists for one school, keep one instance.
    ''' </summary>
    Public Shared Sub SetStudentsSorted(ByRef students As IEnumerable(Of DW.Entities.Student), appitem As AppItem, idEscola As Integer)
        Dim sorter As New AlunosSortingService(appitem, idEscola)
        sorter.SetStudentsSorted(students)
    End Sub

    Public Shared Sub SetStudentsSorted(Of T)(ByRef students As IEnumerable(Of T), name As Func(Of T, String), number As Func(Of T, Integer), process As Func(Of T, Integer), appitem As AppItem, idEscola As Integer)
        Dim sorter As New AlunosSortingService(appitem, idEscola)
        sorter.SetStudentsSorted(students, name, number, process)
    End Sub

End Class
End Namespace
