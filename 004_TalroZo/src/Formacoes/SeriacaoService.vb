' Reads and writes seriation data: short-duration course units (offers), areas, enrollments and
' the numbered preferences that link an enrollment to a unit. The load methods query the database
' and map each record or row into a DALDTOs object. The save methods create or overwrite records,
' and the delete methods remove them by key. The class keeps no fields, so calls share nothing
' except the database. Across methods, an enrollment's key from SaveInscricao feeds
' SavePreferencia. LoadAlunosPorCurso joins enrollments to preferences, then runs a second query
' on AlunosTurma to total attendance per process number.
Imports System.Collections.Generic
Imports InovarDal.DALFormacoes
Imports InovarDal.DALIDENT
Imports System.Linq
Imports DALMISI = InovarDal.DALMISI

Namespace Formacoes
    Public Class SeriacaoService


        ''' <summary>
        ''' Returns only the units whose Fk_Area_Seriacao equals Pk_Area, or an empty list when the
        ''' area has none.
        ''' </summary>
        Function LoadOfertas(ByVal Pk_Area As Integer) As List(Of TalroZo.DALDTOs.DTOOferta)
            Dim lista As New List(Of TalroZo.DALDTOs.DTOOferta)
            Dim db As New UnidadeFormacaoCurtaDuracaoCollection
            db = db.Where(UnidadeFormacaoCurtaDuracao.Columns.Fk_Area_Seriacao, Pk_Area).Load

            For Each item As UnidadeFormacaoCurtaDuracao In db
                lista.Add(New DALDTOs.DTOOferta(item.Codigo, item.UnidadeFormacaoCurtaDuracaoX, item.Horas, item.Pk_UnidadeFormacaoCurtaDuracao))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Uses the same area filter as LoadOfertas and adds the given enrollment's preference for
        ''' each unit. A unit the enrollment did not choose gets Numero 0 and pkPreferencia 0, so
        ''' callers can treat 0 as "not chosen".
        ''' </summary>
        Function LoadOfertasParaInscricao(ByVal Pk_Area As Integer, ByVal Pk_Inscrico As Integer) As List(Of TalroZo.DALDTOs.DTOOfertaParaInscricao)
            Dim lista As New List(Of TalroZo.DALDTOs.DTOOfertaParaInscricao)
            Dim db As New UnidadeFormacaoCurtaDuracaoCollection
            db = db.Where(UnidadeFormacaoCurtaDuracao.Columns.Fk_Area_Seriacao, Pk_Area).Load


            ' The enrollment's preferences are loaded once and then searched in memory for each
            ' unit, so the method runs two queries in total rather than one per unit.
            Dim listaPreferencia = (New PreferenciumCollection).Where(Preferencium.Columns.Fk_Inscricoes_Seriacao, Pk_Inscrico).Load.GetList

            For Each item As UnidadeFormacaoCurtaDuracao In db
                ' Find returns the first match, so if an enrollment has two preferences for the
                ' same unit, only the first is shown.
                Dim Preferencia = listaPreferencia.Find(Function(x) x.Fk_UnidadeFormacaoCurtaDuracao_Seriacao = item.Pk_UnidadeFormacaoCurtaDuracao)

                Dim Numero As Integer = 0
                Dim pkPreferencia As Integer = 0

                If Preferencia IsNot Nothing Then
                    Numero = Preferencia.NumeroPreferencia
                    pkPreferencia = Preferencia.Pk_Preferencia
                End If

                lista.Add(New DALDTOs.DTOOfertaParaInscricao(item.Codigo, item.UnidadeFormacaoCurtaDuracaoX, item.Horas, item.Pk_UnidadeFormacaoCurtaDuracao, Numero, pkPreferencia))
            Next

            Return lista
        End Function


        ''' <summary>
        ''' Same mapping as LoadOfertas, but over every unit regardless of area.
        ''' </summary>
        Function LoadOfertasParaAnalise() As List(Of TalroZo.DALDTOs.DTOOferta)
            Dim lista As New List(Of TalroZo.DALDTOs.DTOOferta)
            Dim db As New UnidadeFormacaoCurtaDuracaoCollection
            db = db.Load

            For Each item As UnidadeFormacaoCurtaDuracao In db
                lista.Add(New DALDTOs.DTOOferta(item.Codigo, item.UnidadeFormacaoCurtaDuracaoX, item.Horas, item.Pk_UnidadeFormacaoCurtaDuracao))
            Next

            Return lista
        End Function



        ''' <summary>
        ''' Maps every enrollment in the table, with no filter or ordering applied here.
        ''' </summary>
        Function LoadAlunosIncritos() As List(Of DALDTOs.DTOAlunosInscrito)
            Dim lista As New List(Of DALDTOs.DTOAlunosInscrito)
            Dim db As New InscricoCollection
            db = db.Load

            For Each item As Inscrico In db
                lista.Add(New DALDTOs.DTOAlunosInscrito(item.Nome, item.Pk_Inscricoes, item.NDocIndentificacao, item.Telefone, item.EstaEmProcessoRVCC, item.HorasFormacao, item.DataInscricao))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Each joined row is one enrollment's preference for the unit Pk_Curso, carrying the
        ''' preference key and number. Presencas is the sum of that enrollment's attendance across
        ''' all AlunosTurma rows that share its Processo.
        ''' </summary>
        Function LoadAlunosPorCurso(ByVal Pk_Curso As Int32) As List(Of DALDTOs.DTOAlunosIncritosPorCurso)
            Dim lista As New List(Of DALDTOs.DTOAlunosIncritosPorCurso)

            Dim result = GalmelioDal.DALFormacoes.DB.Select(Inscrico.Columns.Pk_Inscricoes, Inscrico.Columns.Nome, Inscrico.Columns.EstaEmProcessoRVCC, Inscrico.Columns.HorasFormacao, Inscrico.Columns.Processo, Preferencium.Columns.Pk_Preferencia, Preferencium.Columns.NumeroPreferencia).From(Inscrico.Schema).InnerJoin(Preferencium.Fk_Inscricoes_SeriacaoColumn, Inscrico.Pk_InscricoesColumn).InnerJoin(UnidadeFormacaoCurtaDuracao.Pk_UnidadeFormacaoCurtaDuracaoColumn, Preferencium.Fk_UnidadeFormacaoCurtaDuracao_SeriacaoColumn).Where(Preferencium.Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao).IsEqualTo(Pk_Curso).ExecuteDataSet

            Dim ProcessoList As New List(Of Integer)

            ' Collects the process numbers for the second query. CInt requires Processo to hold a
            ' value in every joined row.
            For Each dr As DataRow In result.Tables(0).Rows
                ProcessoList.Add(CInt(dr.Item(Inscrico.Columns.Processo)))
            Next

            ' With no rows there are no process numbers, so the method returns before building an
            ' IN query with an empty list.
            If ProcessoList.Count = 0 Then
                Return lista
            End If

            ' One query fetches attendance records for all listed processes at once, and matching
            ' happens in memory below.
            Dim AlunosTurmaCollection = GalmelioDal.DALFormacoes.DB.Select.From(AlunosTurma.Schema).Where(AlunosTurma.Columns.Processo).In(ProcessoList).ExecuteAsCollection(Of AlunosTurmaCollection)()

            ' For each enrollment row, the attendance of every matching AlunosTurma record is
            ' added up. For example, records with Presencas 10 and 5 for the same Processo give
            ' 15. The nested loop costs rows times attendance records.
            For Each dr As DataRow In result.Tables(0).Rows
                Dim Presencas As Integer = 0
                For Each item As AlunosTurma In AlunosTurmaCollection
                    If item.Processo = CInt(dr.Item(Inscrico.Columns.Processo)) Then
                        Presencas += item.Presencas
                    End If
                Next
                lista.Add(New DALDTOs.DTOAlunosIncritosPorCurso(CInt(dr.Item(Inscrico.Columns.Pk_Inscricoes)), CInt(dr.Item(Preferencium.Columns.Pk_Preferencia)), CStr(dr.Item(Inscrico.Columns.Nome)), CInt(dr.Item(Preferencium.Columns.NumeroPreferencia)), CBool(dr.Item(Inscrico.Columns.EstaEmProcessoRVCC)), CInt((dr.Item(Inscrico.Columns.HorasFormacao))), CInt((dr.Item(Inscrico.Columns.Processo))), Presencas))
            Next

            Return lista
        End Function
        ''' <summary>
        ''' Maps every area to a DTO with its name, key and code.
        ''' </summary>
        Function LoadAreasOferta() As List(Of DALDTOs.DTOAreaOferta)
            Dim lista As New List(Of DALDTOs.DTOAreaOferta)
            Dim db As New AreaCollection
            db = db.Load

            For Each item As Area In db
                lista.Add(New DALDTOs.DTOAreaOferta(item.Nome, item.Pk_Area, item.CodigoArea))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Queries the Cursos_Ufcd table in the DALMISI database. Each column is aliased to its own
        ''' name so that ExecuteTypedList can fill the matching ModuloCurso properties.
        ''' </summary>
        Function LoadCursosUFCD(ByVal Codigo As String, Optional isCursoComUC As Boolean = False) As List(Of DALDTOs.DTOUFCD)

            Dim lista As New List(Of DALDTOs.DTOUFCD)
            Dim _utilGLOBAL_ As New TalroZo.GLOBAL_.UtilService

            Dim qr As SubSonic.SqlQuery
            qr = DALMISI.DB.Select(DALMISI.Cursos_Ufcd.Columns.Pk_Curso_Ufcd + " Pk_Curso_Ufcd", DALMISI.Cursos_Ufcd.Columns.CodigoUFCD + " CodigoUFCD", DALMISI.Cursos_Ufcd.Columns.Ufcd + " Ufcd", DALMISI.Cursos_Ufcd.Columns.CargaHorariaUnidade + " CargaHorariaUnidade", DALMISI.Cursos_Ufcd.Columns.CodigoReferencia + " CodigoReferencia", DALMISI.Cursos_Ufcd.Columns.CodigoArea + " CodigoArea", DALMISI.Cursos_Ufcd.Columns.Referencial + " Referencial", DALMISI.Cursos_Ufcd.Columns.Nivel + " Nivel", DALMISI.Cursos_Ufcd.Columns.CargaHorariaArea + " CargaHorariaArea", DALMISI.Cursos_Ufcd.Columns.Componente + " Componente", DALMISI.Cursos_Ufcd.Columns.Area + " Area", DALMISI.Cursos_Ufcd.Columns.Uc + " Uc", DALMISI.Cursos_Ufcd.Columns.PontosDeCredito + " PontosDeCredito").From(DALMISI.Cursos_Ufcd.Schema)
            ' With isCursoComUC, the query matches rows where Uc is true and CodigoUFCD contains
            ' the trimmed code, so "123" matches "A1234". Otherwise it needs an exact code match
            ' and Uc null or false. The bracketed expression keeps the OR from escaping the code
            ' condition.
            If isCursoComUC Then
                qr.Where(DALMISI.Cursos_Ufcd.Columns.Uc).IsEqualTo(True).And(DALMISI.Cursos_Ufcd.Columns.CodigoUFCD).Like("%" & Codigo.Trim() & "%")
            Else
                qr.Where(DALMISI.Cursos_Ufcd.Columns.CodigoUFCD).IsEqualTo(Codigo).AndExpression(DALMISI.Cursos_Ufcd.Columns.Uc).IsNull.Or(DALMISI.Cursos_Ufcd.Columns.Uc).IsEqualTo(False).CloseExpression()
            End If
            Dim result2 As List(Of ModuloCurso) = qr.ExecuteTypedList(Of ModuloCurso)

            For Each item As ModuloCurso In result2

                ' CInt rounds the double hours to the nearest integer, with halves going to the
                ' even neighbour, so 2.5 gives 2 and 3.5 gives 4. A null Uc becomes False and a
                ' null PontosDeCredito becomes 0.
                lista.Add(New DALDTOs.DTOUFCD(item.CodigoUFCD, item.Ufcd, CInt(item.CargaHorariaUnidade), _utilGLOBAL_.CInteger(item.CodigoReferencia), _utilGLOBAL_.CInteger(item.CodigoArea), item.Referencial, item.Nivel, CInt(item.CargaHorariaArea), item.Componente, item.Area, item.Pk_Curso_Ufcd, item.Uc.GetValueOrDefault, item.PontosDeCredito.GetValueOrDefault))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Returns the enrollment's preferences that carry the given number. A non-empty list means
        ''' that preference number is already taken for this enrollment.
        ''' </summary>
        Function VerificarPreferenciaJaExistente(ByVal Pk_Aluno As Integer, ByVal Preferencia As Integer) As List(Of DALDTOs.DTOPreferencia)
            Dim lista As New List(Of DALDTOs.DTOPreferencia)
            Dim db As PreferenciumCollection
            db = GalmelioDal.DALFormacoes.DB.Select.From(Preferencium.Schema).Where(Preferencium.Columns.Fk_Inscricoes_Seriacao).IsEqualTo(Pk_Aluno).And(Preferencium.Columns.NumeroPreferencia).IsEqualTo(Preferencia).ExecuteAsCollection(Of PreferenciumCollection)()

            For Each item As Preferencium In db
                lista.Add(New DALDTOs.DTOPreferencia(item.Pk_Preferencia, item.Fk_UnidadeFormacaoCurtaDuracao_Seriacao, item.Fk_Inscricoes_Seriacao, item.NumeroPreferencia))
            Next

            Return lista
        End Function
        ''' <summary>
        ''' The constructor looks up IdentAluno by NumeroProcesso, and IsLoaded reports whether a
        ''' row was found.
        ''' </summary>
        Function VerificaProcessoJaExistente(ByVal Processo As Integer) As Boolean
            Dim db As New IdentAluno(IdentAluno.Columns.NumeroProcesso, Processo)
            If db.IsLoaded() Then
                Return True
            End If

            Return False

        End Function
        ''' <summary>
        ''' Always returns an object, even when no row matches Bi, so callers must check IsLoaded
        ''' before trusting its fields.
        ''' </summary>
        Function DaDadosIdentPorBI(ByVal Bi As Integer) As IdentAluno
            Return New IdentAluno(IdentAluno.Columns.Bi, Bi)

        End Function

        ''' <summary>
        ''' Any failure during the delete is replaced by an ArgumentException with a user-facing
        ''' message saying the data is used elsewhere. The original exception is dropped.
        ''' </summary>
        Sub DeleteOferta(ByVal Pk_UFCD As Integer)
            Try
                UnidadeFormacaoCurtaDuracao.Delete(Pk_UFCD)
            Catch ex As Exception
                Throw New ArgumentException("Não pode apagar porque estes dados são usados em outra parte do programa.")
            End Try
        End Sub
        ''' <summary>
        ''' Unlike DeleteOferta, a failure here reaches the caller as the original exception.
        ''' </summary>
        Sub DeleteArea(ByVal linha As DALDTOs.DTOAreaOferta)
            Area.Delete(linha.Pk_Area)
        End Sub

        ''' <summary>
        ''' The enrollment's preferences are deleted first so they cannot block deleting the
        ''' enrollment. If the enrollment delete then fails, the preferences stay deleted.
        ''' </summary>
        Sub DeleteInscricao(ByVal linha As DALDTOs.DTOAlunosInscrito)
            Preferencium.Delete(Preferencium.Columns.Fk_Inscricoes_Seriacao, linha.Pk_Inscrico)

            Try
                Inscrico.Delete(linha.Pk_Inscrico)
            Catch ex As Exception
                Throw New ArgumentException("Não pode apagar porque estes dados são usados em outra parte do programa.")
            End Try
        End Sub

        ''' <summary>
        ''' Attaches the new unit to the area with the matching CodigoArea, or creates that area
        ''' from CodigoArea and NomeArea when none matches. Either way exactly one unit record is
        ''' inserted.
        ''' </summary>
        Sub SaveUFCD(ByVal Codigo As String, ByVal UFCD As String, ByVal Horas As Integer, ByVal CodigoArea As String, ByVal NomeArea As String)
            Dim ItemToSave As New UnidadeFormacaoCurtaDuracao

            Dim areatoSave As New Area

            Dim areas As New AreaCollection
            areas = areas.Load

            If areas.Count = 0 Then

                areatoSave.CodigoArea = CodigoArea
                areatoSave.Nome = NomeArea
                ' Pk_Area is read only after Save so that the unit points at the newly stored
                ' area.
                areatoSave.Save()

                ItemToSave.Fk_Area_Seriacao = areatoSave.Pk_Area

            Else
                For Each item As Area In areas
                    ' The first area with an equal code wins, and later duplicates are ignored.
                    If item.CodigoArea = CodigoArea Then
                        ItemToSave.Fk_Area_Seriacao = item.Pk_Area
                        ItemToSave.Codigo = Codigo
                        ItemToSave.UnidadeFormacaoCurtaDuracaoX = UFCD
                        ' Hours are stored as text.
                        ItemToSave.Horas = Convert.ToString(Horas)
                        ItemToSave.Save()

                        ' The unit is already saved on this path, so leaving here keeps the code
                        ' below from saving it a second time.
                        Exit Sub
                    End If

                Next

                areatoSave.CodigoArea = CodigoArea
                areatoSave.Nome = NomeArea
                areatoSave.Save()

                ItemToSave.Fk_Area_Seriacao = areatoSave.Pk_Area

            End If

            ItemToSave.Codigo = Codigo
            ItemToSave.UnidadeFormacaoCurtaDuracaoX = UFCD
            ItemToSave.Horas = Convert.ToString(Horas)
            ItemToSave.Save()
        End Sub

        ''' <summary>
        ''' Loads the enrollment by Pk_Inscricao and overwrites every field before saving. The key
        ''' is read after Save so that a new enrollment's key comes back for use with
        ''' SavePreferencia.
        ''' </summary>
        Function SaveInscricao(ByVal Pk_Inscricao As Integer, ByVal BI As Integer, ByVal Nome As String, ByVal Telefone As String, ByVal EstaEmProcessoRVCC As Boolean, ByVal HorasFormacao As Integer, ByVal DataInscricao As String, ByVal Processo As Integer) As Integer
            Dim ItemToSave As New Inscrico(Pk_Inscricao)

            ItemToSave.NDocIndentificacao = BI.ToString
            ItemToSave.Nome = Nome
            ItemToSave.Telefone = Telefone
            ItemToSave.EstaEmProcessoRVCC = EstaEmProcessoRVCC
            ItemToSave.HorasFormacao = HorasFormacao
            ItemToSave.DataInscricao = DataInscricao
            ItemToSave.Processo = Processo
            ItemToSave.Save()

            Return ItemToSave.Pk_Inscricoes
        End Function

        ''' <summary>
        ''' Always inserts a new preference without checking whether the number is already used;
        ''' VerificarPreferenciaJaExistente answers that question.
        ''' </summary>
        Sub SavePreferencia(ByVal Pk_Inscrico As Integer, ByVal Pk_Curso As Integer, ByVal NumeroPreferencia As Integer)
            Dim ItemToSave As New Preferencium
            ItemToSave.Fk_Inscricoes_Seriacao = Pk_Inscrico
            ItemToSave.Fk_UnidadeFormacaoCurtaDuracao_Seriacao = Pk_Curso
            ItemToSave.NumeroPreferencia = NumeroPreferencia
            ItemToSave.Save()
        End Sub
        ''' <summary>
        ''' Loads the preference by key, overwrites its link and number, and saves it back.
        ''' </summary>
        Sub SavePreferenciaToEdit(ByVal Pk_Inscrico As Integer, ByVal Pk_Curso As Integer, ByVal Pk_Preferencia As Integer, ByVal NumeroPreferencia As Integer)
            Dim ItemToSave As New Preferencium(Pk_Preferencia)
            ItemToSave.Fk_Inscricoes_Seriacao = Pk_Inscrico
            ItemToSave.Fk_UnidadeFormacaoCurtaDuracao_Seriacao = Pk_Curso
            ItemToSave.Pk_Preferencia = Pk_Preferencia
            ItemToSave.NumeroPreferencia = NumeroPreferencia
            ItemToSave.Save()
        End Sub
        Sub ApagaPreferencia(ByVal Pk_Preferencia As Integer)
            Preferencium.Delete(Pk_Preferencia)
        End Sub
        ''' <summary>
        ''' Row shape for the typed query in LoadCursosUFCD, whose property names must match the
        ''' column aliases. Uc and PontosDeCredito are nullable so null columns can be read, and the
        ''' text properties start as empty strings.
        ''' </summary>
        Private Class ModuloCurso
            Public Property Pk_Curso_Ufcd As Integer
            Public Property CodigoUFCD As String = ""
            Public Property Ufcd As String = ""
            Public Property CargaHorariaUnidade As Double
            Public Property CodigoReferencia As String = ""
            Public Property CodigoArea As String = ""
            Public Property Referencial As String = ""
            Public Property Nivel As Integer
            Public Property CargaHorariaArea As Double
            Public Property Componente As String = ""
            Public Property Area As String = ""
            Public Property Uc As Boolean?
            Public Property PontosDeCredito As Double?
        End Class


    End Class

End Namespace
