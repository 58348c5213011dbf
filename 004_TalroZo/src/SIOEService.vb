' Builds the sheets of an Excel export from a list of DadosSIOE records: qualifications, social
' protection, supplements and allowances, reasons why pay is below what is owed, and a version
' sheet. Each lettered builder takes the shared PrettyXLSX object and creates its named sheet. It
' then adds a title row whose width argument equals its header's column count, a header row, and
' one data row per child item of every record. The three bands share centred alignment but step
' down through fixed background values and font sizes 14, 12 and 11. A record whose child list is
' Nothing or empty adds no rows, so a sheet can end with only its title and header.
Imports System.ComponentModel.DataAnnotations
Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007
Imports ManageExcel.PretyXLS2007
Imports MilaLia.Core.Web.SIOE.Imports
Imports InovarDal
Imports MilaLia.Auxilio
Imports MilaLia.Core.Web.SIOE

Partial Public Class SIOEService

#Region "New SIOE"

#Region "Build SHEETS"

  ''' <summary>
  ''' building sheet A - QUALIFICAÇÕES
  ''' </summary>
  ''' <param name="excel"></param>
  ''' <param name="dados"></param>
  Private Shared Sub BuildSheetA(ByRef excel As PrettyXLSX, dados As List(Of DadosSIOE))

    excel.CreatSingleShet("A")
    ' Alignment stays the same for every cell. BackColor and FontSize start at the title values
    ' and are reassigned before the header and data bands.
    Dim AlignHori = HorizontalAlignment.Center
    Dim AlignVert = VerticalAlignment.Center
    Dim BackColor As Int16 = 55
    Dim FontSize = 14

    'titulo
    Dim row1 As New List(Of Cell) From {
          New Cell("Qualificações", 4, BackColor, AlignHori, AlignVert, FontSize, True) With {
          .RowSpan = 2
          }
      }
    ' The title's width argument is 4, equal to the four header cells below. Its RowSpan of 2 is
    ' the same number passed last to the header's AddRow.
    excel.AddRow(row1.ToArray, FontSize)

    ' Header band values. Cells already built keep the values they were created with.
    BackColor = 31
    FontSize = 12
    'cabeçalho
    Dim row2 As New List(Of Cell) From {
          New Cell("NIF Trabalhador", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Grau de habilitação", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Grupo área temática", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Data de obtenção", 1, BackColor, AlignHori, AlignVert, FontSize, True)
      }
    ' Only header rows pass the extra 0 and span arguments. Data rows use the shorter AddRow call.
    excel.AddRow(row2.ToArray, FontSize, 0, 2)

    BackColor = 64
    FontSize = 11
    For Each linha In dados
      ' A worker with no qualification list, or an empty one, is skipped and adds no row, not even
      ' a blank one.
      If linha.Trabalhador.HabilitacoesLiterarias Is Nothing OrElse Not linha.Trabalhador.HabilitacoesLiterarias.Any Then Continue For

      ' Writes one row per qualification, so a worker with three qualifications yields three rows,
      ' each repeating the NIF from GetNIF.
      For Each habLit In linha.Trabalhador.HabilitacoesLiterarias
        Dim row As New List(Of Cell) From {
                  New Cell(habLit.GetNIF(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
                  New Cell(habLit.GetGrau(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
                  New Cell(habLit.GetDescricaoGrupo(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
                  New Cell(habLit.DataObtencao, 1, BackColor, AlignHori, AlignVert, FontSize, True)
              }
        excel.AddRow(row.ToArray, FontSize)
      Next

    Next

  End Sub

  ''' <summary>
  ''' building sheet B - PROTEÇÃO SOCIAL
  ''' </summary>
  ''' <param name="excel"></param>
  ''' <param name="dados"></param>
  Private Shared Sub BuildSheetB(ByRef excel As PrettyXLSX, dados As List(Of DadosSIOE))
    ' Same layout as sheet A, but three columns wide.
    excel.CreatSingleShet("B")
    Dim AlignHori = HorizontalAlignment.Center
    Dim AlignVert = VerticalAlignment.Center
    Dim BackColor As Int16 = 55
    Dim FontSize = 14

    'titulo
    Dim row1 As New List(Of Cell) From {
          New Cell("Proteção Social", 3, BackColor, AlignHori, AlignVert, FontSize, True) With {
          .RowSpan = 2
          }
      }
    ' Width 3 matches the three header cells, and RowSpan 2 again matches the header's last AddRow
    ' argument.
    excel.AddRow(row1.ToArray, FontSize)

    BackColor = 31
    FontSize = 12
    'cabeçalho
    Dim row2 As New List(Of Cell) From {
          New Cell("NIF Trabalhador", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Regime de reforma/proteção social aplicado", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Nº Identificação", 1, BackColor, AlignHori, AlignVert, FontSize, True)
          }
    excel.AddRow(row2.ToArray, FontSize, 0, 2)

    BackColor = 64
    FontSize = 11
    For Each linha In dados
      ' Workers without social protection entries add no rows.
      If linha.Trabalhador.ProtecaoSocial Is Nothing OrElse Not linha.Trabalhador.ProtecaoSocial.Any Then Continue For

      ' Writes one row per protection entry. NumeroBeneficiario fills the identification column.
      For Each protecao In linha.Trabalhador.ProtecaoSocial
        Dim row As New List(Of Cell) From {
                  New Cell(protecao.GetNIF(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
                  New Cell(protecao.GetDescricaoRegimeReformaProtecaoSocialAplicado(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
                  New Cell(protecao.NumeroBeneficiario, 1, BackColor, AlignHori, AlignVert, FontSize, True)
              }
        excel.AddRow(row.ToArray, FontSize)
      Next

    Next
  End Sub

  ''' <summary>
  ''' building sheet C - SUPLEMENTOS E OUTROS ABONOS
  ''' </summary>
  ''' <param name="excel"></param>
  ''' <param name="dados"></param>
  Private Shared Sub BuildSheetC(ByRef excel As PrettyXLSX, dados As List(Of DadosSIOE))
    excel.CreatSingleShet("C")
    Dim AlignHori = HorizontalAlignment.Center
    Dim AlignVert = VerticalAlignment.Center
    Dim BackColor As Int16 = 55
    Dim FontSize = 14

    'titulo
    Dim row1 As New List(Of Cell) From {
          New Cell("Suplementos e outros abonos", 4, BackColor, AlignHori, AlignVert, FontSize, True) With {
          .RowSpan = 2
          }
      }
    ' Width 4 matches the four header cells.
    excel.AddRow(row1.ToArray, FontSize)

    BackColor = 31
    FontSize = 12
    'cabeçalho
    Dim row2 As New List(Of Cell) From {
          New Cell("NIF Trabalhador", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Tipo de Suplemento/abono", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Caráter Regular", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Valor do Suplemento/abono", 1, BackColor, AlignHori, AlignVert, FontSize, True)
          }
    excel.AddRow(row2.ToArray, FontSize, 0, 2)

    BackColor = 64
    FontSize = 11
    For Each linha In dados
      ' The source here is each record's RemuneracoesHoras data rather than Trabalhador. Records
      ' without supplements are skipped.
      If linha.RemuneracoesHoras.SuplementosOutrosAbonos Is Nothing OrElse Not linha.RemuneracoesHoras.SuplementosOutrosAbonos.Any Then Continue For

      ' CaraterRegular and ValorSuplementoAbono go into cells as they are, with no formatting step
      ' here.
      For Each suplementosOutrosAbonos In linha.RemuneracoesHoras.SuplementosOutrosAbonos
        Dim row As New List(Of Cell) From {
            New Cell(suplementosOutrosAbonos.GetNIF(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
            New Cell(suplementosOutrosAbonos.TipoSuplementoAbono, 1, BackColor, AlignHori, AlignVert, FontSize, True),
            New Cell(suplementosOutrosAbonos.CaraterRegular, 1, BackColor, AlignHori, AlignVert, FontSize, True),
            New Cell(suplementosOutrosAbonos.ValorSuplementoAbono, 1, BackColor, AlignHori, AlignVert, FontSize, True)
            }
        excel.AddRow(row.ToArray, FontSize)
      Next

    Next

  End Sub

  ''' <summary>
  ''' building sheet D - MOTIVO PELO QUAL A REMUNERAÇÃO PAGA É INFERIOR À DEVIDA
  ''' </summary>
  ''' <param name="excel"></param>
  ''' <param name="dados"></param>
  Private Shared Sub BuildSheetD(ByRef excel As PrettyXLSX, dados As List(Of DadosSIOE))
    excel.CreatSingleShet("D")
    Dim AlignHori = HorizontalAlignment.Center
    Dim AlignVert = VerticalAlignment.Center
    Dim BackColor As Int16 = 55
    Dim FontSize = 14

    'titulo
    Dim row1 As New List(Of Cell) From {
          New Cell("Motivo pelo qual a remuneração paga é inferior à devida", 2, BackColor, AlignHori, AlignVert, FontSize, True) With {
          .RowSpan = 2
          }
      }
    ' Width 2 matches the two header cells.
    excel.AddRow(row1.ToArray, FontSize)

    BackColor = 31
    FontSize = 12
    'cabeçalho
    Dim row2 As New List(Of Cell) From {
          New Cell("NIF Trabalhador", 1, BackColor, AlignHori, AlignVert, FontSize, True),
          New Cell("Motivo", 1, BackColor, AlignHori, AlignVert, FontSize, True)
          }
    excel.AddRow(row2.ToArray, FontSize, 0, 2)

    BackColor = 64
    FontSize = 11
    For Each linha In dados
      ' The test reaches through RemuneracoesHoras.RemuneracaoBase and checks only the reason list
      ' itself for Nothing or empty.
      If linha.RemuneracoesHoras.RemuneracaoBase.MotivoRemuneracaPagaInferiorDevida Is Nothing OrElse Not linha.RemuneracoesHoras.RemuneracaoBase.MotivoRemuneracaPagaInferiorDevida.Any Then Continue For

      ' Take(3) keeps only the first three reasons per worker. A record with five reasons gives
      ' three rows, and one with two gives two.
      For Each motivo In linha.RemuneracoesHoras.RemuneracaoBase.MotivoRemuneracaPagaInferiorDevida.Take(3)
        Dim row As New List(Of Cell) From {
            New Cell(motivo.GetNIF(), 1, BackColor, AlignHori, AlignVert, FontSize, True),
            New Cell(motivo.Motivo, 1, BackColor, AlignHori, AlignVert, FontSize, True)
            }
        excel.AddRow(row.ToArray, FontSize)
      Next

    Next

  End Sub

  ''' <summary>
  ''' building sheet Version
  ''' </summary>
  ''' <param name="excel"></param>
  Public Shared Sub BuildSheetVersion(ByRef excel As PrettyXLSX)
    ' Unlike the private lettered builders, this one is Public, so code outside the class can add
    ' the version sheet by itself.
    excel.CreatSingleShet("Version")
    Dim AlignHori = HorizontalAlignment.Center
    Dim AlignVert = VerticalAlignment.Center
    ' Uses the data-band background and font size throughout, with no separate title or header
    ' styling.
    Dim BackColor As Int16 = 64
    Dim FontSize = 11

    ' RowSpan 3 here pairs with the 3 passed last to the next AddRow, the same pairing the
    ' lettered sheets use with 2.
    Dim row1 As New List(Of Cell) From {
          New Cell("VERSION", 1, BackColor, AlignHori, AlignVert, FontSize, False) With {
          .RowSpan = 3
          }
      }
    excel.AddRow(row1.ToArray, FontSize)

    ' The version label is a fixed literal, so a new label means editing this string.
    Dim row2 As New List(Of Cell) From {
          New Cell("V20260921", 1, BackColor, AlignHori, AlignVert, FontSize, False)
      }
    excel.AddRow(row2.ToArray, FontSize, 0, 3)
  End Sub

#End Region

#End Region

End Class
