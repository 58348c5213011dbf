' Builds the data for a per-course report of a student's subjects and module grades. FillData
' takes each course from MatriculaService and fills a Detail with header values, a DataSet of
' identically structured tables, and per-table formula dictionaries holding subject names and
' grades. Subjects are spread six per table, and each subject's modules fill that subject's own
' columns down the rows. Non-numeric module grades found in the CEI list are gathered into a
' legend. TablesName and GetStructure must stay consistent with NOME_SUBREPORT and the two count
' constants, because FillData looks tables and columns up by the same generated names.
Imports InovarDal
Imports System.Data
Imports TalroZo.EnsinoBasico.Vocacional
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Impressao


    ''' <summary>
    ''' Class referente ao grupo de impressões isto é, uma impressão que tenha subreports será necessário criar mais uma class em 
    ''' API/Classes/GRUPO/EsteFicheiro.vb
    ''' 
    ''' Para a chamada do report no controller é instanciada uma class com o nome 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class EB165

#Region "Classes de Apoio"

        ''' <summary>
        ''' One instance per course. Formulas is keyed by table name, and each inner dictionary maps
        ''' Disciplina_n and NIF_Discn to the name and grade of the subject in slot n.
        ''' </summary>
        Public Class Detail
            Public Property Formulas As Dictionary(Of String, Dictionary(Of String, String)) ' Nome_Subreport / KeyValue (nome formula e valor formula)
            Public Property DataSource As DataSet
            Public Property PK_Curso As Integer
            Public Property Curso As String
            Public Property AnoLectivoInicio As Integer
            Public Property AnoLectivoFim As Integer
            Public Property PKsMatriculas As List(Of Integer)
            Public Property NotaPAF As Double
            Public Property NomePAF As String
            Public Property DataConclusao As Date
            Public Property NivelDoCurso As String
            Public Property Legenda As String
            Public Property MediaCurso As Double
            Public Property MostraMedia As Boolean
        End Class

        ''' <summary>
        ''' The {0} placeholder takes 1 to NUM_SUBREPORT, and each result is both a DataSet table
        ''' name and a Formulas key.
        ''' </summary>
        Private Const NOME_SUBREPORT As String = "Detalhes_Notas_{0}"
        Private Const NUM_SUBREPORT As Integer = 4
        ''' <summary>
        ''' Together with NUM_SUBREPORT this gives 4 × 6 = 24 subject slots per course.
        ''' </summary>
        Private Const NUM_DISCIPLINAS_SUBREPORT As Integer = 6

#End Region

