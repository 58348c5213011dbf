' Saves and loads the printer positions for two certificate sheets, Folha1 and Folha2, each kept
' as one database record per sheet. A Save method copies every value from a position helper onto a
' data-access record whose key is the helper's IDConfiguracao. It writes the record only when the
' record reports changes, then puts the record's key back on the helper. A Get method reads the
' whole table for its sheet, builds a helper from the last row and falls back to a new helper when
' there are no rows. Each Save/Get pair must use the same columns, so change both together.
Imports MilaLia.Core.Extensions.Data

Namespace InovarProfij
    ''' <summary>
    ''' Holds no fields, so every call is independent and the class adds no state between a save and
    ''' a later read. All persistence goes through the InovarDal.DALENSINOBASICO record types and
    ''' the DB query builder.
    ''' </summary>
    Public Class CertificadoService

        ''' <summary>
        ''' Moves a Folha1 helper's 29 numbered positions, three Y offsets and eleven X/Y field
        ''' pairs into the Folha1 record, saves it if needed and returns the same helper instance.
        ''' The returned helper now carries the record's key. Callers that keep it and call this
        ''' method again therefore target the same record rather than creating another one.
        ''' </summary>
        Public Function SaveConfigCertificadoFolha1(ByVal t As TabelaCertificadoPrinterPositionHelperFolha1) As TabelaCertificadoPrinterPositionHelperFolha1

            ' The record object is built from the helper's current key, so the helper decides
            ' which stored configuration gets the edits. A helper that came from
            ' GetComfigCertificadoFolha1 carries the key of the row that method read.
            Dim c = New InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1(t.IDConfiguracao)

            ' Numbered positions are copied one to one by index. Folha1 stops at Posicao29, while
            ' Folha2 goes up to Posicao38, so the two sheets cannot share this block.
            c.Posicao1 = t.Posicao1
            c.Posicao2 = t.Posicao2
            c.Posicao3 = t.Posicao3
            c.Posicao4 = t.Posicao4
            c.Posicao5 = t.Posicao5
            c.Posicao6 = t.Posicao6
            c.Posicao7 = t.Posicao7
            c.Posicao8 = t.Posicao8
            c.Posicao9 = t.Posicao9
            c.Posicao10 = t.Posicao10
            c.Posicao11 = t.Posicao11
            c.Posicao12 = t.Posicao12
            c.Posicao13 = t.Posicao13
            c.Posicao14 = t.Posicao14
            c.Posicao15 = t.Posicao15
            c.Posicao16 = t.Posicao16
            c.Posicao17 = t.Posicao17
            c.Posicao18 = t.Posicao18
            c.Posicao19 = t.Posicao19
            c.Posicao20 = t.Posicao20
            c.Posicao21 = t.Posicao21
            c.Posicao22 = t.Posicao22
            c.Posicao23 = t.Posicao23
            c.Posicao24 = t.Posicao24
            c.Posicao25 = t.Posicao25
            c.Posicao26 = t.Posicao26
            c.Posicao27 = t.Posicao27
            c.Posicao28 = t.Posicao28
            c.Posicao29 = t.Posicao29

            ' The helper's X-named values go into the Y-named columns here.
            ' GetComfigCertificadoFolha1 reads the same three Y-named columns back as the last
            ' three constructor arguments, so any rename has to be mirrored there.
            c.PosicaoDominioFormacaoY = t.PosicaoDominioFormacaoX
            c.PosicaoDuracaoY = t.PosicaoDuracaoX
            c.PosicaoClassicacaoY = t.PosicaoClassicacaoX


            ' Each FieldPositon on the helper is split into two columns, one for X and one for Y.
            ' GetComfigCertificadoFolha1 rebuilds the pair from those same two columns. A new
            ' field therefore needs a new column pair, an assignment here and a matching
            ' constructor argument there.
            c.NomeDiplomadoX = t.NomeDiplomado.X
            c.NomeDiplomadoY = t.NomeDiplomado.Y

            c.ConcelhoDiplomadoX = t.ConcelhoDiplomado.X
            c.ConcelhoDiplomadoY = t.ConcelhoDiplomado.Y

            c.DataNascimentoDiplomadoX = t.DataNascimentoDiplomado.X
            c.DataNascimentoDiplomadoY = t.DataNascimentoDiplomado.Y

            c.NumeroCCX = t.NumeroCC.X
            c.NumeroCCY = t.NumeroCC.Y

            c.LocalCCX = t.LocalCC.X
            c.LocalCCY = t.LocalCC.Y

            c.DataCCX = t.DataCC.X
            c.DataCCY = t.DataCC.Y

            c.EscolaX = t.Escola.X
            c.EscolaY = t.Escola.Y

            c.ProfissaoX = t.Profissao.X
            c.ProfissaoY = t.Profissao.Y

            c.NivelX = t.Nivel.X
            c.NivelY = t.Nivel.Y

            ' Nivel is written before Tipo here, but the reader passes Tipo before Nivel to the
            ' constructor. Assignment order here does not matter, but argument order there is
            ' positional and must follow the constructor's signature.
            c.TipoX = t.Tipo.X
            c.TipoY = t.Tipo.Y

            c.PortariaX = t.Portaria.X
            c.PortariaY = t.Portaria.Y


            ' Checking IsDirty skips the database write when nothing assigned above changed the
            ' record. For example, saving a helper just returned by the Get method with no edits
            ' costs no update.
            If c.IsDirty Then
                c.Save()
            End If

            ' The key is copied back whether or not Save ran. A record that was just written by
            ' Save hands its key to the helper here, so the caller learns which row now holds the
            ' configuration.
            t.IDConfiguracao = c.Pk_ConfiguracaoCertificadoProfijFolha1

            ' Returns the caller's own object, now mutated, not a copy. Code holding another
            ' reference to t sees the updated IDConfiguracao too.
            Return t

        End Function

        ''' <summary>
        ''' Reads every row of the Folha1 configuration table, with no filter, and turns one row
        ''' into a helper. The helper's key lets SaveConfigCertificadoFolha1 update that same row
        ''' later.
        ''' </summary>
        Public Function GetComfigCertificadoFolha1() As TabelaCertificadoPrinterPositionHelperFolha1

            ' Starts as Nothing so the check after the loop can tell whether any row was seen.
            Dim res As TabelaCertificadoPrinterPositionHelperFolha1 = Nothing
            ' Builds a select-all query on the record's schema and takes the first table of the
            ' resulting DataSet. Only that table is used.
            Dim t As DataTable = InovarDal.DALENSINOBASICO.DB.Select.From(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Schema).ExecuteDataSet.Tables(0)
            ' UnNullify from the imported MilaLia data extensions runs on the whole table before
            ' any column is read. Every row.Try call below therefore works on the table as that
            ' extension leaves it.
            t.UnNullify()

            ' Each pass replaces res, so the last row wins. With two rows, for example, the helper
            ' reflects the second row's values and key, and saving it updates that second row.
            For Each row As DataRow In t.Rows

                ' Arguments are positional. In order they are the key, eleven FieldPositon pairs,
                ' Posicao1 to Posicao29, then the DominioFormacao, Classicacao and Duracao Y
                ' columns. Every read goes through row.Try with 0 as its second argument, so this
                ' method never indexes the row directly.
                res = New TabelaCertificadoPrinterPositionHelperFolha1(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Pk_ConfiguracaoCertificadoProfijFolha1, 0),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.NomeDiplomadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.NomeDiplomadoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.ConcelhoDiplomadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.ConcelhoDiplomadoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.DataNascimentoDiplomadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.DataNascimentoDiplomadoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.NumeroCCX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.NumeroCCY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.LocalCCX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.LocalCCY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.DataCCX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.DataCCY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.EscolaX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.EscolaY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.ProfissaoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.ProfissaoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.TipoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.TipoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.NivelX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.NivelY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.PortariaX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.PortariaY, 0)),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao1, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao2, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao3, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao4, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao5, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao6, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao7, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao8, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao9, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao10, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao11, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao12, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao13, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao14, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao15, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao16, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao17, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao18, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao19, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao20, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao21, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao22, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao23, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao24, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao25, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao26, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao27, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao28, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.Posicao29, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.PosicaoDominioFormacaoY, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.PosicaoClassicacaoY, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha1.Columns.PosicaoDuracaoY, 0))
            Next

            ' An empty table leaves res as Nothing. Callers then get a default-constructed helper
            ' instead of Nothing, so they can always read positions without a null check.
            If res Is Nothing Then
                res = New TabelaCertificadoPrinterPositionHelperFolha1
            End If

            ' Either the helper built from the last row or the default helper; Nothing is not
            ' returned.
            Return res

        End Function

        ''' <summary>
        ''' Same shape as GetComfigCertificadoFolha1, but for the Folha2 table. The result has nine
        ''' field pairs and 38 numbered positions instead of eleven and 29.
        ''' </summary>
        Public Function GetComfigCertificadoFolha2() As TabelaCertificadoPrinterPositionHelperFolha2

            ' Nothing until a row is read; the check after the loop relies on this.
            Dim res As TabelaCertificadoPrinterPositionHelperFolha2 = Nothing
            ' Selects all Folha2 rows with no filter and uses only the first table of the DataSet.
            Dim t As DataTable = InovarDal.DALENSINOBASICO.DB.Select.From(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Schema).ExecuteDataSet.Tables(0)
            ' Applies the imported UnNullify extension to the table before the row.Try reads
            ' below.
            t.UnNullify()

            ' Overwrites res on every row, so with several rows only the last one is returned and
            ' any later save targets that row.
            For Each row As DataRow In t.Rows

                ' The argument order is the key, then DataPAF, NotaPAF, DataConclusao, MediaFinal,
                ' PosicaoNivelProfissional, LocalCertificado and the Dia/Mes/Ano pairs. After
                ' those come Posicao1 to Posicao38 and the three Y columns. The order differs from
                ' the assignment order in SaveConfigCertificadoFolha2, so match it to the
                ' constructor's signature, not to that method.
                res = New TabelaCertificadoPrinterPositionHelperFolha2(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Pk_ConfiguracaoCertificadoProfijFolha2, 0),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.DataPAFX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.DataPAFY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.NotaPAFX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.NotaPAFY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.DataConclusaoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.DataConclusaoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.MediaFinalX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.MediaFinalY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.PosicaoNivelProfissionalX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.PosicaoNivelProfissionalY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.LocalCertificadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.LocalCertificadoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.DiaDataCertificadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.DiaDataCertificadoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.MesDataCertificadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.MesDataCertificadoY, 0)),
                                                                    New FieldPositon(row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.AnoDataCertificadoX, 0), row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.AnoDataCertificadoY, 0)),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao1, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao2, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao3, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao4, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao5, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao6, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao7, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao8, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao9, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao10, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao11, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao12, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao13, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao14, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao15, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao16, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao17, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao18, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao19, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao20, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao21, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao22, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao23, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao24, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao25, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao26, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao27, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao28, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao29, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao30, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao31, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao32, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao33, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao34, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao35, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao36, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao37, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.Posicao38, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.PosicaoDominioFormacaoY, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.PosicaoClassicacaoY, 0),
                                                                    row.Try(InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2.Columns.PosicaoDuracaoY, 0))
            Next

            ' With zero rows the caller still gets a usable Folha2 helper, built with its
            ' parameterless constructor.
            If res Is Nothing Then
                res = New TabelaCertificadoPrinterPositionHelperFolha2
            End If

            ' Never Nothing: either the helper from the last row or the default one.
            Return res

        End Function

        ''' <summary>
        ''' Folha2 counterpart of SaveConfigCertificadoFolha1. It copies onto the record, writes
        ''' only if the record changed and returns the same helper with the record's key set on it.
        ''' </summary>
        Public Function SaveConfigCertificadoFolha2(ByVal t As TabelaCertificadoPrinterPositionHelperFolha2) As TabelaCertificadoPrinterPositionHelperFolha2

            ' The helper's key chooses the record; one obtained from GetComfigCertificadoFolha2
            ' points at the row that method read.
            Dim c = New InovarDal.DALENSINOBASICO.ConfiguracaoCertificadoProfijFolha2(t.IDConfiguracao)

            ' Copies Posicao1 through Posicao38 by index. The reader passes the same 38 columns
            ' back as constructor arguments, so the two counts must stay equal.
            c.Posicao1 = t.Posicao1
            c.Posicao2 = t.Posicao2
            c.Posicao3 = t.Posicao3
            c.Posicao4 = t.Posicao4
            c.Posicao5 = t.Posicao5
            c.Posicao6 = t.Posicao6
            c.Posicao7 = t.Posicao7
            c.Posicao8 = t.Posicao8
            c.Posicao9 = t.Posicao9
            c.Posicao10 = t.Posicao10
            c.Posicao11 = t.Posicao11
            c.Posicao12 = t.Posicao12
            c.Posicao13 = t.Posicao13
            c.Posicao14 = t.Posicao14
            c.Posicao15 = t.Posicao15
            c.Posicao16 = t.Posicao16
            c.Posicao17 = t.Posicao17
            c.Posicao18 = t.Posicao18
            c.Posicao19 = t.Posicao19
            c.Posicao20 = t.Posicao20
            c.Posicao21 = t.Posicao21
            c.Posicao22 = t.Posicao22
            c.Posicao23 = t.Posicao23
            c.Posicao24 = t.Posicao24
            c.Posicao25 = t.Posicao25
            c.Posicao26 = t.Posicao26
            c.Posicao27 = t.Posicao27
            c.Posicao28 = t.Posicao28
            c.Posicao29 = t.Posicao29
            c.Posicao30 = t.Posicao30
            c.Posicao31 = t.Posicao31
            c.Posicao32 = t.Posicao32
            c.Posicao33 = t.Posicao33
            c.Posicao34 = t.Posicao34
            c.Posicao35 = t.Posicao35
            c.Posicao36 = t.Posicao36
            c.Posicao37 = t.Posicao37
            c.Posicao38 = t.Posicao38

            ' As on Folha1, the helper's X-named values are stored in the Y-named columns, which
            ' GetComfigCertificadoFolha2 reads back as its last three arguments.
            c.PosicaoDominioFormacaoY = t.PosicaoDominioFormacaoX
            c.PosicaoDuracaoY = t.PosicaoDuracaoX
            c.PosicaoClassicacaoY = t.PosicaoClassicacaoX

            ' Each FieldPositon is split into an X column and a Y column. The reader recombines
            ' them into the same FieldPositon pairs.
            c.DataPAFX = t.DataPAF.X
            c.DataPAFY = t.DataPAF.Y

            c.NotaPAFX = t.NotaPAF.X
            c.NotaPAFY = t.NotaPAF.Y

            c.MediaFinalX = t.MediaFinal.X
            c.MediaFinalY = t.MediaFinal.Y


            c.DataConclusaoX = t.DataConclusao.X
            c.DataConclusaoY = t.DataConclusao.Y

            ' The helper's NivelQualificacao pair is stored in the PosicaoNivelProfissional
            ' columns. The reader fills the fifth FieldPositon argument from those columns.
            c.PosicaoNivelProfissionalX = t.NivelQualificacao.X
            c.PosicaoNivelProfissionalY = t.NivelQualificacao.Y

            ' The certificate date is kept as three separate pairs for day, month and year, plus
            ' one for its place. Each part has its own position on the printed sheet.
            c.LocalCertificadoX = t.LocalCertificado.X
            c.LocalCertificadoY = t.LocalCertificado.Y

            c.DiaDataCertificadoX = t.DiaDataCertificado.X
            c.DiaDataCertificadoY = t.DiaDataCertificado.Y

            c.MesDataCertificadoX = t.MesDataCertificado.X
            c.MesDataCertificadoY = t.MesDataCertificado.Y

            c.AnoDataCertificadoX = t.AnoDataCertificado.X
            c.AnoDataCertificadoY = t.AnoDataCertificado.Y

            ' Skips the write when the record reports no change from the assignments above.
            If c.IsDirty Then
                c.Save()
            End If

            ' Copies the record's key back onto the helper so that later saves of this helper
            ' target the same row.
            t.IDConfiguracao = c.Pk_ConfiguracaoCertificadoProfijFolha2

            ' Returns the caller's helper, mutated in place.
            Return t
        End Function

    End Class
End Namespace
