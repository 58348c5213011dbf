Imports InovarDal.Utils
Imports MilaLia.Core.Shared

Namespace EnsinoBasico
    ''' <summary>
    ''' The classes grouped into another for the class meetings, per school year: a grouped class
    ''' (Agrupada) meets with the class it is grouped in (TurmaAgrupadaEm). A class is the class id
    ''' and its application (App 2 regular, 1 vocational, as EscalonarReunioesService compares
    ''' them). Kept as a list per school year in NewModelPersistence, the model store the
    ''' meeting restrictions beside it use.
    ''' </summary>
    Public Class RestricoesTurmasAgrupadasService

        Public Const AppRegular As Integer = 2
        Public Const AppProfissional As Integer = 1

        Public Class Turma
            Public Property IdTurma As Integer
            Public Property App As Integer
        End Class

        Public Class Restricao
            Public Property Turma As Turma
            Public Property Agrupada As Boolean
            Public Property TurmaAgrupadaEm As Turma
        End Class

        Private Shared Function Key(anoLetivo As Integer) As String
            Return "RestricoesTurmasAgrupadas" & anoLetivo
        End Function

        ''' <summary>The school year's groupings (an empty list when none is stored).</summary>
        Public Shared Function [Get](anoLetivo As Integer) As List(Of Restricao)
            Dim lista = NewModelPersistence.DeSerializeModel(Of List(Of Restricao))(Key(anoLetivo))
            If lista Is Nothing Then Return New List(Of Restricao)
            Return lista.Where(Function(x) x.Turma IsNot Nothing AndAlso x.TurmaAgrupadaEm IsNot Nothing).ToList()
        End Function

        Public Shared Sub Gravar(anoLetivo As Integer, restricoes As List(Of Restricao))
            NewModelPersistence.SerializeModel(restricoes, Key(anoLetivo))
        End Sub

        ''' <summary>
        ''' The classes grouped into the class of that application in the school year.
        ''' </summary>
        Public Shared Function GetAgregadasAMim(idTurma As Integer, app As AppItem, anoLetivo As Integer) As List(Of Turma)
            Dim idApp = CodigoApp(app)
            Return [Get](anoLetivo).Where(Function(x) x.Agrupada AndAlso x.TurmaAgrupadaEm.IdTurma = idTurma AndAlso x.TurmaAgrupadaEm.App = idApp).
                Select(Function(x) x.Turma).ToList()
        End Function

        ''' <summary>The vocational applications count as 1, every other as regular (2).</summary>
        Public Shared Function CodigoApp(app As AppItem) As Integer
            Select Case app
                Case AppItem.Profissional, AppItem.Inovar_Profissional, AppItem.Profissionais, AppItem.ProfissionalProf, AppItem.E_PROFISSIONAL, AppItem.InovarProfissional
                    Return AppProfissional
                Case Else
                    Return AppRegular
            End Select
        End Function

    End Class
End Namespace
