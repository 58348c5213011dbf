' Reads, saves and resets where each field of a printed diploma is placed. The positions are one
' stored record of X/Y pairs in the ConfiguracaoDiplomaProfij table. GetConfigImpressaoDiploma
' turns the first stored row into a DTOConfiguracaoDiplomaProfij of FieldPositon pairs. When the
' table is empty it falls back to the positions in DiplomaPrinterPositonsHelper, with key 0.
' SaveConfiguracoes goes the other way, copying each DTO pair into the record's X and Y columns
' and writing only when something changed. ResetConfiguracoes writes the helper positions over a
' stored record and then reads back through GetConfigImpressaoDiploma, so the helper is the one
' source of defaults.
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO

Namespace InovarProfij

    ''' <summary>
    ''' Declares no fields and shares no state between calls, so an instance can be created wherever
    ''' it is needed; each method works through its own query or record object, and data moves only
    ''' through the DTO and the database.
    ''' </summary>
    Public Class ConfiguracoesImpressaoDiplomaService
        ''' <summary>
        ''' Returns a DTO that is never Nothing. It is built either from the first row of the table
        ''' or, when the table has no rows, from the helper's positions with key 0. The key is the
        ''' only thing that tells a caller the defaults came back rather than a stored row.
        ''' </summary>
        Public Function GetConfigImpressaoDiploma() As DTOConfiguracaoDiplomaProfij
            ' Stays Nothing only if the loop body never runs, and the check after the loop relies
            ' on exactly that.
            Dim dto As DTOConfiguracaoDiplomaProfij = Nothing
            ' The select has no filter, so it fetches every stored configuration row, and
            ' Tables(0) takes the first result table. It lists the key and all 44 coordinate
            ' columns, the X and Y of 22 fields, by name, and the row is then read by column name
            ' rather than by position.
            Dim table As DataTable = DB.Select(
                    ConfiguracaoDiplomaProfij.Columns.Pk_ConfiguracaoDiplomaProfij,
                    ConfiguracaoDiplomaProfij.Columns.NamePositionX,
                    ConfiguracaoDiplomaProfij.Columns.NamePositionY,
                    ConfiguracaoDiplomaProfij.Columns.ParishPositionX,
                    ConfiguracaoDiplomaProfij.Columns.ParishPositionY,
                    ConfiguracaoDiplomaProfij.Columns.TownPositionX,
                    ConfiguracaoDiplomaProfij.Columns.TownPositionY,
                    ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentDatePositionX,
                    ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentDatePositionY,
                    ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentLocalPositionX,
                    ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentLocalPositionY,
                    ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentNumberPositionX,
                    ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentNumberPositionY,
                    ConfiguracaoDiplomaProfij.Columns.BirthDatePositionX,
                    ConfiguracaoDiplomaProfij.Columns.BirthDatePositionY,
                    ConfiguracaoDiplomaProfij.Columns.CourseNamePositionX,
                    ConfiguracaoDiplomaProfij.Columns.CourseNamePositionY,
                    ConfiguracaoDiplomaProfij.Columns.CourseTypePositionX,
                    ConfiguracaoDiplomaProfij.Columns.CourseTypePositionY,
                    ConfiguracaoDiplomaProfij.Columns.CourseLevelPositionX,
                    ConfiguracaoDiplomaProfij.Columns.CourseLevelPositionY,
                    ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartOneX,
                    ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartOneY,
                    ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartTowX,
                    ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartTowY,
                    ConfiguracaoDiplomaProfij.Columns.FinalAverageNumericPositionX,
                    ConfiguracaoDiplomaProfij.Columns.FinalAverageNumericPositionY,
                    ConfiguracaoDiplomaProfij.Columns.FinalAverageTextPositionX,
                    ConfiguracaoDiplomaProfij.Columns.FinalAverageTextPositionY,
                    ConfiguracaoDiplomaProfij.Columns.SchoolNamePositionX,
                    ConfiguracaoDiplomaProfij.Columns.SchoolNamePositionY,
                    ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionDayX,
                    ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionDayY,
                    ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionMounthX,
                    ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionMounthY,
                    ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionYearX,
                    ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionYearY,
                    ConfiguracaoDiplomaProfij.Columns.SheetPositionX,
                    ConfiguracaoDiplomaProfij.Columns.SheetPositionY,
                    ConfiguracaoDiplomaProfij.Columns.AcademicYearPositionX,
                    ConfiguracaoDiplomaProfij.Columns.AcademicYearPositionY,
                    ConfiguracaoDiplomaProfij.Columns.CertificateNumberPositionX,
                    ConfiguracaoDiplomaProfij.Columns.CertificateNumberPositionY,
                    ConfiguracaoDiplomaProfij.Columns.SeriePositionX,
                    ConfiguracaoDiplomaProfij.Columns.SeriePositionY).From(ConfiguracaoDiplomaProfij.Schema).ExecuteDataSet().Tables(0)

            ' Only the first row is used, because of the Exit For at the end of the body; an empty
            ' table skips the body entirely and leaves dto as Nothing.
            For Each row As DataRow In table.Rows
                ' Each coordinate goes through row.Try with 0 handed in as the fallback value, the
                ' same fallback used for the key below; every field gets its own FieldPositon
                ' built from its X column and its Y column.
                Dim namepos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.NamePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.NamePositionY, 0))

                Dim parishpos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.ParishPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.ParishPositionY, 0))

                Dim townpos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.TownPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.TownPositionY, 0))

                Dim birthdatepos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.BirthDatePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.BirthDatePositionY, 0))

                ' The identification-document pairs are built here in number, local, date order,
                ' the reverse of the select list; that is harmless because each value is fetched
                ' by its column name.
                Dim idnumberpos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentNumberPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentNumberPositionY, 0))

                Dim idlocalpos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentLocalPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentLocalPositionY, 0))

                Dim iddatepos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentDatePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.IdentificationDocumentDatePositionY, 0))

                Dim coursenamepos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.CourseNamePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.CourseNamePositionY, 0))

                Dim courseLevelpos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.CourseLevelPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.CourseLevelPositionY, 0))

                Dim courseTypepos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.CourseTypePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.CourseTypePositionY, 0))

                ' The approving authority is split into two separately placed parts, each with its
                ' own X and Y pair.
                Dim approvingOne As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartOneX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartOneY, 0))

                Dim approvingTwo As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartTowX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.ApprovingAuthorityPositionPartTowY, 0))

                ' The final average has two independent positions, one for the numeric value and
                ' one for the value written out as text.
                Dim finalAverNum As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.FinalAverageNumericPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.FinalAverageNumericPositionY, 0))

                Dim finalAverText As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.FinalAverageTextPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.FinalAverageTextPositionY, 0))

                Dim schoolname As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.SchoolNamePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.SchoolNamePositionY, 0))

                ' The conclusion date is placed as three separate pairs, day, month and year, so
                ' each part can be positioned on its own.
                Dim dateofconcluionDay As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionDayX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionDayY, 0))

                Dim dateofconcluionMounth As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionMounthX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionMounthY, 0))

                Dim dateofconcluionYear As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionYearX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.DateOfConclusionPositionYearY, 0))

                Dim sheetpos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.SheetPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.SheetPositionY, 0))

                Dim certPos As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.CertificateNumberPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.CertificateNumberPositionY, 0))

                Dim acyear As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.AcademicYearPositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.AcademicYearPositionY, 0))

                Dim serie As New FieldPositon(row.Try(ConfiguracaoDiplomaProfij.Columns.SeriePositionX, 0),
                                          row.Try(ConfiguracaoDiplomaProfij.Columns.SeriePositionY, 0))


                ' The constructor takes 23 positional arguments: the key, then 22 FieldPositon
                ' values. Their order differs from the select list, with course level before
                ' course type and certificate number before academic year. A pair put in the wrong
                ' slot still compiles, since all share one type, and would print a field at
                ' another field's place. Keep this list, the defaults list below and the DTO
                ' constructor in step.
                dto = New DTOConfiguracaoDiplomaProfij(row.Try(ConfiguracaoDiplomaProfij.Columns.Pk_ConfiguracaoDiplomaProfij, 0),
                                                   namepos,
                                                   parishpos,
                                                   townpos,
                                                   birthdatepos,
                                                   idnumberpos,
                                                   idlocalpos,
                                                   iddatepos,
                                                   coursenamepos,
                                                   courseLevelpos,
                                                   courseTypepos,
                                                   approvingOne,
                                                   approvingTwo,
                                                   finalAverNum,
                                                   finalAverText,
                                                   schoolname,
                                                   dateofconcluionDay,
                                                   dateofconcluionMounth,
                                                   dateofconcluionYear,
                                                   sheetpos,
                                                   certPos,
                                                   acyear,
                                                   serie)
                ' Leaving after the first row means any further rows are ignored; which row comes
                ' first is up to the database, since the query sets no ordering.
                Exit For

            Next

            ' Reached with dto still Nothing only when the query returned no rows at all.
            If dto Is Nothing Then 'Sem configuracao - retornar defaults
                ' The same helper type feeds ResetConfiguracoes, so the defaults returned here
                ' match what a reset writes into a stored record.
                Dim helper As New DiplomaPrinterPositonsHelper

                ' Key 0 is what ResetConfiguracoes tests to skip writing. It is also what
                ' SaveConfiguracoes passes to the record constructor when these defaults are saved
                ' for the first time. Argument order matches the stored-row call above.
                dto = New DTOConfiguracaoDiplomaProfij(0,
                                                        helper.NamePosition,
                                                        helper.ParishPosition,
                                                        helper.TownPosition,
                                                        helper.BirthDatePosition,
                                                        helper.IdentificationDocumentNumberPosition,
                                                        helper.IdentificationDocumentLocalPosition,
                                                        helper.IdentificationDocumentDatePosition,
                                                        helper.CourseNamePosition,
                                                        helper.CourseLevelPosition,
                                                        helper.CourseTypePosition,
                                                        helper.ApprovingAuthorityPositionPartOne,
                                                        helper.ApprovingAuthorityPositionPartTow,
                                                        helper.FinalAverageNumericPosition,
                                                        helper.FinalAverageTextPosition,
                                                        helper.SchoolNamePosition,
                                                        helper.DateOfConclusionPositionDay,
                                                        helper.DateOfConclusionPositionMounth,
                                                        helper.DateOfConclusionPositionYear,
                                                        helper.SheetPosition,
                                                        helper.CertificateNumberPosition,
                                                        helper.AcademicYearPosition,
                                                        helper.SeriePosition)

            End If

            Return dto


        End Function

        ''' <summary>
        ''' Copies every position of the DTO onto the record opened with the DTO's key and saves the
        ''' record if anything changed. It returns the same DTO instance with its key refreshed from
        ''' the record. The caller's object is changed in place, so any other reference to it sees
        ''' the new key as well.
        ''' </summary>
        Public Function SaveConfiguracoes(dto As DTOConfiguracaoDiplomaProfij) As DTOConfiguracaoDiplomaProfij

            ' CObj passes the key as an Object, so overload resolution picks a constructor whose
            ' parameter is Object rather than one taking a numeric type.
            Dim config As New ConfiguracaoDiplomaProfij(CObj(dto.PKConfiguracaoImpressaoDiploma))
            ' Each X and Y is copied one by one. A field added to the DTO must also be added here,
            ' to the select and reading in GetConfigImpressaoDiploma, and to ResetConfiguracoes,
            ' or it will not survive a save and reload.
            config.NamePositionX = dto.NamePosition.X
            config.NamePositionY = dto.NamePosition.Y
            config.ParishPositionX = dto.ParishPosition.X
            config.ParishPositionY = dto.ParishPosition.Y
            config.TownPositionX = dto.TownPosition.X
            config.TownPositionY = dto.TownPosition.Y
            config.BirthDatePositionX = dto.BirthDatePosition.X
            config.BirthDatePositionY = dto.BirthDatePosition.Y
            config.IdentificationDocumentNumberPositionX = dto.IdentificationDocumentNumberPosition.X
            config.IdentificationDocumentNumberPositionY = dto.IdentificationDocumentNumberPosition.Y
            config.IdentificationDocumentLocalPositionX = dto.IdentificationDocumentLocalPosition.X
            config.IdentificationDocumentLocalPositionY = dto.IdentificationDocumentLocalPosition.Y
            config.IdentificationDocumentDatePositionX = dto.IdentificationDocumentDatePosition.X
            config.IdentificationDocumentDatePositionY = dto.IdentificationDocumentDatePosition.Y
            config.CourseNamePositionX = dto.CourseNamePosition.X
            config.CourseNamePositionY = dto.CourseNamePosition.Y
            config.CourseTypePositionX = dto.CourseTypePosition.X
            config.CourseTypePositionY = dto.CourseTypePosition.Y
            config.CourseLevelPositionX = dto.CourseLevelPosition.X
            config.CourseLevelPositionY = dto.CourseLevelPosition.Y
            config.ApprovingAuthorityPositionPartOneX = dto.ApprovingAuthorityPositionPartOne.X
            config.ApprovingAuthorityPositionPartOneY = dto.ApprovingAuthorityPositionPartOne.Y
            config.ApprovingAuthorityPositionPartTowX = dto.ApprovingAuthorityPositionPartTow.X
            config.ApprovingAuthorityPositionPartTowY = dto.ApprovingAuthorityPositionPartTow.Y
            config.FinalAverageNumericPositionX = dto.FinalAverageNumericPosition.X
            config.FinalAverageNumericPositionY = dto.FinalAverageNumericPosition.Y
            config.FinalAverageTextPositionX = dto.FinalAverageTextPosition.X
            config.FinalAverageTextPositionY = dto.FinalAverageTextPosition.Y
            config.SchoolNamePositionX = dto.SchoolNamePosition.X
            config.SchoolNamePositionY = dto.SchoolNamePosition.Y
            config.DateOfConclusionPositionDayX = dto.DateOfConclusionPositionDay.X
            config.DateOfConclusionPositionDayY = dto.DateOfConclusionPositionDay.Y
            config.DateOfConclusionPositionMounthX = dto.DateOfConclusionPositionMounth.X
            config.DateOfConclusionPositionMounthY = dto.DateOfConclusionPositionMounth.Y
            config.DateOfConclusionPositionYearX = dto.DateOfConclusionPositionYear.X
            config.DateOfConclusionPositionYearY = dto.DateOfConclusionPositionYear.Y
            config.SheetPositionX = dto.SheetPosition.X
            config.SheetPositionY = dto.SheetPosition.Y
            config.CertificateNumberPositionX = dto.CertificateNumberPosition.X
            config.CertificateNumberPositionY = dto.CertificateNumberPosition.Y
            config.AcademicYearPositionX = dto.AcademicYearPosition.X
            config.AcademicYearPositionY = dto.AcademicYearPosition.Y
            config.SeriePositionX = dto.SeriePosition.X
            config.SeriePositionY = dto.SeriePosition.Y
            ' IsDirty gates the write. Saving a DTO whose positions all equal what the record
            ' already holds issues no write, and the key copied back below is then simply the one
            ' the record was opened with.
            If config.IsDirty Then config.Save()

            ' Reading the key back after Save lets a DTO that started from the defaults with key 0
            ' carry whatever key the record reports afterwards. The next SaveConfiguracoes or
            ' ResetConfiguracoes call then passes that key instead of 0.
            dto.PKConfiguracaoImpressaoDiploma = config.Pk_ConfiguracaoDiplomaProfij

            'atualizar DTO

            Return dto
        End Function

        ''' <summary>
        ''' Writes the helper's default positions over the stored record named by confDiploma's key
        ''' and returns a freshly read configuration. Only the key of confDiploma is used, never its
        ''' positions, and the argument object itself is left unchanged.
        ''' </summary>
        Public Function ResetConfiguracoes(confDiploma As DTOConfiguracaoDiplomaProfij) As DTOConfiguracaoDiplomaProfij

            ' With key 0 nothing is written and the configuration is read again, which gives the
            ' defaults when no row is stored. Any edits confDiploma carries are discarded.
            If confDiploma.PKConfiguracaoImpressaoDiploma = 0 Then
                Return GetConfigImpressaoDiploma()
            End If

            ' Same default source as the empty-table path of GetConfigImpressaoDiploma, so a reset
            ' record and a never-saved configuration place every field at identical coordinates.
            Dim helper As New DiplomaPrinterPositonsHelper

            ' Opened with the caller's nonzero key, boxed with CObj for the same overload choice
            ' as in SaveConfiguracoes.
            Dim config As New ConfiguracaoDiplomaProfij(CObj(confDiploma.PKConfiguracaoImpressaoDiploma))
            ' These assignments mirror SaveConfiguracoes column for column, with the helper's
            ' pairs in place of the DTO's, so a field added there belongs here too.
            config.NamePositionX = helper.NamePosition.X
            config.NamePositionY = helper.NamePosition.Y
            config.ParishPositionX = helper.ParishPosition.X
            config.ParishPositionY = helper.ParishPosition.Y
            config.TownPositionX = helper.TownPosition.X
            config.TownPositionY = helper.TownPosition.Y
            config.BirthDatePositionX = helper.BirthDatePosition.X
            config.BirthDatePositionY = helper.BirthDatePosition.Y
            config.IdentificationDocumentNumberPositionX = helper.IdentificationDocumentNumberPosition.X
            config.IdentificationDocumentNumberPositionY = helper.IdentificationDocumentNumberPosition.Y
            config.IdentificationDocumentLocalPositionX = helper.IdentificationDocumentLocalPosition.X
            config.IdentificationDocumentLocalPositionY = helper.IdentificationDocumentLocalPosition.Y
            config.IdentificationDocumentDatePositionX = helper.IdentificationDocumentDatePosition.X
            config.IdentificationDocumentDatePositionY = helper.IdentificationDocumentDatePosition.Y
            config.CourseNamePositionX = helper.CourseNamePosition.X
            config.CourseNamePositionY = helper.CourseNamePosition.Y
            config.CourseTypePositionX = helper.CourseTypePosition.X
            config.CourseTypePositionY = helper.CourseTypePosition.Y
            config.CourseLevelPositionX = helper.CourseLevelPosition.X
            config.CourseLevelPositionY = helper.CourseLevelPosition.Y
            config.ApprovingAuthorityPositionPartOneX = helper.ApprovingAuthorityPositionPartOne.X
            config.ApprovingAuthorityPositionPartOneY = helper.ApprovingAuthorityPositionPartOne.Y
            config.ApprovingAuthorityPositionPartTowX = helper.ApprovingAuthorityPositionPartTow.X
            config.ApprovingAuthorityPositionPartTowY = helper.ApprovingAuthorityPositionPartTow.Y
            config.FinalAverageNumericPositionX = helper.FinalAverageNumericPosition.X
            config.FinalAverageNumericPositionY = helper.FinalAverageNumericPosition.Y
            config.FinalAverageTextPositionX = helper.FinalAverageTextPosition.X
            config.FinalAverageTextPositionY = helper.FinalAverageTextPosition.Y
            config.SchoolNamePositionX = helper.SchoolNamePosition.X
            config.SchoolNamePositionY = helper.SchoolNamePosition.Y
            config.DateOfConclusionPositionDayX = helper.DateOfConclusionPositionDay.X
            config.DateOfConclusionPositionDayY = helper.DateOfConclusionPositionDay.Y
            config.DateOfConclusionPositionMounthX = helper.DateOfConclusionPositionMounth.X
            config.DateOfConclusionPositionMounthY = helper.DateOfConclusionPositionMounth.Y
            config.DateOfConclusionPositionYearX = helper.DateOfConclusionPositionYear.X
            config.DateOfConclusionPositionYearY = helper.DateOfConclusionPositionYear.Y
            config.SheetPositionX = helper.SheetPosition.X
            config.SheetPositionY = helper.SheetPosition.Y
            config.CertificateNumberPositionX = helper.CertificateNumberPosition.X
            config.CertificateNumberPositionY = helper.CertificateNumberPosition.Y
            config.AcademicYearPositionX = helper.AcademicYearPosition.X
            config.AcademicYearPositionY = helper.AcademicYearPosition.Y
            config.SeriePositionX = helper.SeriePosition.X
            config.SeriePositionY = helper.SeriePosition.Y

            ' When the record already holds every default, IsDirty stays false and nothing is
            ' written; the method still rereads below, so the caller gets the same shape of result
            ' either way.
            If config.IsDirty Then config.Save()

            ' The result is read back rather than built from the helper, so it shows what is
            ' stored, including the key. It comes from the first row of the table, since
            ' GetConfigImpressaoDiploma selects with no filter on the key.
            Return GetConfigImpressaoDiploma()

        End Function

    End Class

End Namespace
