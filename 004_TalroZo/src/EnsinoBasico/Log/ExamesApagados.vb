' Rebuilds the log of deleted exams. For each type string that API.ListarTipos gives for this log
' type, GetLog reads the LogService items as RegistoExame records. It looks up the student,
' subject and teaching level by their foreign keys and keeps only the entries that pass all four
' filters. Each kept entry is a DTOLog wrapping a DTO with nested student, subject and exam parts;
' FriendlyID joins those parts into one summary line and PrettyPrint dumps the whole DTO through
' ServiceStack's TypeSerializer.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports ApiFiltro = TalroZo.EnsinoBasico.Log.API.Filtro
Imports ApiTipo = TalroZo.EnsinoBasico.Log.API.Tipo
Imports ApiData = TalroZo.EnsinoBasico.Log.API.Data

Namespace EnsinoBasico.Log

    Class ExamesApagados
        Implements ILogType

        ReadOnly Property LogType() As ApiTipo
            Get
                Return ApiTipo.ApagaExame

            End Get
        End Property

        ''' <summary>
        ''' These are the four filters GetLog honours. Each one maps to fields of query:
        ''' NumeroProcesso, NomeAluno, Disciplina, and DataDe with DataAte.
        ''' </summary>
        ReadOnly Property Filters() As ApiFiltro()
            Get
                Return New ApiFiltro() {ApiFiltro.NumeroProcesso,
                                        ApiFiltro.NomeAluno,
                                        ApiFiltro.Disciplina,
                                        ApiFiltro.IntervaloDatas}
            End Get
        End Property

        Public Function GetLog(query As ApiData) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim result As New List(Of I)

            Dim svc As LogService
            ' Both constructor arguments are empty here. SetLog in the joint-class log fills them
            ' with user and IP, but this method only reads.
            svc = New LogService("", "")

            For Each v As String In API.ListarTipos(LogType)
                ' o.Obj is assigned straight to RegistoExame, so the generic argument must match
                ' the stored record type.
                For Each o As LogService.LogItem In svc.GetLogAsSubSonicWithDetails(Of RegistoExame)(v)
                    Dim exame As RegistoExame = o.Obj
                    Dim L As New DTOLog With {
                        .CreatedBy = o.CreatedBy,
                        .CreatedOn = o.CreatedOn,
                        .IP = o.IP
                    }
                    ' A student, a subject and a level are loaded for every log item, even one the
                    ' filters later drop. Nothing is cached, so repeated ids are fetched again.
                    Dim Aluno As New IdentAluno(exame.Fk_Aluno)
                    L.Data.OAluno = New DTO.Aluno With {
                        .IdAluno = exame.Fk_Aluno,
                        .NomeAluno = Aluno.Nome,
                        .NumeroProcesso = Aluno.NumeroProcesso,
                        .AlunoExterno = exame.AlunoExterno
                    }

                    Dim dis As New Disciplina(exame.Fk_Disciplina)
                    L.Data.ADisciplina = New DTO.Disciplina With {
                        .IdDisciplina = exame.Fk_Disciplina,
                        .NomeDisciplina = dis.NomeExtenso
                    }
                    Dim nivel As InovarDal.DALMISI.NivelEnsino = New InovarDal.DALMISI.NivelEnsino(exame.Fk_NivelEnsino)
                    L.Data.OExame = New DTO.Exame With {
                        .AnoLectivo = exame.AnoLectivo,
                        .DataExame = exame.DataExame,
                        .IdNivelEnsino = exame.Fk_NivelEnsino,
                        .NotaExame1Fase = exame.NotaExame1Fase,
                        .NotaExame2Fase = exame.NotaExame2Fase,
                        .NivelEnsino = nivel.Designacao,
                        .CreatedBy = exame.CreatedBy,
                        .CreatedOn = exame.CreatedOn,
                        .ModifiedBy = exame.ModifiedBy,
                        .ModifiedOn = exame.ModifiedOn
                    }

                    ' A query number of 0 lets every entry through, and 1234 keeps only students
                    ' whose NumeroProcesso is 1234. A negative number fails both branches, so it
                    ' rejects every entry.
                    Dim NumeroProc = (query.NumeroProcesso > 0 AndAlso Aluno.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    ' An empty query name passes everything. Otherwise both names go through
                    ' NormComp2 and are matched as a substring, and a student with an empty name
                    ' fails any non-empty query.
                    Dim nomeAluno = (Not query.NomeAluno.NullOrEmpty() AndAlso Not Aluno.Nome.NullOrEmpty() AndAlso (Aluno.Nome).NormComp2().Contains(query.NomeAluno.NormComp2())) OrElse (query.NomeAluno.NullOrEmpty())
                    Dim nomeDisc = (Not query.Disciplina.NullOrEmpty() AndAlso Not dis.NomeExtenso.NullOrEmpty() AndAlso (dis.NomeExtenso).NormComp2().Contains(query.Disciplina.NormComp2())) OrElse (query.Disciplina.NullOrEmpty())
                    ' The date range applies only when both ends have a year above 1900. An unset
                    ' DateTime (year 1) on either end turns the filter off entirely, and .Date
                    ' drops the time of day from all three values.
                    Dim datas = (query.DataDe.Year > 1900 AndAlso query.DataAte.Year > 1900 AndAlso exame.DataExame.Date.IsBetween(query.DataDe.Date, query.DataAte.Date)) OrElse query.DataDe.Year <= 1900 OrElse query.DataAte.Year <= 1900

                    ' The filters are combined with AND, so an entry must pass all four.
                    If NumeroProc AndAlso nomeAluno AndAlso nomeDisc AndAlso datas Then
                        result.Add(L)
                    End If
                Next
            Next

            Return result
        End Function

        ''' <summary>
        ''' The nested parts are created with New, so FriendlyID and PrettyPrint can read them
        ''' before GetLog assigns its own instances.
        ''' </summary>
        Friend Class DTO
            Public Property OAluno As New Aluno
            Public Property ADisciplina As New Disciplina
            Public Property OExame As New Exame
            Public Class Aluno
                Public Property IdAluno As Integer
                Public Property NomeAluno As String
                Public Property NumeroProcesso As Integer
                Public Property AlunoExterno As Boolean
            End Class
            Public Class Disciplina
                Public Property IdDisciplina As Integer
                Public Property NomeDisciplina As String
            End Class
            Public Class Exame
                Inherits BaseDTO
                Public Property NotaExame1Fase As Integer
                Public Property NotaExame2Fase As Integer
                Public Property DataExame As DateTime
                Public Property AnoLectivo As Integer
                Public Property IdNivelEnsino As Integer
                Public Property NivelEnsino As String
            End Class

        End Class

        Public Class DTOLog
            Implements I

            Public Property CreatedBy As String Implements I.CreatedBy
            Public Property CreatedOn As DateTime Implements I.CreatedOn

            Public Function FriendlyID() As String Implements I.FriendlyID
                ' An Object array is used so the integer year and grades can sit beside the
                ' strings. The grades are prefixed with their phase label through &.
                Return String.Join(", ", New Object() {_Data.OAluno.NomeAluno, _Data.OExame.AnoLectivo, _Data.OExame.NivelEnsino, _Data.ADisciplina.NomeDisciplina, "1ª fase:" & _Data.OExame.NotaExame1Fase, "2ª fase:" & _Data.OExame.NotaExame2Fase})

            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                Return TypeSerializer.Dump(Of ExamesApagados.DTO)(_Data)

            End Function

            ''' <summary>
            ''' Each DTOLog owns a fresh DTO. Data is read-only, so GetLog fills it by assigning the
            ''' nested OAluno, ADisciplina and OExame rather than replacing _Data.
            ''' </summary>
            Private _Data As New ExamesApagados.DTO
            Friend ReadOnly Property Data As ExamesApagados.DTO
                Get
                    Return _Data
                End Get
            End Property

            Public Property IP As String Implements I.IP

        End Class

    End Class

End Namespace
