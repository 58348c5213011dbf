' Loads the teachers of one school year into F_Docencia rows stamped with a grouping id,
' collecting along the way one municipality entry per code seen. Run is the entry point: unless
' SubSistema.TemPessoal is false, it reads rows through GetDataTableDocentes, maps each one, and
' sends the municipality code and name through GetIdConcelho, which fills Concelhos as a side
' effect. The constructor must run first so both collections exist. Docentes is never cleared, so
' a second Run appends to what the first loaded. The shared GetFormacoesAcademicas builds a fixed
' qualification list without touching instance state.
Imports System.Collections.Generic
Imports System.Data
Imports System.Runtime.CompilerServices
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.BELVONO.V2.Entidades

Namespace BELVONO.V2
Public Class DocentesLoader

  Private _anoLetivo As Integer
  ''' <summary>
  ''' Copied unchanged onto every loaded docente. It plays no part in the query, so the rows are not
  ''' filtered by grouping.
  ''' </summary>
  Private _idAgrupamento As Integer

  ''' <summary>
  ''' Gets one entry per row the query returns, in row order.
  ''' </summary>
  Public Property Docentes As List(Of F_Docencia)
  ''' <summary>
  ''' Keyed by the municipality code. The code also serves as IdConcelho, so the key and the stored
  ''' id always match.
  ''' </summary>
  Public Property Concelhos As Dictionary(Of Int32, D_ConcelhoDocencia)

  Private _formacoesAcademicas As Dictionary(Of Int32, D_FormacaoAcademicaDocencia)

  ''' <summary>
  ''' Creates the collections here so callers can read empty, non-null results even when Run exits
  ''' early.
  ''' </summary>
  Sub New(anoLetivo As Int32, idAgrupamento As Integer)
    _anoLetivo = anoLetivo
    _idAgrupamento = idAgrupamento
    Me.Docentes = New List(Of F_Docencia)
    Me.Concelhos = New Dictionary(Of Int32, D_ConcelhoDocencia)

  End Sub

  Sub Run()
    ' With no staff subsystem nothing is queried, and Docentes and Concelhos stay empty.
    If Not SubSistema.TemPessoal Then Exit Sub

    Dim dt As DataTable = Me.GetDataTableDocentes(_anoLetivo)
    For Each dr As DataRow In dt.Rows
      Dim docente = New F_Docencia()
      docente.IdAgrupamento = _idAgrupamento
      docente.AnoLetivo = _anoLetivo

      docente.Vinculo = DataRows.Try(dr, "Vinculo")
      ' The generic overload with 0R is used so the fractional years from the query keep their
      ' Double type.
      docente.AntiguidadeAnos = DataRows.Try(Of Double)(dr, "AntiguidadeAnos", 0R)
      docente.AntiguidadeDias = DataRows.Try(dr, "AntiguidadeDias", 0)

      docente.Idade = DataRows.Try(dr, "Idade", 0)

      ' Registers the municipality the first time its code appears and returns the code to use as
      ' the foreign key.
      docente.IdConcelho = Me.GetIdConcelho(DataRows.Try(dr, "CodConc", 0), DataRows.Try(dr, "Concelho"))
      ' The code from the most recent qualification is stored as is. It is not checked against the
      ' entries from GetFormacoesAcademicas.
      docente.IdFormacaoAcademica = DataRows.Try(dr, "CodFormacaoAcademica", 0)

      Me.Docentes.Add(docente)
    Next

  End Sub

  ''' <summary>
  ''' The municipality code itself becomes the id, and Ordem copies it. The first name seen for a
  ''' code is kept. For example, code 1106 arriving twice with different names returns 1106 both
  ''' times and keeps the first name.
  ''' </summary>
  Private Function GetIdConcelho(codConc As Int32, concelho As String) As Int32
    If Me.Concelhos.ContainsKey(codConc) Then
      Return Me.Concelhos(codConc).IdConcelho
    Else
      ' Item assignment inserts the new key. It is reached only when the key is absent, so it
      ' never overwrites an entry.
      Me.Concelhos(codConc) = New D_ConcelhoDocencia() With {.IdConcelho = codConc, .Concelho = concelho, .Ordem = codConc}
      Return codConc
    End If

  End Function

  Private Function GetDataTableDocentes(anoLetivo As Int32) As DataTable
    ' Age is measured at 15 September of the school year, e.g. 2023 becomes '20230915'.
    ' DATEDIFF(YY) counts calendar-year boundaries, so one year is taken off when the birthday falls
    ' after that date; someone born 1980-12-01 gets 42.
    Dim dataFinal = anoLetivo & "0915"

    ' Each row is one PessoalTempoServico record whose Ano equals @ano, so a teacher with two
    ' records in that year yields two rows. The ISNULL on TS.Ano turns the left join into a filter
    ' that drops teachers with no record unless @ano is 0. Seniority sums the days of every record
    ' up to that year, and the years figure divides the sum by 365, so 730 days gives 2.0. The
    ' qualification subqueries pick the habilitação with the latest DataConclusao.
    Dim query = "SELECT datediff(YY,P.DATA_NAS,'{0}') - CASE WHEN DATEADD(YY, datediff(YY,P.DATA_NAS,'{0}'), P.DATA_NAS) > '{0}' THEN 1 ELSE 0 END AS Idade, " _
      & "(SELECT TOP 1 ME_FormacaoAcademica.FormacaoAcademica " _
      & "FROM PessoalHabilitacoes inner join ME_FormacaoAcademica on PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.PK_FormacaoAcademica WHERE (PessoalHabilitacoes.FK_Pessoal = P.PK_Pessoal) " _
      & "ORDER BY PessoalHabilitacoes.DataConclusao DESC) AS [FormacaoAcademica], " _
      & "(SELECT TOP 1 ME_FormacaoAcademica.CodFormacao " _
      & "FROM PessoalHabilitacoes inner join ME_FormacaoAcademica on PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.PK_FormacaoAcademica WHERE (PessoalHabilitacoes.FK_Pessoal = P.PK_Pessoal) " _
      & "ORDER BY PessoalHabilitacoes.DataConclusao DESC) AS [CodFormacaoAcademica], " _
      & "isnull(v.VinculoContinente,'') as Vinculo, " _
      & "(SELECT sum(cast(antiguidade as float))/365 FROM PessoalTempoServico WHERE (PessoalTempoServico.FK_Pessoal = p.PK_Pessoal) AND (PessoalTempoServico.Ano <= TS.Ano)) AS [AntiguidadeAnos], " _
      & "(SELECT sum(antiguidade) FROM PessoalTempoServico WHERE (PessoalTempoServico.FK_Pessoal = p.PK_Pessoal) AND (PessoalTempoServico.Ano <= TS.Ano)) AS [antiguidadeDias], " _
      & "MC.Concelho, " _
      & "MC.CodConc " _
      & "FROM Pessoal AS P LEFT OUTER JOIN " _
      & "ME_Concelhos AS MC ON P.Concelho = MC.PK_MEConcelho LEFT OUTER JOIN " _
      & "PessoalTempoServico AS TS on P.PK_Pessoal = TS. FK_Pessoal LEFT OUTER JOIN " _
      & "ME_Acessos AS V on ts.FK_Vinculo=v.PK_MEAcessos " _
      & "WHERE (P.Deleted = 0) and (P.DOCENTE = 'S') and (ISNULL(TS.Ano,0) = @ano) and (ISNULL(P.SubstituicaoTemporaria,0) = 0);"

    ' Only the date string is inlined into the text. Because anoLetivo is an integer, dataFinal is
    ' digits followed by "0915", while the year itself still goes in as the @ano parameter.
    query = String.Format(query, dataFinal)
    ' Runs against the Inovar database item, binding the school year to @ano.
    Return SQL.Q(BdItem.Inovar, query, New SqlClient.SqlParameter("ano", anoLetivo))

  End Function

  ''' <summary>
  ''' Builds a new list on each call. The ids are codes and are not sequential, while Ordem runs 0
  ''' to 25 and gives the display order. The entry with id 0 covers rows whose qualification code
  ''' comes out as 0.
  ''' </summary>
  Public Shared Function GetFormacoesAcademicas() As List(Of D_FormacaoAcademicaDocencia)
    Dim formacoesAcademicas = New List(Of D_FormacaoAcademicaDocencia)

    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 0, .FormacaoAcademica = "", .Ordem = 0})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 12, .FormacaoAcademica = "Sem Habilitação", .Ordem = 1})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 11, .FormacaoAcademica = "Básico (1º ciclo)", .Ordem = 2})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 10, .FormacaoAcademica = "Básico (2º ciclo)", .Ordem = 3})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 9, .FormacaoAcademica = "Básico (3º ciclo)", .Ordem = 4})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 8, .FormacaoAcademica = "Secundário", .Ordem = 5})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 2, .FormacaoAcademica = "Bacharelato", .Ordem = 6})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 19, .FormacaoAcademica = "Bacharelato + Formação Especializada", .Ordem = 7})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 20, .FormacaoAcademica = "Bacharelato + Diploma Espanhol de Língua Estrangeira", .Ordem = 8})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 21, .FormacaoAcademica = "Bacharelato + Formação Complementar", .Ordem = 9})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 1, .FormacaoAcademica = "Licenciatura", .Ordem = 10})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 17, .FormacaoAcademica = "Licenciatura + Diploma Espanhol de Língua Estrangeira", .Ordem = 11})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 18, .FormacaoAcademica = "Licenciatura + Formação Especializada", .Ordem = 12})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 16, .FormacaoAcademica = "Licenciatura (com variante Espanhol)", .Ordem = 13})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 4, .FormacaoAcademica = "Mestrado", .Ordem = 14})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 13, .FormacaoAcademica = "Mestrado em Ensino, 2.º Ciclo do Processo de Bolonha", .Ordem = 15})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 14, .FormacaoAcademica = "2.º Ciclo do Processo de Bolonha + Diploma Espanhol de Língua Estrangeira", .Ordem = 16})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 15, .FormacaoAcademica = "2.º Ciclo do Processo de Bolonha + Formação Especializada", .Ordem = 17})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 3, .FormacaoAcademica = "Pós-graduação", .Ordem = 18})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 5, .FormacaoAcademica = "Doutoramento", .Ordem = 19})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 23, .FormacaoAcademica = "Curso de Estudos Superiores Especializados", .Ordem = 20})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 6, .FormacaoAcademica = "Diploma de Estudos Superiores Especializados", .Ordem = 21})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 7, .FormacaoAcademica = "Magistério Primário/Educadores de Infância", .Ordem = 22})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 24, .FormacaoAcademica = "Curso de Promotora em Educação de Infância", .Ordem = 23})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 22, .FormacaoAcademica = "Outros + Formação Complementar", .Ordem = 24})
    formacoesAcademicas.Add(New D_FormacaoAcademicaDocencia() With {.IdFormacaoAcademica = 99, .FormacaoAcademica = "Outra", .Ordem = 25})
    Return formacoesAcademicas
  End Function

End Class
End Namespace