#Region "Main Report"

        Public Function FillData(pkAluno As Integer) As List(Of Detail)
            Dim lista As New List(Of Detail)


            Dim matriculas As New EnsinoBasico.Vocacional.MatriculaService
            Dim lstCursos As List(Of MatriculaService.CursoComDetalhesDasAvaliacoesPorModulo) = matriculas.ListarDisciplinasModulosEAvaliacaoDoAluno(pkAluno, False)


            Dim _UtilService As New UtilService
            ' Cleared at the start of each course, so a course's Legenda lists only its own codes.
            Dim dictLegendaNotas As New Dictionary(Of String, String)
            ' Fetched once and reused for every course.
            Dim lstAvalNotasCEI = AvaliacaoSecundario.GetNotasCEIPositivas()

            For Each curso In lstCursos
                dictLegendaNotas.Clear()

                Dim dataDetail As New Detail()
                dataDetail.Formulas = New Dictionary(Of String, Dictionary(Of String, String))
                dataDetail.DataSource = New DataSet
                dataDetail.PK_Curso = curso.PK_Curso
                dataDetail.Curso = curso.Curso
                dataDetail.AnoLectivoInicio = curso.AnoLectivoInicio
                dataDetail.AnoLectivoFim = curso.AnoLectivoFim
                ' Holds one entry per Turma of the course.
                dataDetail.PKsMatriculas = curso.Turmas.Select(Function(x) x.PK_Matricula).ToList()
                dataDetail.NotaPAF = curso.NotaPAF
                dataDetail.NomePAF = curso.NomePAF
                dataDetail.DataConclusao = curso.DataConclusao
                ' A level outside all three lists leaves NivelDoCurso as Nothing, MostraMedia as
                ' False and MediaCurso as 0. Only the third branch copies MediaCurso.
                If curso.PK_NivelEnsino.IsIn(28, 30) Then ' 2o Ciclo
                    dataDetail.NivelDoCurso = "2º Ciclo"
                    dataDetail.MostraMedia = False
                ElseIf curso.PK_NivelEnsino.IsIn(29, 31, 32) Then ' 3o Ciclo
                    dataDetail.NivelDoCurso = "3º Ciclo"
                    dataDetail.MostraMedia = False
                ElseIf curso.PK_NivelEnsino.IsIn(33, 34, 35) Then ' Ensino secundário
                    dataDetail.NivelDoCurso = "Secundário"
                    dataDetail.MostraMedia = True
                    dataDetail.MediaCurso = curso.MediaCurso
                End If

                ' All tables are created up front so that the lookups by name below can find them.
                For Each table In TablesName
                    Dim dt = GetStructure()
                    dt.TableName = table
                    dataDetail.DataSource.Tables.Add(dt)
                Next
                dataDetail.DataSource.AcceptChanges()

                ' i is the subject slot (1–6) inside the current table and j is the table number.
                ' i starts at 0 so that the first increment gives slot 1.
                Dim i As Integer = 0 ' Contador de disciplinas
                Dim j As Integer = 1 ' contador do subreport
                Dim dt1 As DataTable = dataDetail.DataSource.Tables(NOME_SUBREPORT.FormatWith(j))

                For Each disciplina In curso.Disciplinas.Where(Function(x) _UtilService.GetSituacoesMatriculado.Contains(x.PK_SituacaoDisciplina))  ' Estas já estão filtradas correctamente em ListarDisciplinasModulosEAvaliacaoDoAluno().
                    ' Contador de disciplinas e subreport
                    i = i + 1
                    ' For example, the 7th subject makes i = 7, so i resets to 1 and j becomes 2,
                    ' and writes move to Detalhes_Notas_2.
                    If i > NUM_DISCIPLINAS_SUBREPORT Then
                        i = 1
                        j = j + 1
                        dt1 = dataDetail.DataSource.Tables(NOME_SUBREPORT.FormatWith(j))
                    End If
                    ' Nome e classificação da disciplina
                    Dim dictCurr = dataDetail.Formulas.Try(NOME_SUBREPORT.FormatWith(j), New Dictionary(Of String, String))
                    dictCurr("Disciplina_{0}".FormatWith(i)) = disciplina.Nome
                    dictCurr("NIF_Disc{0}".FormatWith(i)) = CStr(disciplina.Classificacao)
                    ' Storing the dictionary back registers it when it was newly created for this
                    ' table.
                    dataDetail.Formulas(NOME_SUBREPORT.FormatWith(j)) = dictCurr
                    ' tabela de módulos
                    Dim count As Integer = 0
                    For Each modulo In disciplina.Modulos
                        count = count + 1
                        ' All six slots of a table share its rows, and row k holds the k-th module
                        ' of each subject. A row is added only when this subject has more modules
                        ' than any earlier subject in the same table. If slot 1 has 3 modules and
                        ' slot 2 has 5, rows 4 and 5 are added for slot 2, and slot 1's cells in
                        ' those rows stay empty.
                        If dt1.Rows.Count < count Then
                            ' Temos de adicionar novas rows, com o número de módulos
                            dt1.Rows.Add()
                        End If
                        Dim row As DataRow = dt1.Rows(count - 1)
                        row("NumModulo_Disc{0}".FormatWith(i)) = modulo.NumeroModulo
                        row("ClassificacaoModulo_Disc{0}".FormatWith(i)) = modulo.Nota
                        row("DataModulo_Disc{0}".FormatWith(i)) = modulo.DataAvaliacao
                        row.AcceptChanges()

                        ' Only non-numeric grades are matched, after trimming, against the CEI
                        ' values. ContainsKey keeps each code once per course.
                        If Not String.IsNullOrEmpty(modulo.Nota) AndAlso Not IsNumeric(modulo.Nota) Then
                            Dim nota As String = modulo.Nota.Trim
                            Dim avalNotaCEI = lstAvalNotasCEI.FirstOrDefault(Function(x) x.Valor = nota)
                            If avalNotaCEI IsNot Nothing AndAlso Not dictLegendaNotas.ContainsKey(avalNotaCEI.Valor) Then
                                dictLegendaNotas.Add(avalNotaCEI.Valor, avalNotaCEI.Descricao)
                            End If
                        End If
                    Next
                    ' Se não existir modulos adicionar uma row em branco
                    If count = 0 AndAlso dt1.Rows.Count = 0 Then
                        ' A subject with no modules adds one blank row only when its table is
                        ' still empty. Otherwise the existing rows already exist and its cells
                        ' stay unset.
                        dt1.Rows.Add()
                        dt1.Rows(0)("NumModulo_Disc{0}".FormatWith(i)) = ""
                        dt1.Rows(0)("ClassificacaoModulo_Disc{0}".FormatWith(i)) = ""
                    End If
                    dt1.AcceptChanges()
                Next
                dataDetail.DataSource.AcceptChanges()
                ' Legenda stays Nothing when no codes were found. Otherwise it reads like
                ' "code-description, code-description".
                If dictLegendaNotas.Any() Then
                    dataDetail.Legenda = String.Join(", ", dictLegendaNotas.Select(Function(x) x.Key + "-" + x.Value))
                End If
                lista.Add(dataDetail)
            Next
            Return lista

        End Function

#End Region

#Region "Foto"

#Region "Subreport Foto"

        ''' <summary>
        ''' Returns a one-column, one-row table whose byte-array cell holds the image loaded by
        ''' matching Fk_Aluno to pkAluno.
        ''' </summary>
        Public Function GetFoto(pkAluno As Integer) As DataTable
            Dim dt As New DataTable

            dt.Columns.Add("foto", GetType(Byte()))
            dt.AcceptChanges()

            Dim i As New InovarDal.DALIMAGENS.Imagem(InovarDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, pkAluno)

            dt.Rows.Add(i.ImagemX)
            dt.AcceptChanges()

            Return dt
        End Function

#End Region

#End Region

#Region "Subreport notas semestre"

        ''' <summary>
        ''' Produces Detalhes_Notas_1 to Detalhes_Notas_4, in order.
        ''' </summary>
        Private Function TablesName() As List(Of String)
            Dim lista As New List(Of String)

            For i As Integer = 1 To NUM_SUBREPORT
                lista.Add(NOME_SUBREPORT.FormatWith(i))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Builds 18 columns, three per slot: the module number and grade as String, and the date
        ''' typed as Date.
        ''' </summary>
        Private Function GetStructure() As DataTable
            Dim dt As New DataTable
            For i As Integer = 1 To NUM_DISCIPLINAS_SUBREPORT
                dt.Columns.Add("NumModulo_Disc{0}".FormatWith(i), GetType(String))
                dt.Columns.Add("ClassificacaoModulo_Disc{0}".FormatWith(i), GetType(String))
                dt.Columns.Add("DataModulo_Disc{0}".FormatWith(i), GetType(Date))
            Next
            dt.AcceptChanges()
            Return dt
        End Function


#End Region


    End Class


End Namespace
