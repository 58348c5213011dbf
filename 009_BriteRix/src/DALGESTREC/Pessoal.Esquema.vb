Imports System
Imports System.Data
Imports SubSonic
Imports SubSonic.Utilities

Namespace DALGESTREC
''' <summary>
''' This is an ActiveRecord class which wraps the Pessoal table.
''' </summary>
Partial Public Class Pessoal
    Inherits ActiveRecord(Of Pessoal)

#Region " Schema and Query Accessor  "

    ''' <summary>
    ''' Builds the column map SubSonic uses to read and write the Pessoal table, then registers it
    ''' with the provider. Every column the data layer loads or saves must be declared here with the
    ''' name, type and length the database uses. A column left out is neither read nor written by
    ''' this record, and a name that does not match the table makes the generated SQL fail when it
    ''' runs.
    ''' </summary>
    Private Shared Sub GetTableSchema()

        ' The build is skipped once the schema is initialised, and later calls reuse the shared
        ' schema. A change to the declarations below therefore only shows after the process
        ' restarts.
        If (Not IsSchemaInitialized) Then
            'Schema declaration
            Dim schema As TableSchema.Table = New TableSchema.Table("Pessoal", TableType.Table, DataService.GetInstance("SubSonicProviderGestRec"))
            ' Starts from an empty collection, so the columns come only from the declarations
            ' below.
            schema.Columns = New TableSchema.TableColumnCollection()
            ' The schema name qualifies the table in generated SQL, so statements target
            ' dbo.Pessoal; a table under a different owner would not be found.
            schema.SchemaName = "dbo"
            'columns

            Dim colvarNumproc As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Because NUMPROC is the primary key, SubSonic puts this column name in the WHERE
            ' clause when it loads, updates or deletes a single record by key. Renaming it here
            ' without renaming the table column breaks all three operations, not just reads of
            ' this one field.
            colvarNumproc.ColumnName = "NUMPROC"
            ' Int32 bounds the key: a NUMPROC has to lie between -2,147,483,648 and 2,147,483,647.
            ' A key the database produced beyond that upper end could not be held by this column's
            ' type.
            colvarNumproc.DataType = DbType.Int32
            colvarNumproc.MaxLength = 0
            ' NUMPROC is the only key and is filled by the database on insert. A new record has no
            ' usable NUMPROC until it has been saved, so code that needs the number, for example
            ' to link other rows, must read it after the save.
            colvarNumproc.AutoIncrement = True
            ' This is the only column declared not nullable. Every other column below accepts
            ' NULL, so a record can be saved with nothing but its key set, and every reader of the
            ' other properties must handle a missing value.
            colvarNumproc.IsNullable = False
            ' With NUMPROC as the single key, an update or delete through a record addresses one
            ' row by this value alone. Two record objects that hold the same NUMPROC both address
            ' the same row when they are saved.
            colvarNumproc.IsPrimaryKey = True
            colvarNumproc.IsForeignKey = False
            ' Every column in this map is declared writable, including the key; none is excluded
            ' from saves by being read-only.
            colvarNumproc.IsReadOnly = False
            ' Columns.Add appends, so the collection keeps columns in the order of these calls. A
            ' column counts as part of the map only from this call on, even though the schema was
            ' passed to its constructor. A block that builds a column but skips its Add changes
            ' nothing.
            schema.Columns.Add(colvarNumproc)

            ' Each block below repeats the steps used for NUMPROC: create the column against
            ' schema, set its name, type and length, set its flags, then add it. The colvar
            ' variable names are local to this method, and only the ColumnName string reaches the
            ' generated SQL. This method does nothing to detect two blocks that set the same
            ' ColumnName.
            Dim colvarNome As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNome.ColumnName = "NOME"
            ' AnsiString maps to a non-Unicode text type and String to a Unicode one, and the
            ' choice must follow the database column. Characters outside the single-byte code page
            ' can be lost in AnsiString columns such as NOME and MORADA. String columns such as
            ' DATA_NAS1 and TELEF keep them.
            colvarNome.DataType = DbType.AnsiString
            ' Text lengths are character limits and must agree with the database column; a longer
            ' value does not fit.
            colvarNome.MaxLength = 255
            ' NOME is not AutoIncrement, unlike NUMPROC, so its value is supplied by the record
            ' rather than generated by the database on insert. The same holds for every column
            ' after this one.
            colvarNome.AutoIncrement = False
            colvarNome.IsNullable = True
            colvarNome.IsPrimaryKey = False
            colvarNome.IsForeignKey = False
            colvarNome.IsReadOnly = False
            schema.Columns.Add(colvarNome)

            Dim colvarSexo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Column names mix upper case, as in NOME, with mixed case, as in Sexo and Telemovel.
            ' Each must be written exactly as it appears in the table, because the generated SQL
            ' uses these names as given and a case-sensitive collation rejects a mismatch.
            colvarSexo.ColumnName = "Sexo"
            ' Sexo is the only fixed-length column. A fixed-length type pads shorter values with
            ' trailing spaces: with a length of 2, a one-character value is stored as that
            ' character followed by one space. Comparisons against the stored value should allow
            ' for the padding.
            colvarSexo.DataType = DbType.AnsiStringFixedLength
            ' For this fixed-length column, MaxLength is the exact stored width. For the
            ' variable-length text columns it is only an upper bound.
            colvarSexo.MaxLength = 2
            colvarSexo.AutoIncrement = False
            colvarSexo.IsNullable = True
            colvarSexo.IsPrimaryKey = False
            colvarSexo.IsForeignKey = False
            colvarSexo.IsReadOnly = False
            schema.Columns.Add(colvarSexo)


            ' DATA_NAS is a date, while DATA_NAS1 below is separate text of up to 50 characters.
            ' The same split repeats for DATA_EMI, DATA_VAL, DATATC, DATASAI and DATAINIC with
            ' their "1" columns, each of those at 10 characters. Nothing in this map links a date
            ' column to its text partner, so writing one leaves the other unchanged.
            Dim colvarData_nas As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarData_nas.ColumnName = "DATA_NAS"
            ' A DateTime value carries a time of day as well as a date. A value set from a date
            ' alone holds midnight, so an equality test against such a value matches only rows
            ' whose stored time is also midnight.
            colvarData_nas.DataType = DbType.DateTime
            ' MaxLength is 0 for every non-text column, meaning no length limit is declared for
            ' it.
            colvarData_nas.MaxLength = 0
            colvarData_nas.AutoIncrement = False
            colvarData_nas.IsNullable = True
            colvarData_nas.IsPrimaryKey = False
            colvarData_nas.IsForeignKey = False
            colvarData_nas.IsReadOnly = False
            schema.Columns.Add(colvarData_nas)

            Dim colvarData_nas1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Being text, DATA_NAS1 accepts any characters up to its length. Nothing in the map
            ' checks that it holds a readable date, and nothing converts between it and DATA_NAS
            ' when either is read or saved.
            colvarData_nas1.ColumnName = "DATA_NAS1"
            colvarData_nas1.DataType = DbType.String
            colvarData_nas1.MaxLength = 50
            colvarData_nas1.AutoIncrement = False
            colvarData_nas1.IsNullable = True
            colvarData_nas1.IsPrimaryKey = False
            colvarData_nas1.IsForeignKey = False
            colvarData_nas1.IsReadOnly = False
            schema.Columns.Add(colvarData_nas1)

            ' MORADA and CODPOST are separate columns, so an address and its postal code are saved
            ' and read independently. Neither is checked against the other here.
            Dim colvarMorada As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarMorada.ColumnName = "MORADA"
            colvarMorada.DataType = DbType.AnsiString
            colvarMorada.MaxLength = 255
            colvarMorada.AutoIncrement = False
            colvarMorada.IsNullable = True
            colvarMorada.IsPrimaryKey = False
            colvarMorada.IsForeignKey = False
            colvarMorada.IsReadOnly = False
            schema.Columns.Add(colvarMorada)

            Dim colvarCodpost As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCodpost.ColumnName = "CODPOST"
            ' As text, CODPOST keeps a postal code exactly as entered, including a dash or a
            ' leading zero. A numeric type would drop both.
            colvarCodpost.DataType = DbType.AnsiString
            colvarCodpost.MaxLength = 255
            colvarCodpost.AutoIncrement = False
            colvarCodpost.IsNullable = True
            colvarCodpost.IsPrimaryKey = False
            colvarCodpost.IsForeignKey = False
            colvarCodpost.IsReadOnly = False
            schema.Columns.Add(colvarCodpost)

            Dim colvarTelef As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTelef.ColumnName = "TELEF"
            colvarTelef.DataType = DbType.String
            ' TELEF and Telemovel are text, so leading zeros and symbols are kept. Each holds at
            ' most 11 characters, so a 12-character value does not fit.
            colvarTelef.MaxLength = 11
            colvarTelef.AutoIncrement = False
            colvarTelef.IsNullable = True
            colvarTelef.IsPrimaryKey = False
            colvarTelef.IsForeignKey = False
            colvarTelef.IsReadOnly = False
            schema.Columns.Add(colvarTelef)

            Dim colvarTelemovel As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTelemovel.ColumnName = "Telemovel"
            colvarTelemovel.DataType = DbType.String
            colvarTelemovel.MaxLength = 11
            colvarTelemovel.AutoIncrement = False
            colvarTelemovel.IsNullable = True
            colvarTelemovel.IsPrimaryKey = False
            colvarTelemovel.IsForeignKey = False
            colvarTelemovel.IsReadOnly = False
            schema.Columns.Add(colvarTelemovel)

            Dim colvarEmail As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarEmail.ColumnName = "EMAIL"
            colvarEmail.DataType = DbType.AnsiString
            ' EMAIL holds at most 50 characters, and nothing in this map checks its format. Any
            ' text up to that length is accepted as it stands, including text that is not an
            ' address.
            colvarEmail.MaxLength = 50
            colvarEmail.AutoIncrement = False
            colvarEmail.IsNullable = True
            colvarEmail.IsPrimaryKey = False
            colvarEmail.IsForeignKey = False
            colvarEmail.IsReadOnly = False
            schema.Columns.Add(colvarEmail)

            Dim colvarNumecan As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumecan.ColumnName = "NUMECAN"
            ' NUMECAN is Unicode text of 10 characters rather than a number, so a value such as
            ' 0042 keeps its leading zeros. It also compares as text, so 42 and 0042 are different
            ' values.
            colvarNumecan.DataType = DbType.String
            colvarNumecan.MaxLength = 10
            colvarNumecan.AutoIncrement = False
            colvarNumecan.IsNullable = True
            colvarNumecan.IsPrimaryKey = False
            colvarNumecan.IsForeignKey = False
            colvarNumecan.IsReadOnly = False
            schema.Columns.Add(colvarNumecan)

            Dim colvarNumeroBi As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumeroBi.ColumnName = "NUMERO_BI"
            ' NUMERO_BI is a Double, not text. A Double holds whole numbers exactly only up to
            ' 2^53 (9,007,199,254,740,992) and keeps no leading zeros, so an entered 0123 comes
            ' back as 123. The other number columns typed Double below, such as NUMERO_CGA,
            ' NUMFIL, NUMTIT, NUMASSP and NUM_SINDIC, behave the same way.
            colvarNumeroBi.DataType = DbType.Double
            colvarNumeroBi.MaxLength = 0
            colvarNumeroBi.AutoIncrement = False
            colvarNumeroBi.IsNullable = True
            colvarNumeroBi.IsPrimaryKey = False
            colvarNumeroBi.IsForeignKey = False
            colvarNumeroBi.IsReadOnly = False
            schema.Columns.Add(colvarNumeroBi)

            Dim colvarArquivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarArquivo.ColumnName = "ARQUIVO"
            colvarArquivo.DataType = DbType.String
            colvarArquivo.MaxLength = 10
            colvarArquivo.AutoIncrement = False
            colvarArquivo.IsNullable = True
            colvarArquivo.IsPrimaryKey = False
            colvarArquivo.IsForeignKey = False
            colvarArquivo.IsReadOnly = False
            schema.Columns.Add(colvarArquivo)

            Dim colvarData_emi As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarData_emi.ColumnName = "DATA_EMI"
            ' DATA_EMI and DATA_VAL are DateTime and compare as dates. A range condition, such as
            ' DATA_VAL before a given day, belongs on these columns rather than on the text
            ' columns DATA_EMI1 and DATA_VAL1, which compare character by character.
            colvarData_emi.DataType = DbType.DateTime
            colvarData_emi.MaxLength = 0
            colvarData_emi.AutoIncrement = False
            colvarData_emi.IsNullable = True
            colvarData_emi.IsPrimaryKey = False
            colvarData_emi.IsForeignKey = False
            colvarData_emi.IsReadOnly = False
            schema.Columns.Add(colvarData_emi)

            Dim colvarData_val As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarData_val.ColumnName = "DATA_VAL"
            colvarData_val.DataType = DbType.DateTime
            colvarData_val.MaxLength = 0
            colvarData_val.AutoIncrement = False
            colvarData_val.IsNullable = True
            colvarData_val.IsPrimaryKey = False
            colvarData_val.IsForeignKey = False
            colvarData_val.IsReadOnly = False
            schema.Columns.Add(colvarData_val)

            Dim colvarData_emi1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarData_emi1.ColumnName = "DATA_EMI1"
            colvarData_emi1.DataType = DbType.String
            ' Ten characters is exactly the room for a day, a month and a four-digit year with two
            ' separators (2 + 1 + 2 + 1 + 4 = 10). A time part added to such a text would not fit.
            colvarData_emi1.MaxLength = 10
            colvarData_emi1.AutoIncrement = False
            colvarData_emi1.IsNullable = True
            colvarData_emi1.IsPrimaryKey = False
            colvarData_emi1.IsForeignKey = False
            colvarData_emi1.IsReadOnly = False
            schema.Columns.Add(colvarData_emi1)

            Dim colvarData_val1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarData_val1.ColumnName = "DATA_VAL1"
            colvarData_val1.DataType = DbType.String
            colvarData_val1.MaxLength = 10
            colvarData_val1.AutoIncrement = False
            colvarData_val1.IsNullable = True
            colvarData_val1.IsPrimaryKey = False
            colvarData_val1.IsForeignKey = False
            colvarData_val1.IsReadOnly = False
            schema.Columns.Add(colvarData_val1)

            Dim colvarEstado As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarEstado.ColumnName = "ESTADO"
            ' A Unicode String of length 1 holds one UTF-16 code unit. A single letter fits, but a
            ' character that needs a surrogate pair takes two units and does not.
            colvarEstado.DataType = DbType.String
            ' ESTADO, DOCENTE and DECDEF each hold a single character.
            colvarEstado.MaxLength = 1
            colvarEstado.AutoIncrement = False
            colvarEstado.IsNullable = True
            colvarEstado.IsPrimaryKey = False
            colvarEstado.IsForeignKey = False
            colvarEstado.IsReadOnly = False
            schema.Columns.Add(colvarEstado)

            Dim colvarDocente As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDocente.ColumnName = "DOCENTE"
            ' DOCENTE is one character of text rather than a Boolean, so any single character is
            ' accepted. Code testing it must compare against the exact character, and under a
            ' case-sensitive collation an upper-case and a lower-case letter are different values.
            colvarDocente.DataType = DbType.String
            colvarDocente.MaxLength = 1
            colvarDocente.AutoIncrement = False
            colvarDocente.IsNullable = True
            colvarDocente.IsPrimaryKey = False
            colvarDocente.IsForeignKey = False
            colvarDocente.IsReadOnly = False
            schema.Columns.Add(colvarDocente)

            Dim colvarVinc As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVinc.ColumnName = "VINC"
            colvarVinc.DataType = DbType.String
            ' VINC is two characters of text, while Vinculo further down is a separate integer
            ' column; the map does not keep them in step.
            colvarVinc.MaxLength = 2
            colvarVinc.AutoIncrement = False
            colvarVinc.IsNullable = True
            colvarVinc.IsPrimaryKey = False
            colvarVinc.IsForeignKey = False
            colvarVinc.IsReadOnly = False
            schema.Columns.Add(colvarVinc)

            Dim colvarNhs As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNhs.ColumnName = "NHS"
            ' NHS and HCOMPLETO are Doubles and can hold fractional values such as 1.5.
            ' HorasLectivas and HorasNLectivas further down are Int32 and accept whole numbers
            ' only.
            colvarNhs.DataType = DbType.Double
            colvarNhs.MaxLength = 0
            colvarNhs.AutoIncrement = False
            colvarNhs.IsNullable = True
            colvarNhs.IsPrimaryKey = False
            colvarNhs.IsForeignKey = False
            colvarNhs.IsReadOnly = False
            schema.Columns.Add(colvarNhs)

            Dim colvarHcompleto As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHcompleto.ColumnName = "HCOMPLETO"
            ' HCOMPLETO and NHS are separate Doubles, and nothing here keeps one at or below the
            ' other. If code divides one by the other, a HCOMPLETO of 0 gives Infinity or NaN in
            ' .NET Double arithmetic rather than raising an error.
            colvarHcompleto.DataType = DbType.Double
            colvarHcompleto.MaxLength = 0
            colvarHcompleto.AutoIncrement = False
            colvarHcompleto.IsNullable = True
            colvarHcompleto.IsPrimaryKey = False
            colvarHcompleto.IsForeignKey = False
            colvarHcompleto.IsReadOnly = False
            schema.Columns.Add(colvarHcompleto)

            Dim colvarGr As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarGr.ColumnName = "GR"
            colvarGr.DataType = DbType.AnsiString
            ' GR is limited to 53 characters, not the 50 or 255 used by most other text columns; a
            ' longer value does not fit.
            colvarGr.MaxLength = 53
            colvarGr.AutoIncrement = False
            colvarGr.IsNullable = True
            colvarGr.IsPrimaryKey = False
            colvarGr.IsForeignKey = False
            colvarGr.IsReadOnly = False
            schema.Columns.Add(colvarGr)

            Dim colvarCat As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' CAT is free text, while ID_Categoria and IDNovaCategoriaME are separate integer
            ' columns; nothing here derives one from another.
            colvarCat.ColumnName = "CAT"
            colvarCat.DataType = DbType.AnsiString
            colvarCat.MaxLength = 255
            colvarCat.AutoIncrement = False
            colvarCat.IsNullable = True
            colvarCat.IsPrimaryKey = False
            colvarCat.IsForeignKey = False
            colvarCat.IsReadOnly = False
            schema.Columns.Add(colvarCat)

            Dim colvarId_Categoria As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarId_Categoria.ColumnName = "ID_Categoria"
            colvarId_Categoria.DataType = DbType.Int32
            colvarId_Categoria.MaxLength = 0
            colvarId_Categoria.AutoIncrement = False
            colvarId_Categoria.IsNullable = True
            colvarId_Categoria.IsPrimaryKey = False
            ' None of the ID_ columns is marked as a foreign key, so SubSonic treats them as plain
            ' nullable integers. The map generates no link to another table, and nothing here
            ' checks that a value refers to an existing row; any such check has to come from the
            ' database.
            colvarId_Categoria.IsForeignKey = False
            colvarId_Categoria.IsReadOnly = False
            schema.Columns.Add(colvarId_Categoria)

            Dim colvarTabela As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTabela.ColumnName = "TABELA"
            ' TABELA is a Double, so even a whole number such as 3 reads back as the Double 3.0.
            ' Code that needs an Integer must convert it. VB's CInt rounds halves to even, turning
            ' 2.5 into 2 and 3.5 into 4.
            colvarTabela.DataType = DbType.Double
            colvarTabela.MaxLength = 0
            colvarTabela.AutoIncrement = False
            colvarTabela.IsNullable = True
            colvarTabela.IsPrimaryKey = False
            colvarTabela.IsForeignKey = False
            colvarTabela.IsReadOnly = False
            schema.Columns.Add(colvarTabela)

            Dim colvarEscalao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' ESCALAO is text, ESCALAO_SF is a Double and IDEscalaoGrupo is an integer; they are
            ' three separate columns written independently.
            colvarEscalao.ColumnName = "ESCALAO"
            colvarEscalao.DataType = DbType.AnsiString
            ' ESCALAO is text, so sorting it orders characters rather than numbers: '10' sorts
            ' before '9' because '1' comes before '9'. A numeric order has to come from ESCALAO_SF
            ' or IDEscalaoGrupo, or from a conversion done by the caller.
            colvarEscalao.MaxLength = 50
            colvarEscalao.AutoIncrement = False
            colvarEscalao.IsNullable = True
            colvarEscalao.IsPrimaryKey = False
            colvarEscalao.IsForeignKey = False
            colvarEscalao.IsReadOnly = False
            schema.Columns.Add(colvarEscalao)

            Dim colvarCf As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCf.ColumnName = "CF"
            ' CF is a nullable Double with no length limit declared. A NULL CF is distinct from 0,
            ' and a reader that substitutes 0 for NULL and saves the record back writes a real 0
            ' in its place.
            colvarCf.DataType = DbType.Double
            colvarCf.MaxLength = 0
            colvarCf.AutoIncrement = False
            colvarCf.IsNullable = True
            colvarCf.IsPrimaryKey = False
            colvarCf.IsForeignKey = False
            colvarCf.IsReadOnly = False
            schema.Columns.Add(colvarCf)

            Dim colvarHabilit As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHabilit.ColumnName = "HABILIT"
            colvarHabilit.DataType = DbType.AnsiString
            colvarHabilit.MaxLength = 255
            colvarHabilit.AutoIncrement = False
            colvarHabilit.IsNullable = True
            colvarHabilit.IsPrimaryKey = False
            colvarHabilit.IsForeignKey = False
            colvarHabilit.IsReadOnly = False
            schema.Columns.Add(colvarHabilit)

            Dim colvarNumfil As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumfil.ColumnName = "NUMFIL"
            ' NUMFIL and NFILDEF are separate Doubles, and nothing in this map keeps NFILDEF at or
            ' below NUMFIL or derives either from the other.
            colvarNumfil.DataType = DbType.Double
            colvarNumfil.MaxLength = 0
            colvarNumfil.AutoIncrement = False
            colvarNumfil.IsNullable = True
            colvarNumfil.IsPrimaryKey = False
            colvarNumfil.IsForeignKey = False
            colvarNumfil.IsReadOnly = False
            schema.Columns.Add(colvarNumfil)

            Dim colvarNfildef As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNfildef.ColumnName = "NFILDEF"
            colvarNfildef.DataType = DbType.Double
            colvarNfildef.MaxLength = 0
            colvarNfildef.AutoIncrement = False
            colvarNfildef.IsNullable = True
            colvarNfildef.IsPrimaryKey = False
            colvarNfildef.IsForeignKey = False
            colvarNfildef.IsReadOnly = False
            schema.Columns.Add(colvarNfildef)

            Dim colvarAbonos As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarAbonos.ColumnName = "ABONOS"
            ' ABONOS is a Double, so it can hold fractional amounts, but binary floating point
            ' cannot store most decimal fractions exactly. A value such as 0.1 is held as the
            ' nearest binary number, and totals over many rows can drift in the last digits.
            colvarAbonos.DataType = DbType.Double
            colvarAbonos.MaxLength = 0
            colvarAbonos.AutoIncrement = False
            colvarAbonos.IsNullable = True
            colvarAbonos.IsPrimaryKey = False
            colvarAbonos.IsForeignKey = False
            colvarAbonos.IsReadOnly = False
            schema.Columns.Add(colvarAbonos)

            Dim colvarEscalao_sf As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarEscalao_sf.ColumnName = "ESCALAO_SF"
            colvarEscalao_sf.DataType = DbType.Double
            colvarEscalao_sf.MaxLength = 0
            colvarEscalao_sf.AutoIncrement = False
            colvarEscalao_sf.IsNullable = True
            colvarEscalao_sf.IsPrimaryKey = False
            colvarEscalao_sf.IsForeignKey = False
            colvarEscalao_sf.IsReadOnly = False
            schema.Columns.Add(colvarEscalao_sf)

            Dim colvarNumtit As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumtit.ColumnName = "NUMTIT"
            ' NUMTIT is a Double, so an entry that is really a code keeps no leading zeros and no
            ' letters. Only its numeric value survives a save and reload.
            colvarNumtit.DataType = DbType.Double
            colvarNumtit.MaxLength = 0
            colvarNumtit.AutoIncrement = False
            colvarNumtit.IsNullable = True
            colvarNumtit.IsPrimaryKey = False
            colvarNumtit.IsForeignKey = False
            colvarNumtit.IsReadOnly = False
            schema.Columns.Add(colvarNumtit)

            Dim colvarDecdef As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDecdef.ColumnName = "DECDEF"
            colvarDecdef.DataType = DbType.String
            colvarDecdef.MaxLength = 1
            colvarDecdef.AutoIncrement = False
            colvarDecdef.IsNullable = True
            colvarDecdef.IsPrimaryKey = False
            colvarDecdef.IsForeignKey = False
            colvarDecdef.IsReadOnly = False
            schema.Columns.Add(colvarDecdef)

            Dim colvarConsbf As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarConsbf.ColumnName = "CONSBF"
            ' CONSBF takes up to 255 non-Unicode characters, the same size as NOME and MORADA, and
            ' like them it is free text with no format checked here.
            colvarConsbf.DataType = DbType.AnsiString
            colvarConsbf.MaxLength = 255
            colvarConsbf.AutoIncrement = False
            colvarConsbf.IsNullable = True
            colvarConsbf.IsPrimaryKey = False
            colvarConsbf.IsForeignKey = False
            colvarConsbf.IsReadOnly = False
            schema.Columns.Add(colvarConsbf)

            Dim colvarRepfin As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarRepfin.ColumnName = "REPFIN"
            ' REPFIN is limited to 50 characters, a fifth of the 255 allowed for CONSBF just
            ' above. A value copied from one into the other can fit only in the wider column.
            colvarRepfin.DataType = DbType.AnsiString
            colvarRepfin.MaxLength = 50
            colvarRepfin.AutoIncrement = False
            colvarRepfin.IsNullable = True
            colvarRepfin.IsPrimaryKey = False
            colvarRepfin.IsForeignKey = False
            colvarRepfin.IsReadOnly = False
            schema.Columns.Add(colvarRepfin)

            Dim colvarNIB As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' NIB is text of at most 24 characters, so leading zeros are kept.
            colvarNIB.ColumnName = "NIB"
            colvarNIB.DataType = DbType.String
            colvarNIB.MaxLength = 24
            colvarNIB.AutoIncrement = False
            colvarNIB.IsNullable = True
            colvarNIB.IsPrimaryKey = False
            colvarNIB.IsForeignKey = False
            colvarNIB.IsReadOnly = False
            schema.Columns.Add(colvarNIB)

            Dim colvarBanco As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' BANCO is Unicode text of 20 characters, while BALCAO below is AnsiString of 50; each
            ' must keep the type and length of its database column.
            colvarBanco.ColumnName = "BANCO"
            colvarBanco.DataType = DbType.String
            colvarBanco.MaxLength = 20
            colvarBanco.AutoIncrement = False
            colvarBanco.IsNullable = True
            colvarBanco.IsPrimaryKey = False
            colvarBanco.IsForeignKey = False
            colvarBanco.IsReadOnly = False
            schema.Columns.Add(colvarBanco)

            Dim colvarBalcao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarBalcao.ColumnName = "BALCAO"
            colvarBalcao.DataType = DbType.AnsiString
            colvarBalcao.MaxLength = 50
            colvarBalcao.AutoIncrement = False
            colvarBalcao.IsNullable = True
            colvarBalcao.IsPrimaryKey = False
            colvarBalcao.IsForeignKey = False
            colvarBalcao.IsReadOnly = False
            schema.Columns.Add(colvarBalcao)

            Dim colvarNumeroCga As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumeroCga.ColumnName = "NUMERO_CGA"
            colvarNumeroCga.DataType = DbType.Double
            colvarNumeroCga.MaxLength = 0
            colvarNumeroCga.AutoIncrement = False
            colvarNumeroCga.IsNullable = True
            colvarNumeroCga.IsPrimaryKey = False
            colvarNumeroCga.IsForeignKey = False
            colvarNumeroCga.IsReadOnly = False
            schema.Columns.Add(colvarNumeroCga)

            Dim colvarTaxairs As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTaxairs.ColumnName = "TAXAIRS"
            ' TAXAIRS is a Double, so arithmetic on it is approximate: 1.1 * 3 gives
            ' 3.3000000000000003, which is not equal to 3.3. Equality tests against a computed
            ' rate should allow a small tolerance.
            colvarTaxairs.DataType = DbType.Double
            colvarTaxairs.MaxLength = 0
            colvarTaxairs.AutoIncrement = False
            colvarTaxairs.IsNullable = True
            colvarTaxairs.IsPrimaryKey = False
            colvarTaxairs.IsForeignKey = False
            colvarTaxairs.IsReadOnly = False
            schema.Columns.Add(colvarTaxairs)

            Dim colvarNumeroadse As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' NUMEROADSE is text of 12 characters, while NUMERO_CGA above is a Double; only the
            ' text column keeps leading zeros.
            colvarNumeroadse.ColumnName = "NUMEROADSE"
            colvarNumeroadse.DataType = DbType.String
            colvarNumeroadse.MaxLength = 12
            colvarNumeroadse.AutoIncrement = False
            colvarNumeroadse.IsNullable = True
            colvarNumeroadse.IsPrimaryKey = False
            colvarNumeroadse.IsForeignKey = False
            colvarNumeroadse.IsReadOnly = False
            schema.Columns.Add(colvarNumeroadse)

            Dim colvarIndice As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarIndice.ColumnName = "INDICE"
            ' INDICE is a nullable Double like the columns before it. It is not an index into
            ' anything in this map, since no column here is marked as a key except NUMPROC.
            colvarIndice.DataType = DbType.Double
            colvarIndice.MaxLength = 0
            colvarIndice.AutoIncrement = False
            colvarIndice.IsNullable = True
            colvarIndice.IsPrimaryKey = False
            colvarIndice.IsForeignKey = False
            colvarIndice.IsReadOnly = False
            schema.Columns.Add(colvarIndice)

            Dim colvarNumassp As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumassp.ColumnName = "NUMASSP"
            colvarNumassp.DataType = DbType.Double
            colvarNumassp.MaxLength = 0
            colvarNumassp.AutoIncrement = False
            colvarNumassp.IsNullable = True
            colvarNumassp.IsPrimaryKey = False
            colvarNumassp.IsForeignKey = False
            colvarNumassp.IsReadOnly = False
            schema.Columns.Add(colvarNumassp)

            Dim colvarCaixaMe As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCaixaMe.ColumnName = "CAIXA_ME"
            ' CAIXA_ME and CAIXA_MF are two independent Doubles. Setting one leaves the other
            ' unchanged, and both may be NULL together.
            colvarCaixaMe.DataType = DbType.Double
            colvarCaixaMe.MaxLength = 0
            colvarCaixaMe.AutoIncrement = False
            colvarCaixaMe.IsNullable = True
            colvarCaixaMe.IsPrimaryKey = False
            colvarCaixaMe.IsForeignKey = False
            colvarCaixaMe.IsReadOnly = False
            schema.Columns.Add(colvarCaixaMe)

            Dim colvarCaixaMf As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCaixaMf.ColumnName = "CAIXA_MF"
            colvarCaixaMf.DataType = DbType.Double
            colvarCaixaMf.MaxLength = 0
            colvarCaixaMf.AutoIncrement = False
            colvarCaixaMf.IsNullable = True
            colvarCaixaMf.IsPrimaryKey = False
            colvarCaixaMf.IsForeignKey = False
            colvarCaixaMf.IsReadOnly = False
            schema.Columns.Add(colvarCaixaMf)

            Dim colvarSeguro As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSeguro.ColumnName = "SEGURO"
            ' SEGURO and SEGURO2 are separate Doubles. Nothing here copies one into the other or
            ' requires the second to be set only when the first is.
            colvarSeguro.DataType = DbType.Double
            colvarSeguro.MaxLength = 0
            colvarSeguro.AutoIncrement = False
            colvarSeguro.IsNullable = True
            colvarSeguro.IsPrimaryKey = False
            colvarSeguro.IsForeignKey = False
            colvarSeguro.IsReadOnly = False
            schema.Columns.Add(colvarSeguro)

            Dim colvarSeguro2 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSeguro2.ColumnName = "SEGURO2"
            colvarSeguro2.DataType = DbType.Double
            colvarSeguro2.MaxLength = 0
            colvarSeguro2.AutoIncrement = False
            colvarSeguro2.IsNullable = True
            colvarSeguro2.IsPrimaryKey = False
            colvarSeguro2.IsForeignKey = False
            colvarSeguro2.IsReadOnly = False
            schema.Columns.Add(colvarSeguro2)

            Dim colvarSindicato As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSindicato.ColumnName = "SINDICATO"
            ' SINDICATO and NUM_SINDIC are both Doubles, and nothing here ties them together, so
            ' either can be stored without the other.
            colvarSindicato.DataType = DbType.Double
            colvarSindicato.MaxLength = 0
            colvarSindicato.AutoIncrement = False
            colvarSindicato.IsNullable = True
            colvarSindicato.IsPrimaryKey = False
            colvarSindicato.IsForeignKey = False
            colvarSindicato.IsReadOnly = False
            schema.Columns.Add(colvarSindicato)

            Dim colvarNumSindic As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumSindic.ColumnName = "NUM_SINDIC"
            colvarNumSindic.DataType = DbType.Double
            colvarNumSindic.MaxLength = 0
            colvarNumSindic.AutoIncrement = False
            colvarNumSindic.IsNullable = True
            colvarNumSindic.IsPrimaryKey = False
            colvarNumSindic.IsForeignKey = False
            colvarNumSindic.IsReadOnly = False
            schema.Columns.Add(colvarNumSindic)

            Dim colvarDatatc As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDatatc.ColumnName = "DATATC"
            colvarDatatc.DataType = DbType.DateTime
            colvarDatatc.MaxLength = 0
            colvarDatatc.AutoIncrement = False
            colvarDatatc.IsNullable = True
            colvarDatatc.IsPrimaryKey = False
            colvarDatatc.IsForeignKey = False
            colvarDatatc.IsReadOnly = False
            schema.Columns.Add(colvarDatatc)

            Dim colvarDatasai As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDatasai.ColumnName = "DATASAI"
            ' DATASAI is nullable, and a NULL date is a distinct state from any date. In SQL a
            ' condition such as DATASAI > some day is unknown for NULL, so a filter written that
            ' way leaves out rows where DATASAI is NULL.
            colvarDatasai.DataType = DbType.DateTime
            colvarDatasai.MaxLength = 0
            colvarDatasai.AutoIncrement = False
            colvarDatasai.IsNullable = True
            colvarDatasai.IsPrimaryKey = False
            colvarDatasai.IsForeignKey = False
            colvarDatasai.IsReadOnly = False
            schema.Columns.Add(colvarDatasai)

            Dim colvarDatainic As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDatainic.ColumnName = "DATAINIC"
            ' DATAINIC is a DateTime like DATATC and DATASAI, and each of the three has its own
            ' text partner declared right after them. The three pairs are not kept in step.
            colvarDatainic.DataType = DbType.DateTime
            colvarDatainic.MaxLength = 0
            colvarDatainic.AutoIncrement = False
            colvarDatainic.IsNullable = True
            colvarDatainic.IsPrimaryKey = False
            colvarDatainic.IsForeignKey = False
            colvarDatainic.IsReadOnly = False
            schema.Columns.Add(colvarDatainic)

            Dim colvarDatatc1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDatatc1.ColumnName = "DATATC1"
            colvarDatatc1.DataType = DbType.String
            colvarDatatc1.MaxLength = 10
            colvarDatatc1.AutoIncrement = False
            colvarDatatc1.IsNullable = True
            colvarDatatc1.IsPrimaryKey = False
            colvarDatatc1.IsForeignKey = False
            colvarDatatc1.IsReadOnly = False
            schema.Columns.Add(colvarDatatc1)

            Dim colvarDatasai1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDatasai1.ColumnName = "DATASAI1"
            colvarDatasai1.DataType = DbType.String
            colvarDatasai1.MaxLength = 10
            colvarDatasai1.AutoIncrement = False
            colvarDatasai1.IsNullable = True
            colvarDatasai1.IsPrimaryKey = False
            colvarDatasai1.IsForeignKey = False
            colvarDatasai1.IsReadOnly = False
            schema.Columns.Add(colvarDatasai1)

            Dim colvarDatainic1 As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDatainic1.ColumnName = "DATAINIC1"
            colvarDatainic1.DataType = DbType.String
            colvarDatainic1.MaxLength = 10
            colvarDatainic1.AutoIncrement = False
            colvarDatainic1.IsNullable = True
            colvarDatainic1.IsPrimaryKey = False
            colvarDatainic1.IsForeignKey = False
            colvarDatainic1.IsReadOnly = False
            schema.Columns.Add(colvarDatainic1)

            Dim colvarSituac As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' SITUAC is free text. Situacao, DescricaoSituacao, OndeSituacao and IDEscolaSituacao
            ' further down are separate columns, and none is filled from another here.
            colvarSituac.ColumnName = "SITUAC"
            colvarSituac.DataType = DbType.AnsiString
            colvarSituac.MaxLength = 255
            colvarSituac.AutoIncrement = False
            colvarSituac.IsNullable = True
            colvarSituac.IsPrimaryKey = False
            colvarSituac.IsForeignKey = False
            colvarSituac.IsReadOnly = False
            schema.Columns.Add(colvarSituac)

            Dim colvarObs As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarObs.ColumnName = "OBS"
            colvarObs.DataType = DbType.AnsiString
            ' 2147483647 is Int32.MaxValue (2^31 − 1). It marks OBS as text with no practical
            ' length limit, not as a column of that exact size.
            colvarObs.MaxLength = 2147483647
            colvarObs.AutoIncrement = False
            colvarObs.IsNullable = True
            colvarObs.IsPrimaryKey = False
            colvarObs.IsForeignKey = False
            colvarObs.IsReadOnly = False
            schema.Columns.Add(colvarObs)

            Dim colvarId_EstadoCivil As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarId_EstadoCivil.ColumnName = "ID_EstadoCivil"
            colvarId_EstadoCivil.DataType = DbType.Int32
            colvarId_EstadoCivil.MaxLength = 0
            colvarId_EstadoCivil.AutoIncrement = False
            colvarId_EstadoCivil.IsNullable = True
            colvarId_EstadoCivil.IsPrimaryKey = False
            colvarId_EstadoCivil.IsForeignKey = False
            colvarId_EstadoCivil.IsReadOnly = False
            schema.Columns.Add(colvarId_EstadoCivil)

            Dim colvarID_CodPostal As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' ID_CodPostal is an integer kept alongside the CODPOST text column; the two are
            ' independent, and writing one leaves the other as it was.
            colvarID_CodPostal.ColumnName = "ID_CodPostal"
            colvarID_CodPostal.DataType = DbType.Int32
            colvarID_CodPostal.MaxLength = 0
            colvarID_CodPostal.AutoIncrement = False
            colvarID_CodPostal.IsNullable = True
            colvarID_CodPostal.IsPrimaryKey = False
            colvarID_CodPostal.IsForeignKey = False
            colvarID_CodPostal.IsReadOnly = False
            schema.Columns.Add(colvarID_CodPostal)

            Dim colvarID_Arquivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' ID_Arquivo is an integer, ARQUIVO above is 10 characters of Unicode text, and
            ' NumArquivo below is 50 characters of AnsiString. All three are written
            ' independently.
            colvarID_Arquivo.ColumnName = "ID_Arquivo"
            colvarID_Arquivo.DataType = DbType.Int32
            colvarID_Arquivo.MaxLength = 0
            colvarID_Arquivo.AutoIncrement = False
            colvarID_Arquivo.IsNullable = True
            colvarID_Arquivo.IsPrimaryKey = False
            colvarID_Arquivo.IsForeignKey = False
            colvarID_Arquivo.IsReadOnly = False
            schema.Columns.Add(colvarID_Arquivo)

            Dim colvarID_FuncResponsavel As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarID_FuncResponsavel.ColumnName = "ID_FuncResponsavel"
            ' ID_FuncResponsavel is an Int32 like NUMPROC, but it is neither the key nor
            ' AutoIncrement. Its value comes only from what the record sets, and nothing here
            ' checks it against any NUMPROC.
            colvarID_FuncResponsavel.DataType = DbType.Int32
            colvarID_FuncResponsavel.MaxLength = 0
            colvarID_FuncResponsavel.AutoIncrement = False
            colvarID_FuncResponsavel.IsNullable = True
            colvarID_FuncResponsavel.IsPrimaryKey = False
            colvarID_FuncResponsavel.IsForeignKey = False
            colvarID_FuncResponsavel.IsReadOnly = False
            schema.Columns.Add(colvarID_FuncResponsavel)

            Dim colvarActivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarActivo.ColumnName = "Activo"
            ' The Boolean columns here are nullable, so each has three states: true, false and
            ' NULL. A reader that turns NULL into false merges two of them, and saving that value
            ' back replaces the NULL.
            colvarActivo.DataType = DbType.Boolean
            colvarActivo.MaxLength = 0
            colvarActivo.AutoIncrement = False
            colvarActivo.IsNullable = True
            colvarActivo.IsPrimaryKey = False
            colvarActivo.IsForeignKey = False
            colvarActivo.IsReadOnly = False
            schema.Columns.Add(colvarActivo)

            Dim colvarExtra As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarExtra.ColumnName = "Extra"
            ' Extra is Unicode text of at most 10 characters, not a flag. It sits between Boolean
            ' columns but takes any short text or NULL.
            colvarExtra.DataType = DbType.String
            colvarExtra.MaxLength = 10
            colvarExtra.AutoIncrement = False
            colvarExtra.IsNullable = True
            colvarExtra.IsPrimaryKey = False
            colvarExtra.IsForeignKey = False
            colvarExtra.IsReadOnly = False
            schema.Columns.Add(colvarExtra)

            Dim colvarPertenceEscola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' PertenceEscola, PertenceZona, Destacado and Requisitado are independent nullable
            ' flags; nothing here stops several from being true at once.
            colvarPertenceEscola.ColumnName = "PertenceEscola"
            colvarPertenceEscola.DataType = DbType.Boolean
            colvarPertenceEscola.MaxLength = 0
            colvarPertenceEscola.AutoIncrement = False
            colvarPertenceEscola.IsNullable = True
            colvarPertenceEscola.IsPrimaryKey = False
            colvarPertenceEscola.IsForeignKey = False
            colvarPertenceEscola.IsReadOnly = False
            schema.Columns.Add(colvarPertenceEscola)

            Dim colvarPertenceZona As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarPertenceZona.ColumnName = "PertenceZona"
            colvarPertenceZona.DataType = DbType.Boolean
            colvarPertenceZona.MaxLength = 0
            colvarPertenceZona.AutoIncrement = False
            colvarPertenceZona.IsNullable = True
            colvarPertenceZona.IsPrimaryKey = False
            colvarPertenceZona.IsForeignKey = False
            colvarPertenceZona.IsReadOnly = False
            schema.Columns.Add(colvarPertenceZona)

            Dim colvarDestacado As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDestacado.ColumnName = "Destacado"
            colvarDestacado.DataType = DbType.Boolean
            colvarDestacado.MaxLength = 0
            colvarDestacado.AutoIncrement = False
            colvarDestacado.IsNullable = True
            colvarDestacado.IsPrimaryKey = False
            colvarDestacado.IsForeignKey = False
            colvarDestacado.IsReadOnly = False
            schema.Columns.Add(colvarDestacado)

            Dim colvarRequisitado As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarRequisitado.ColumnName = "Requisitado"
            colvarRequisitado.DataType = DbType.Boolean
            colvarRequisitado.MaxLength = 0
            colvarRequisitado.AutoIncrement = False
            colvarRequisitado.IsNullable = True
            colvarRequisitado.IsPrimaryKey = False
            colvarRequisitado.IsForeignKey = False
            colvarRequisitado.IsReadOnly = False
            schema.Columns.Add(colvarRequisitado)

            Dim colvarOndeEscola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarOndeEscola.ColumnName = "OndeEscola"
            ' OndeEscola takes up to 255 non-Unicode characters of free text. It is not derived
            ' from the Escola integer or from PertenceEscola, and writing any of them leaves the
            ' others as they were.
            colvarOndeEscola.DataType = DbType.AnsiString
            colvarOndeEscola.MaxLength = 255
            colvarOndeEscola.AutoIncrement = False
            colvarOndeEscola.IsNullable = True
            colvarOndeEscola.IsPrimaryKey = False
            colvarOndeEscola.IsForeignKey = False
            colvarOndeEscola.IsReadOnly = False
            schema.Columns.Add(colvarOndeEscola)

            Dim colvarOndeSituacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarOndeSituacao.ColumnName = "OndeSituacao"
            ' OndeSituacao is free text of up to 255 characters, independent of the Situacao
            ' integer and the SITUAC text declared elsewhere in this map.
            colvarOndeSituacao.DataType = DbType.AnsiString
            colvarOndeSituacao.MaxLength = 255
            colvarOndeSituacao.AutoIncrement = False
            colvarOndeSituacao.IsNullable = True
            colvarOndeSituacao.IsPrimaryKey = False
            colvarOndeSituacao.IsForeignKey = False
            colvarOndeSituacao.IsReadOnly = False
            schema.Columns.Add(colvarOndeSituacao)

            Dim colvarDataConcProf As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDataConcProf.ColumnName = "DataConcProf"
            ' DataConcProf is a nullable DateTime with no text partner, unlike DATA_NAS and the
            ' other dates that have a "1" column.
            colvarDataConcProf.DataType = DbType.DateTime
            colvarDataConcProf.MaxLength = 0
            colvarDataConcProf.AutoIncrement = False
            colvarDataConcProf.IsNullable = True
            colvarDataConcProf.IsPrimaryKey = False
            colvarDataConcProf.IsForeignKey = False
            colvarDataConcProf.IsReadOnly = False
            schema.Columns.Add(colvarDataConcProf)

            Dim colvarIDEscalaoGrupo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarIDEscalaoGrupo.ColumnName = "IDEscalaoGrupo"
            colvarIDEscalaoGrupo.DataType = DbType.Int32
            colvarIDEscalaoGrupo.MaxLength = 0
            colvarIDEscalaoGrupo.AutoIncrement = False
            colvarIDEscalaoGrupo.IsNullable = True
            colvarIDEscalaoGrupo.IsPrimaryKey = False
            colvarIDEscalaoGrupo.IsForeignKey = False
            colvarIDEscalaoGrupo.IsReadOnly = False
            schema.Columns.Add(colvarIDEscalaoGrupo)

            Dim colvarDR As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDR.ColumnName = "DR"
            ' DR is 50 characters of text, and DataDR and ClassifDR just after it are a date and
            ' another 50-character text. The three are separate columns, written independently,
            ' with no rule here that one must be set when another is.
            colvarDR.DataType = DbType.AnsiString
            colvarDR.MaxLength = 50
            colvarDR.AutoIncrement = False
            colvarDR.IsNullable = True
            colvarDR.IsPrimaryKey = False
            colvarDR.IsForeignKey = False
            colvarDR.IsReadOnly = False
            schema.Columns.Add(colvarDR)

            Dim colvarDataDR As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDataDR.ColumnName = "DataDR"
            colvarDataDR.DataType = DbType.DateTime
            colvarDataDR.MaxLength = 0
            colvarDataDR.AutoIncrement = False
            colvarDataDR.IsNullable = True
            colvarDataDR.IsPrimaryKey = False
            colvarDataDR.IsForeignKey = False
            colvarDataDR.IsReadOnly = False
            schema.Columns.Add(colvarDataDR)

            Dim colvarClassifDR As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarClassifDR.ColumnName = "ClassifDR"
            colvarClassifDR.DataType = DbType.AnsiString
            colvarClassifDR.MaxLength = 50
            colvarClassifDR.AutoIncrement = False
            colvarClassifDR.IsNullable = True
            colvarClassifDR.IsPrimaryKey = False
            colvarClassifDR.IsForeignKey = False
            colvarClassifDR.IsReadOnly = False
            schema.Columns.Add(colvarClassifDR)

            Dim colvarProcessoTransferido As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarProcessoTransferido.ColumnName = "ProcessoTransferido"
            ' ProcessoTransferido is text of up to 255 characters rather than a Boolean, so no
            ' yes-or-no value is enforced. Any text or NULL is accepted.
            colvarProcessoTransferido.DataType = DbType.AnsiString
            colvarProcessoTransferido.MaxLength = 255
            colvarProcessoTransferido.AutoIncrement = False
            colvarProcessoTransferido.IsNullable = True
            colvarProcessoTransferido.IsPrimaryKey = False
            colvarProcessoTransferido.IsForeignKey = False
            colvarProcessoTransferido.IsReadOnly = False
            schema.Columns.Add(colvarProcessoTransferido)

            Dim colvarExoneracaoDR As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarExoneracaoDR.ColumnName = "ExoneracaoDR"
            ' ExoneracaoDR is text and Exoneracao below is a date. Writing one leaves the other
            ' unchanged, so a row can hold either without the other.
            colvarExoneracaoDR.DataType = DbType.AnsiString
            colvarExoneracaoDR.MaxLength = 255
            colvarExoneracaoDR.AutoIncrement = False
            colvarExoneracaoDR.IsNullable = True
            colvarExoneracaoDR.IsPrimaryKey = False
            colvarExoneracaoDR.IsForeignKey = False
            colvarExoneracaoDR.IsReadOnly = False
            schema.Columns.Add(colvarExoneracaoDR)

            Dim colvarExoneracao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarExoneracao.ColumnName = "Exoneracao"
            colvarExoneracao.DataType = DbType.DateTime
            colvarExoneracao.MaxLength = 0
            colvarExoneracao.AutoIncrement = False
            colvarExoneracao.IsNullable = True
            colvarExoneracao.IsPrimaryKey = False
            colvarExoneracao.IsForeignKey = False
            colvarExoneracao.IsReadOnly = False
            schema.Columns.Add(colvarExoneracao)

            Dim colvarAposentacaoDR As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarAposentacaoDR.ColumnName = "AposentacaoDR"
            ' AposentacaoDR is text and AposentacaoData below is a date, a split like the one
            ' between ExoneracaoDR and Exoneracao. The map does not keep the pair in step.
            colvarAposentacaoDR.DataType = DbType.AnsiString
            colvarAposentacaoDR.MaxLength = 255
            colvarAposentacaoDR.AutoIncrement = False
            colvarAposentacaoDR.IsNullable = True
            colvarAposentacaoDR.IsPrimaryKey = False
            colvarAposentacaoDR.IsForeignKey = False
            colvarAposentacaoDR.IsReadOnly = False
            schema.Columns.Add(colvarAposentacaoDR)

            Dim colvarAposentacaoData As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarAposentacaoData.ColumnName = "AposentacaoData"
            colvarAposentacaoData.DataType = DbType.DateTime
            colvarAposentacaoData.MaxLength = 0
            colvarAposentacaoData.AutoIncrement = False
            colvarAposentacaoData.IsNullable = True
            colvarAposentacaoData.IsPrimaryKey = False
            colvarAposentacaoData.IsForeignKey = False
            colvarAposentacaoData.IsReadOnly = False
            schema.Columns.Add(colvarAposentacaoData)

            Dim colvarLimiteIdade As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarLimiteIdade.ColumnName = "LimiteIdade"
            ' LimiteIdade is a stored date, not computed here from DATA_NAS. Changing DATA_NAS
            ' leaves LimiteIdade as it was until code writes it too.
            colvarLimiteIdade.DataType = DbType.DateTime
            colvarLimiteIdade.MaxLength = 0
            colvarLimiteIdade.AutoIncrement = False
            colvarLimiteIdade.IsNullable = True
            colvarLimiteIdade.IsPrimaryKey = False
            colvarLimiteIdade.IsForeignKey = False
            colvarLimiteIdade.IsReadOnly = False
            schema.Columns.Add(colvarLimiteIdade)

            Dim colvarFalecimento As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFalecimento.ColumnName = "Falecimento"
            ' Falecimento is a nullable DateTime. Nothing in this map changes Activo or any other
            ' column when it is set.
            colvarFalecimento.DataType = DbType.DateTime
            colvarFalecimento.MaxLength = 0
            colvarFalecimento.AutoIncrement = False
            colvarFalecimento.IsNullable = True
            colvarFalecimento.IsPrimaryKey = False
            colvarFalecimento.IsForeignKey = False
            colvarFalecimento.IsReadOnly = False
            schema.Columns.Add(colvarFalecimento)

            Dim colvarSegurancaSocial As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSegurancaSocial.ColumnName = "SegurancaSocial"
            ' SegurancaSocial is 50 characters of non-Unicode text. It is separate from the
            ' DescontaSS flag and the TaxaSS rate, and none of the three is filled from another
            ' here.
            colvarSegurancaSocial.DataType = DbType.AnsiString
            colvarSegurancaSocial.MaxLength = 50
            colvarSegurancaSocial.AutoIncrement = False
            colvarSegurancaSocial.IsNullable = True
            colvarSegurancaSocial.IsPrimaryKey = False
            colvarSegurancaSocial.IsForeignKey = False
            colvarSegurancaSocial.IsReadOnly = False
            schema.Columns.Add(colvarSegurancaSocial)

            Dim colvarTipoContrato As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTipoContrato.ColumnName = "TipoContrato"
            ' TipoContrato is 50 characters of free text, while InicioContrato and TermoContrato
            ' further down are dates. Nothing here requires a type when either date is set.
            colvarTipoContrato.DataType = DbType.AnsiString
            colvarTipoContrato.MaxLength = 50
            colvarTipoContrato.AutoIncrement = False
            colvarTipoContrato.IsNullable = True
            colvarTipoContrato.IsPrimaryKey = False
            colvarTipoContrato.IsForeignKey = False
            colvarTipoContrato.IsReadOnly = False
            schema.Columns.Add(colvarTipoContrato)

            Dim colvarIDGrauAcademico As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' IDGrauAcademico is an integer, separate from the HABILIT text column above. Writing
            ' one leaves the other unchanged.
            colvarIDGrauAcademico.ColumnName = "IDGrauAcademico"
            colvarIDGrauAcademico.DataType = DbType.Int32
            colvarIDGrauAcademico.MaxLength = 0
            colvarIDGrauAcademico.AutoIncrement = False
            colvarIDGrauAcademico.IsNullable = True
            colvarIDGrauAcademico.IsPrimaryKey = False
            colvarIDGrauAcademico.IsForeignKey = False
            colvarIDGrauAcademico.IsReadOnly = False
            schema.Columns.Add(colvarIDGrauAcademico)

            Dim colvarVinculo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVinculo.ColumnName = "Vinculo"
            colvarVinculo.DataType = DbType.Int32
            colvarVinculo.MaxLength = 0
            colvarVinculo.AutoIncrement = False
            colvarVinculo.IsNullable = True
            colvarVinculo.IsPrimaryKey = False
            colvarVinculo.IsForeignKey = False
            colvarVinculo.IsReadOnly = False
            schema.Columns.Add(colvarVinculo)

            Dim colvarDeleted As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' SubSonic reserves the column name Deleted for logical deletion. With this column
            ' present, a delete through the record marks the row instead of removing it, so
            ' renaming or dropping the column changes what a delete on this table does.
            colvarDeleted.ColumnName = "Deleted"
            ' Because Deleted is a nullable Boolean, a row can hold NULL there. In SQL, a
            ' condition Deleted = 0 is unknown for NULL, so a filter written that way excludes
            ' rows with NULL as well as rows marked true.
            colvarDeleted.DataType = DbType.Boolean
            colvarDeleted.MaxLength = 0
            colvarDeleted.AutoIncrement = False
            colvarDeleted.IsNullable = True
            colvarDeleted.IsPrimaryKey = False
            colvarDeleted.IsForeignKey = False
            colvarDeleted.IsReadOnly = False
            schema.Columns.Add(colvarDeleted)

            Dim colvarDataEntradaEscola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDataEntradaEscola.ColumnName = "DataEntradaEscola"
            ' DataEntradaEscola is a date kept apart from the Escola integer. Changing Escola does
            ' not update this date.
            colvarDataEntradaEscola.DataType = DbType.DateTime
            colvarDataEntradaEscola.MaxLength = 0
            colvarDataEntradaEscola.AutoIncrement = False
            colvarDataEntradaEscola.IsNullable = True
            colvarDataEntradaEscola.IsPrimaryKey = False
            colvarDataEntradaEscola.IsForeignKey = False
            colvarDataEntradaEscola.IsReadOnly = False
            schema.Columns.Add(colvarDataEntradaEscola)

            Dim colvarNacionalidade As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Nacionalidade, Distrito, Concelho and Freguesia are stored as integers, not names,
            ' and none is marked as a foreign key.
            colvarNacionalidade.ColumnName = "Nacionalidade"
            colvarNacionalidade.DataType = DbType.Int32
            colvarNacionalidade.MaxLength = 0
            colvarNacionalidade.AutoIncrement = False
            colvarNacionalidade.IsNullable = True
            colvarNacionalidade.IsPrimaryKey = False
            colvarNacionalidade.IsForeignKey = False
            colvarNacionalidade.IsReadOnly = False
            schema.Columns.Add(colvarNacionalidade)

            Dim colvarDistrito As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDistrito.ColumnName = "Distrito"
            colvarDistrito.DataType = DbType.Int32
            colvarDistrito.MaxLength = 0
            colvarDistrito.AutoIncrement = False
            colvarDistrito.IsNullable = True
            colvarDistrito.IsPrimaryKey = False
            colvarDistrito.IsForeignKey = False
            colvarDistrito.IsReadOnly = False
            schema.Columns.Add(colvarDistrito)

            Dim colvarConcelho As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarConcelho.ColumnName = "Concelho"
            colvarConcelho.DataType = DbType.Int32
            colvarConcelho.MaxLength = 0
            colvarConcelho.AutoIncrement = False
            colvarConcelho.IsNullable = True
            colvarConcelho.IsPrimaryKey = False
            colvarConcelho.IsForeignKey = False
            colvarConcelho.IsReadOnly = False
            schema.Columns.Add(colvarConcelho)

            Dim colvarFreguesia As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarFreguesia.ColumnName = "Freguesia"
            colvarFreguesia.DataType = DbType.Int32
            colvarFreguesia.MaxLength = 0
            colvarFreguesia.AutoIncrement = False
            colvarFreguesia.IsNullable = True
            colvarFreguesia.IsPrimaryKey = False
            colvarFreguesia.IsForeignKey = False
            colvarFreguesia.IsReadOnly = False
            schema.Columns.Add(colvarFreguesia)

            Dim colvarProvimento As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarProvimento.ColumnName = "Provimento"
            colvarProvimento.DataType = DbType.Int32
            colvarProvimento.MaxLength = 0
            colvarProvimento.AutoIncrement = False
            colvarProvimento.IsNullable = True
            colvarProvimento.IsPrimaryKey = False
            colvarProvimento.IsForeignKey = False
            colvarProvimento.IsReadOnly = False
            schema.Columns.Add(colvarProvimento)

            Dim colvarEscola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' Escola is an integer, separate from the OndeEscola text column above.
            colvarEscola.ColumnName = "Escola"
            colvarEscola.DataType = DbType.Int32
            colvarEscola.MaxLength = 0
            colvarEscola.AutoIncrement = False
            colvarEscola.IsNullable = True
            colvarEscola.IsPrimaryKey = False
            colvarEscola.IsForeignKey = False
            colvarEscola.IsReadOnly = False
            schema.Columns.Add(colvarEscola)

            Dim colvarSituacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSituacao.ColumnName = "Situacao"
            colvarSituacao.DataType = DbType.Int32
            colvarSituacao.MaxLength = 0
            colvarSituacao.AutoIncrement = False
            colvarSituacao.IsNullable = True
            colvarSituacao.IsPrimaryKey = False
            colvarSituacao.IsForeignKey = False
            colvarSituacao.IsReadOnly = False
            schema.Columns.Add(colvarSituacao)

            Dim colvarDescricaoSituacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDescricaoSituacao.ColumnName = "DescricaoSituacao"
            colvarDescricaoSituacao.DataType = DbType.AnsiString
            colvarDescricaoSituacao.MaxLength = 255
            colvarDescricaoSituacao.AutoIncrement = False
            colvarDescricaoSituacao.IsNullable = True
            colvarDescricaoSituacao.IsPrimaryKey = False
            colvarDescricaoSituacao.IsForeignKey = False
            colvarDescricaoSituacao.IsReadOnly = False
            schema.Columns.Add(colvarDescricaoSituacao)

            Dim colvarSubstituicaoTemporaria As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarSubstituicaoTemporaria.ColumnName = "SubstituicaoTemporaria"
            ' SubstituicaoTemporaria is a nullable Boolean. It is not linked to InicioContrato,
            ' TermoContrato or any other column in this map.
            colvarSubstituicaoTemporaria.DataType = DbType.Boolean
            colvarSubstituicaoTemporaria.MaxLength = 0
            colvarSubstituicaoTemporaria.AutoIncrement = False
            colvarSubstituicaoTemporaria.IsNullable = True
            colvarSubstituicaoTemporaria.IsPrimaryKey = False
            colvarSubstituicaoTemporaria.IsForeignKey = False
            colvarSubstituicaoTemporaria.IsReadOnly = False
            schema.Columns.Add(colvarSubstituicaoTemporaria)

            Dim colvarAcumulacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarAcumulacao.ColumnName = "Acumulacao"
            ' Acumulacao is free text of up to 255 characters, not a Boolean, so it can hold any
            ' description or NULL.
            colvarAcumulacao.DataType = DbType.AnsiString
            colvarAcumulacao.MaxLength = 255
            colvarAcumulacao.AutoIncrement = False
            colvarAcumulacao.IsNullable = True
            colvarAcumulacao.IsPrimaryKey = False
            colvarAcumulacao.IsForeignKey = False
            colvarAcumulacao.IsReadOnly = False
            schema.Columns.Add(colvarAcumulacao)

            Dim colvarApoioEducativo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarApoioEducativo.ColumnName = "ApoioEducativo"
            ' ApoioEducativo is a flag, while ApoioPre through ApoioSec further down are separate
            ' counts. Nothing here keeps them consistent, so the flag can be false while a count
            ' is non-zero.
            colvarApoioEducativo.DataType = DbType.Boolean
            colvarApoioEducativo.MaxLength = 0
            colvarApoioEducativo.AutoIncrement = False
            colvarApoioEducativo.IsNullable = True
            colvarApoioEducativo.IsPrimaryKey = False
            colvarApoioEducativo.IsForeignKey = False
            colvarApoioEducativo.IsReadOnly = False
            schema.Columns.Add(colvarApoioEducativo)

            Dim colvarHorasLectivas As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHorasLectivas.ColumnName = "HorasLectivas"
            ' HorasLectivas and HorasNLectivas are Int32, so only whole numbers can be stored; a
            ' value of 1.5 has no exact place in either.
            colvarHorasLectivas.DataType = DbType.Int32
            colvarHorasLectivas.MaxLength = 0
            colvarHorasLectivas.AutoIncrement = False
            colvarHorasLectivas.IsNullable = True
            colvarHorasLectivas.IsPrimaryKey = False
            colvarHorasLectivas.IsForeignKey = False
            colvarHorasLectivas.IsReadOnly = False
            schema.Columns.Add(colvarHorasLectivas)


            Dim colvarHorasNLectivas As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarHorasNLectivas.ColumnName = "HorasNLectivas"
            ' No total of HorasLectivas and HorasNLectivas is stored. In SQL, adding the two for
            ' one row gives NULL if either is NULL: 20 + NULL is NULL, not 20.
            colvarHorasNLectivas.DataType = DbType.Int32
            colvarHorasNLectivas.MaxLength = 0
            colvarHorasNLectivas.AutoIncrement = False
            colvarHorasNLectivas.IsNullable = True
            colvarHorasNLectivas.IsPrimaryKey = False
            colvarHorasNLectivas.IsForeignKey = False
            colvarHorasNLectivas.IsReadOnly = False
            schema.Columns.Add(colvarHorasNLectivas)

            Dim colvarIDEscolaSituacao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarIDEscolaSituacao.ColumnName = "IDEscolaSituacao"
            colvarIDEscolaSituacao.DataType = DbType.Int32
            colvarIDEscolaSituacao.MaxLength = 0
            colvarIDEscolaSituacao.AutoIncrement = False
            colvarIDEscolaSituacao.IsNullable = True
            colvarIDEscolaSituacao.IsPrimaryKey = False
            colvarIDEscolaSituacao.IsForeignKey = False
            colvarIDEscolaSituacao.IsReadOnly = False
            schema.Columns.Add(colvarIDEscolaSituacao)

            Dim colvarDescontaSS As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarDescontaSS.ColumnName = "DescontaSS"
            ' DescontaSS is independent of TaxaSS, so a rate can be stored while DescontaSS is
            ' false or NULL, and the reverse.
            colvarDescontaSS.DataType = DbType.Boolean
            colvarDescontaSS.MaxLength = 0
            colvarDescontaSS.AutoIncrement = False
            colvarDescontaSS.IsNullable = True
            colvarDescontaSS.IsPrimaryKey = False
            colvarDescontaSS.IsForeignKey = False
            colvarDescontaSS.IsReadOnly = False
            schema.Columns.Add(colvarDescontaSS)

            Dim colvarTaxaSS As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' TaxaSS and TaxaSSAntiga are whole numbers, while TAXAIRS above is a Double; a value
            ' with a fractional part fits only TAXAIRS.
            colvarTaxaSS.ColumnName = "TaxaSS"
            colvarTaxaSS.DataType = DbType.Int32
            colvarTaxaSS.MaxLength = 0
            colvarTaxaSS.AutoIncrement = False
            colvarTaxaSS.IsNullable = True
            colvarTaxaSS.IsPrimaryKey = False
            colvarTaxaSS.IsForeignKey = False
            colvarTaxaSS.IsReadOnly = False
            schema.Columns.Add(colvarTaxaSS)

            Dim colvarBIVitalicio As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarBIVitalicio.ColumnName = "BIVitalicio"
            ' BIVitalicio is a nullable Boolean, not linked to DATA_VAL or DATA_VAL1. A row can
            ' hold it as true and still have a date in either of those columns.
            colvarBIVitalicio.DataType = DbType.Boolean
            colvarBIVitalicio.MaxLength = 0
            colvarBIVitalicio.AutoIncrement = False
            colvarBIVitalicio.IsNullable = True
            colvarBIVitalicio.IsPrimaryKey = False
            colvarBIVitalicio.IsForeignKey = False
            colvarBIVitalicio.IsReadOnly = False
            schema.Columns.Add(colvarBIVitalicio)

            Dim colvarTipoCarreira As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTipoCarreira.ColumnName = "TipoCarreira"
            ' TipoCarreira is a nullable integer with no foreign key declared. Any Int32 value or
            ' NULL is accepted here.
            colvarTipoCarreira.DataType = DbType.Int32
            colvarTipoCarreira.MaxLength = 0
            colvarTipoCarreira.AutoIncrement = False
            colvarTipoCarreira.IsNullable = True
            colvarTipoCarreira.IsPrimaryKey = False
            colvarTipoCarreira.IsForeignKey = False
            colvarTipoCarreira.IsReadOnly = False
            schema.Columns.Add(colvarTipoCarreira)

            Dim colvarAbonadoNestaEscola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarAbonadoNestaEscola.ColumnName = "AbonadoNestaEscola"
            ' AbonadoNestaEscola is a Boolean, separate from the ABONOS Double. Neither is set
            ' from the other.
            colvarAbonadoNestaEscola.DataType = DbType.Boolean
            colvarAbonadoNestaEscola.MaxLength = 0
            colvarAbonadoNestaEscola.AutoIncrement = False
            colvarAbonadoNestaEscola.IsNullable = True
            colvarAbonadoNestaEscola.IsPrimaryKey = False
            colvarAbonadoNestaEscola.IsForeignKey = False
            colvarAbonadoNestaEscola.IsReadOnly = False
            schema.Columns.Add(colvarAbonadoNestaEscola)

            Dim colvarTipoVencEscaloes As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTipoVencEscaloes.ColumnName = "TipoVencEscaloes"
            ' TipoVencEscaloes is a plain nullable integer, and nothing here ties it to ESCALAO,
            ' ESCALAO_SF or IDEscalaoGrupo.
            colvarTipoVencEscaloes.DataType = DbType.Int32
            colvarTipoVencEscaloes.MaxLength = 0
            colvarTipoVencEscaloes.AutoIncrement = False
            colvarTipoVencEscaloes.IsNullable = True
            colvarTipoVencEscaloes.IsPrimaryKey = False
            colvarTipoVencEscaloes.IsForeignKey = False
            colvarTipoVencEscaloes.IsReadOnly = False
            schema.Columns.Add(colvarTipoVencEscaloes)

            Dim colvarNumArquivo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumArquivo.ColumnName = "NumArquivo"
            colvarNumArquivo.DataType = DbType.AnsiString
            colvarNumArquivo.MaxLength = 50
            colvarNumArquivo.AutoIncrement = False
            colvarNumArquivo.IsNullable = True
            colvarNumArquivo.IsPrimaryKey = False
            colvarNumArquivo.IsForeignKey = False
            colvarNumArquivo.IsReadOnly = False
            schema.Columns.Add(colvarNumArquivo)

            Dim colvarSegundoVinculo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' SegundoVinculo is a separate integer from Vinculo, and nothing here stops both from
            ' holding the same value.
            colvarSegundoVinculo.ColumnName = "SegundoVinculo"
            colvarSegundoVinculo.DataType = DbType.Int32
            colvarSegundoVinculo.MaxLength = 0
            colvarSegundoVinculo.AutoIncrement = False
            colvarSegundoVinculo.IsNullable = True
            colvarSegundoVinculo.IsPrimaryKey = False
            colvarSegundoVinculo.IsForeignKey = False
            colvarSegundoVinculo.IsReadOnly = False
            schema.Columns.Add(colvarSegundoVinculo)

            Dim colvarCLPre As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCLPre.ColumnName = "CLPre"
            colvarCLPre.DataType = DbType.Int32
            colvarCLPre.MaxLength = 0
            colvarCLPre.AutoIncrement = False
            colvarCLPre.IsNullable = True
            colvarCLPre.IsPrimaryKey = False
            colvarCLPre.IsForeignKey = False
            colvarCLPre.IsReadOnly = False
            schema.Columns.Add(colvarCLPre)

            Dim colvarCL1Ciclo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' CLPre through CLSec, and ApoioPre through ApoioSec, are separate nullable integers.
            ' The map keeps no total across them, so a sum over them must handle NULLs.
            colvarCL1Ciclo.ColumnName = "CL1Ciclo"
            colvarCL1Ciclo.DataType = DbType.Int32
            colvarCL1Ciclo.MaxLength = 0
            colvarCL1Ciclo.AutoIncrement = False
            colvarCL1Ciclo.IsNullable = True
            colvarCL1Ciclo.IsPrimaryKey = False
            colvarCL1Ciclo.IsForeignKey = False
            colvarCL1Ciclo.IsReadOnly = False
            schema.Columns.Add(colvarCL1Ciclo)

            Dim colvarCL2Ciclo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCL2Ciclo.ColumnName = "CL2Ciclo"
            ' A worked case for these nullable counts: with CLPre 3, CL1Ciclo NULL and CL2Ciclo 2,
            ' the SQL expression CLPre + CL1Ciclo + CL2Ciclo is NULL. An aggregate SUM over a
            ' column across rows skips NULLs instead.
            colvarCL2Ciclo.DataType = DbType.Int32
            colvarCL2Ciclo.MaxLength = 0
            colvarCL2Ciclo.AutoIncrement = False
            colvarCL2Ciclo.IsNullable = True
            colvarCL2Ciclo.IsPrimaryKey = False
            colvarCL2Ciclo.IsForeignKey = False
            colvarCL2Ciclo.IsReadOnly = False
            schema.Columns.Add(colvarCL2Ciclo)

            Dim colvarCL3Ciclo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCL3Ciclo.ColumnName = "CL3Ciclo"
            colvarCL3Ciclo.DataType = DbType.Int32
            colvarCL3Ciclo.MaxLength = 0
            colvarCL3Ciclo.AutoIncrement = False
            colvarCL3Ciclo.IsNullable = True
            colvarCL3Ciclo.IsPrimaryKey = False
            colvarCL3Ciclo.IsForeignKey = False
            colvarCL3Ciclo.IsReadOnly = False
            schema.Columns.Add(colvarCL3Ciclo)

            Dim colvarCLSec As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarCLSec.ColumnName = "CLSec"
            colvarCLSec.DataType = DbType.Int32
            colvarCLSec.MaxLength = 0
            colvarCLSec.AutoIncrement = False
            colvarCLSec.IsNullable = True
            colvarCLSec.IsPrimaryKey = False
            colvarCLSec.IsForeignKey = False
            colvarCLSec.IsReadOnly = False
            schema.Columns.Add(colvarCLSec)

            Dim colvarTipoADSE As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' TipoADSE is an integer separate from the NUMEROADSE text column.
            colvarTipoADSE.ColumnName = "TipoADSE"
            colvarTipoADSE.DataType = DbType.Int32
            colvarTipoADSE.MaxLength = 0
            colvarTipoADSE.AutoIncrement = False
            colvarTipoADSE.IsNullable = True
            colvarTipoADSE.IsPrimaryKey = False
            colvarTipoADSE.IsForeignKey = False
            colvarTipoADSE.IsReadOnly = False
            schema.Columns.Add(colvarTipoADSE)

            Dim colvarApoioPre As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarApoioPre.ColumnName = "ApoioPre"
            colvarApoioPre.DataType = DbType.Int32
            colvarApoioPre.MaxLength = 0
            colvarApoioPre.AutoIncrement = False
            colvarApoioPre.IsNullable = True
            colvarApoioPre.IsPrimaryKey = False
            colvarApoioPre.IsForeignKey = False
            colvarApoioPre.IsReadOnly = False
            schema.Columns.Add(colvarApoioPre)

            Dim colvarApoio1Ciclo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarApoio1Ciclo.ColumnName = "Apoio1Ciclo"
            colvarApoio1Ciclo.DataType = DbType.Int32
            colvarApoio1Ciclo.MaxLength = 0
            colvarApoio1Ciclo.AutoIncrement = False
            colvarApoio1Ciclo.IsNullable = True
            colvarApoio1Ciclo.IsPrimaryKey = False
            colvarApoio1Ciclo.IsForeignKey = False
            colvarApoio1Ciclo.IsReadOnly = False
            schema.Columns.Add(colvarApoio1Ciclo)

            Dim colvarApoio2Ciclo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarApoio2Ciclo.ColumnName = "Apoio2Ciclo"
            colvarApoio2Ciclo.DataType = DbType.Int32
            colvarApoio2Ciclo.MaxLength = 0
            colvarApoio2Ciclo.AutoIncrement = False
            colvarApoio2Ciclo.IsNullable = True
            colvarApoio2Ciclo.IsPrimaryKey = False
            colvarApoio2Ciclo.IsForeignKey = False
            colvarApoio2Ciclo.IsReadOnly = False
            schema.Columns.Add(colvarApoio2Ciclo)

            Dim colvarApoio3Ciclo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarApoio3Ciclo.ColumnName = "Apoio3Ciclo"
            colvarApoio3Ciclo.DataType = DbType.Int32
            colvarApoio3Ciclo.MaxLength = 0
            colvarApoio3Ciclo.AutoIncrement = False
            colvarApoio3Ciclo.IsNullable = True
            colvarApoio3Ciclo.IsPrimaryKey = False
            colvarApoio3Ciclo.IsForeignKey = False
            colvarApoio3Ciclo.IsReadOnly = False
            schema.Columns.Add(colvarApoio3Ciclo)

            Dim colvarApoioSec As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarApoioSec.ColumnName = "ApoioSec"
            colvarApoioSec.DataType = DbType.Int32
            colvarApoioSec.MaxLength = 0
            colvarApoioSec.AutoIncrement = False
            colvarApoioSec.IsNullable = True
            colvarApoioSec.IsPrimaryKey = False
            colvarApoioSec.IsForeignKey = False
            colvarApoioSec.IsReadOnly = False
            schema.Columns.Add(colvarApoioSec)

            Dim colvarInicioContrato As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarInicioContrato.ColumnName = "InicioContrato"
            ' InicioContrato is a nullable DateTime. A NULL start is stored as NULL, not as any
            ' default date.
            colvarInicioContrato.DataType = DbType.DateTime
            colvarInicioContrato.MaxLength = 0
            colvarInicioContrato.AutoIncrement = False
            colvarInicioContrato.IsNullable = True
            colvarInicioContrato.IsPrimaryKey = False
            colvarInicioContrato.IsForeignKey = False
            colvarInicioContrato.IsReadOnly = False
            schema.Columns.Add(colvarInicioContrato)

            ' The date columns accept NULL, and this map enforces no order between them; nothing
            ' here requires TermoContrato to fall after InicioContrato.
            Dim colvarTermoContrato As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTermoContrato.ColumnName = "TermoContrato"
            colvarTermoContrato.DataType = DbType.DateTime
            colvarTermoContrato.MaxLength = 0
            colvarTermoContrato.AutoIncrement = False
            colvarTermoContrato.IsNullable = True
            colvarTermoContrato.IsPrimaryKey = False
            colvarTermoContrato.IsForeignKey = False
            colvarTermoContrato.IsReadOnly = False
            schema.Columns.Add(colvarTermoContrato)

            Dim colvarCodProvimentoME As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            ' CodProvimentoME is text, while Provimento above is an integer; the two are not
            ' linked.
            colvarCodProvimentoME.ColumnName = "CodProvimentoME"
            colvarCodProvimentoME.DataType = DbType.AnsiString
            colvarCodProvimentoME.MaxLength = 50
            colvarCodProvimentoME.AutoIncrement = False
            colvarCodProvimentoME.IsNullable = True
            colvarCodProvimentoME.IsPrimaryKey = False
            colvarCodProvimentoME.IsForeignKey = False
            colvarCodProvimentoME.IsReadOnly = False
            schema.Columns.Add(colvarCodProvimentoME)

            Dim colvarIDNovaCategoriaME As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarIDNovaCategoriaME.ColumnName = "IDNovaCategoriaME"
            colvarIDNovaCategoriaME.DataType = DbType.Int32
            colvarIDNovaCategoriaME.MaxLength = 0
            colvarIDNovaCategoriaME.AutoIncrement = False
            colvarIDNovaCategoriaME.IsNullable = True
            colvarIDNovaCategoriaME.IsPrimaryKey = False
            colvarIDNovaCategoriaME.IsForeignKey = False
            colvarIDNovaCategoriaME.IsReadOnly = False
            schema.Columns.Add(colvarIDNovaCategoriaME)

            Dim colvarVencBaseNovaCategoriaME As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVencBaseNovaCategoriaME.ColumnName = "VencBaseNovaCategoriaME"
            ' VencBaseNovaCategoriaME is a Double, so values are binary floating point: 0.1 plus
            ' 0.2 gives 0.30000000000000004, and sums over many rows can differ in the last
            ' digits.
            colvarVencBaseNovaCategoriaME.DataType = DbType.Double
            colvarVencBaseNovaCategoriaME.MaxLength = 0
            colvarVencBaseNovaCategoriaME.AutoIncrement = False
            colvarVencBaseNovaCategoriaME.IsNullable = True
            colvarVencBaseNovaCategoriaME.IsPrimaryKey = False
            colvarVencBaseNovaCategoriaME.IsForeignKey = False
            colvarVencBaseNovaCategoriaME.IsReadOnly = False
            schema.Columns.Add(colvarVencBaseNovaCategoriaME)

            Dim colvarTaxaSSAntiga As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTaxaSSAntiga.ColumnName = "TaxaSSAntiga"
            ' TaxaSSAntiga is a separate column, so writing TaxaSS does not change it, and no
            ' value moves from one to the other here.
            colvarTaxaSSAntiga.DataType = DbType.Int32
            colvarTaxaSSAntiga.MaxLength = 0
            colvarTaxaSSAntiga.AutoIncrement = False
            colvarTaxaSSAntiga.IsNullable = True
            colvarTaxaSSAntiga.IsPrimaryKey = False
            colvarTaxaSSAntiga.IsForeignKey = False
            colvarTaxaSSAntiga.IsReadOnly = False
            schema.Columns.Add(colvarTaxaSSAntiga)

            Dim colvarTipoIdentificacao_ME As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarTipoIdentificacao_ME.ColumnName = "TipoIdentificacao_ME"
            ' TipoIdentificacao_ME is an integer kept apart from the NumeroIdentificacao_ME text
            ' just below. Nothing here requires both to be set together.
            colvarTipoIdentificacao_ME.DataType = DbType.Int32
            colvarTipoIdentificacao_ME.MaxLength = 0
            colvarTipoIdentificacao_ME.AutoIncrement = False
            colvarTipoIdentificacao_ME.IsNullable = True
            colvarTipoIdentificacao_ME.IsPrimaryKey = False
            colvarTipoIdentificacao_ME.IsForeignKey = False
            colvarTipoIdentificacao_ME.IsReadOnly = False
            schema.Columns.Add(colvarTipoIdentificacao_ME)

            ' NumeroIdentificacao_ME is text of up to 50 characters, so unlike the Double
            ' NUMERO_BI it keeps leading zeros and letters.
            Dim colvarNumeroIdentificacao_ME As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarNumeroIdentificacao_ME.ColumnName = "NumeroIdentificacao_ME"
            colvarNumeroIdentificacao_ME.DataType = DbType.AnsiString
            colvarNumeroIdentificacao_ME.MaxLength = 50
            colvarNumeroIdentificacao_ME.AutoIncrement = False
            colvarNumeroIdentificacao_ME.IsNullable = True
            colvarNumeroIdentificacao_ME.IsPrimaryKey = False
            colvarNumeroIdentificacao_ME.IsForeignKey = False
            colvarNumeroIdentificacao_ME.IsReadOnly = False
            schema.Columns.Add(colvarNumeroIdentificacao_ME)

            Dim colvarVencimentoPOPH As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
            colvarVencimentoPOPH.ColumnName = "VencimentoPOPH"
            colvarVencimentoPOPH.DataType = DbType.Boolean
            colvarVencimentoPOPH.MaxLength = 0
            colvarVencimentoPOPH.AutoIncrement = False
            colvarVencimentoPOPH.IsNullable = True
            colvarVencimentoPOPH.IsPrimaryKey = False
            colvarVencimentoPOPH.IsForeignKey = False
            colvarVencimentoPOPH.IsReadOnly = False
            ' VencimentoPOPH is the last column added. A new column's block belongs here, before
            ' the schema is assigned to BaseSchema and registered with the provider, so that it is
            ' part of the map from its first use.
            schema.Columns.Add(colvarVencimentoPOPH)

            ' The schema is handed to BaseSchema only after every column has been added, so
            ' nothing read through BaseSchema sees a partly filled map from this method.
            BaseSchema = schema
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProviderGestRec").AddSchema("Pessoal", schema)
        End If
    End Sub

#End Region

End Class
End Namespace
