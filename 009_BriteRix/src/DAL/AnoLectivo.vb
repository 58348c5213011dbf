Option Strict Off
Option Explicit On 

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL

	'''<summary>
	''' This is an ActiveRecord class which wraps the D_AnoLectivo table.
	'''</summary>
	<Serializable()> _
	Public Class AnoLectivo
        Inherits ActiveRecord(Of AnoLectivo)

#Region ".ctors and Default Settings"

        ''' <summary>
        ''' Every constructor calls SetSQLProps first, so the schema exists before defaults are
        ''' applied or a row is loaded. This constructor then applies defaults and marks the record
        ''' new, so Save inserts.
        ''' </summary>
        Public Sub New()
			Me.SetSQLProps()
			' InitSetDefaults only forwards to the base class SetDefaults. Routing the
			' parameterless constructor and both loading constructors through it gives them the
			' same default step. New(Boolean) is the one constructor that calls ForceDefaults
			' instead, and only when asked.
			Me.InitSetDefaults()
			' The record is marked after the defaults are in place, so it starts out new with its
			' default values already set. Save on such an instance takes the insert path: Insert
			' relies on this, and Update turns it off by clearing IsNew.
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so columns
		''' start without any defaults applied. Only True applies the database defaults. In both
		''' cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			' The schema is built before the optional default step and before MarkNew. This keeps
			' the same order as every other constructor: schema first, then values, then record
			' state.
			Me.SetSQLProps()
			If useDatabaseDefaults Then
				' ForceDefaults is reached only from this constructor and only when the caller
				' passes True; no other constructor in the class calls it.
				ForceDefaults()
			End If
			' The record is marked new in both branches, so a Save on this instance inserts a row
			' even when no defaults were applied.
			MarkNew()
		End Sub

		''' <summary>
		''' This is private and takes no arguments. It is kept as its own method so each constructor
		''' that wants the standard defaults makes the same single call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key equals keyID. MarkNew is not called here, so whether the
		''' record counts as new is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			Me.SetSQLProps()
			' Defaults are applied before the row is loaded, so values read in by the load replace
			' them. Calling SetDefaults after the load could overwrite the loaded data with
			' defaults.
			InitSetDefaults()
			' keyID is typed Object, so any key value can be passed. It is matched against the
			' primary key column, which in this schema is the Int32 PK_AnoLectivo.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is a database column name taken from Columns, for example
		''' Columns.AnoLectivoX, which holds "AnoLectivo". It is not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			Me.SetSQLProps()
			' The order matches the key constructor: defaults first, then the load, so loaded
			' values take precedence over defaults.
			InitSetDefaults()
			' The row is found by one column and value pair instead of by the key. What happens
			' when no row or several rows match is decided inside LoadByParam.
			LoadByParam(columnName,columnValue)
		End Sub

        ''' <summary>
        ''' Cheap after the first call, because GetTableSchema builds the schema only while
        ''' IsSchemaInitialized is False.
        ''' </summary>
        Protected Shared Sub SetSQLProps()
            ' The method is Shared so it can run without an instance. The Schema property calls it
            ' on first access, and each constructor calls it before touching any column.
            GetTableSchema()
        End Sub
#End Region

#Region "Schema and Query Accessor"

        ''' <summary>
        ''' Built on first access, so the typed Column properties and CreateQuery work before any
        ''' instance has been constructed.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                ' BaseSchema is shared state kept by the base class. It stays Nothing until
                ' GetTableSchema assigns it, so this test is what makes the first reader build the
                ' schema.
                If BaseSchema Is Nothing Then
                    SetSQLProps()
                End If
                ' This returns the one shared table object. Every caller sees that same instance,
                ' including CreateQuery and the typed Column properties.
                Return BaseSchema
            End Get
        End Property

        ''' <summary>
        ''' Declares D_AnoLectivo on the SubSonicProvider data service: 23 columns appended in a
        ''' fixed order, then the finished table is stored in BaseSchema and registered with the
        ''' provider. New columns belong after ValorMinimoAssiduidadeParaNotas, so the positions
        ''' read by the typed Column properties stay valid.
        ''' </summary>
        Private Shared Sub GetTableSchema()
            ' The whole declaration runs only while IsSchemaInitialized is False; later calls
            ' leave at once.
            If Not IsSchemaInitialized Then
                'Schema declaration
                Dim tblSchema As New TableSchema.Table("D_AnoLectivo", TableType.Table, DataService.GetInstance("SubSonicProvider"))
                ' The collection starts empty and each Add below appends one column. Position
                ' equals append order, so PK_AnoLectivo lands at index 0 and
                ' ValorMinimoAssiduidadeParaNotas at index 22.
                tblSchema.Columns = New TableSchema.TableColumnCollection()
                tblSchema.SchemaName = "dbo"
                'columns

                Dim colvarPk_AnoLectivo As New TableSchema.TableColumn(tblSchema)
                ' ColumnName is the database name. It must match Columns.Pk_AnoLectivo exactly,
                ' including the upper-case PK prefix that the property name Pk_AnoLectivo does not
                ' have.
                colvarPk_AnoLectivo.ColumnName = "PK_AnoLectivo"
                ' Int32 corresponds to the Integer type of the Pk_AnoLectivo property and of the
                ' varPk_AnoLectivo parameter of Update.
                colvarPk_AnoLectivo.DataType = DbType.Int32
                ' MaxLength 0 is set on every column except the three AnsiString ones, which are
                ' given 50.
                colvarPk_AnoLectivo.MaxLength = 0
                ' PK_AnoLectivo is auto-increment and the primary key. Insert therefore leaves it
                ' unset, and Update relies on it to locate the row.
                colvarPk_AnoLectivo.AutoIncrement = True
                ' This is the only column declared not nullable. The other 22 accept null, and all
                ' of them except the three string columns get a HasValue companion property, 19 in
                ' all.
                colvarPk_AnoLectivo.IsNullable = False
                colvarPk_AnoLectivo.IsPrimaryKey = True
                colvarPk_AnoLectivo.IsForeignKey = False
                colvarPk_AnoLectivo.IsReadOnly = False
                ' Because this column is added first, Schema.Columns(0) in Pk_AnoLectivoColumn
                ' refers to the key.
                tblSchema.Columns.Add(colvarPk_AnoLectivo)

                ' FK_Escola is the second column appended, so Fk_EscolaColumn reads it at index 1.
                Dim colvarFk_Escola As New TableSchema.TableColumn(tblSchema)
                ' The database name uses the upper-case FK prefix. The property and the Columns
                ' field are spelled Fk_Escola, and Columns.Fk_Escola holds exactly this string.
                colvarFk_Escola.ColumnName = "FK_Escola"
                colvarFk_Escola.DataType = DbType.Int32
                colvarFk_Escola.MaxLength = 0
                colvarFk_Escola.AutoIncrement = False
                ' Because the column is nullable, the Fk_Escola getter reads it as Nullable(Of
                ' Integer), and Fk_EscolaHasValue reports whether it is null.
                colvarFk_Escola.IsNullable = True
                colvarFk_Escola.IsPrimaryKey = False
                ' FK_Escola is declared with IsForeignKey False, so this schema records no
                ' relation for it.
                colvarFk_Escola.IsForeignKey = False
                colvarFk_Escola.IsReadOnly = False
                tblSchema.Columns.Add(colvarFk_Escola)

                ' Ano, at index 2, is a nullable Int32 exposed through the Ano and AnoHasValue
                ' pair.
                Dim colvarAno As New TableSchema.TableColumn(tblSchema)
                colvarAno.ColumnName = "Ano"
                colvarAno.DataType = DbType.Int32
                colvarAno.MaxLength = 0
                colvarAno.AutoIncrement = False
                colvarAno.IsNullable = True
                colvarAno.IsPrimaryKey = False
                colvarAno.IsForeignKey = False
                colvarAno.IsReadOnly = False
                tblSchema.Columns.Add(colvarAno)

                ' The variable and the property carry an X suffix, but the ColumnName set next is
                ' AnoLectivo, the same text as the class name. Columns.AnoLectivoX holds that
                ' database name.
                Dim colvarAnoLectivoX As New TableSchema.TableColumn(tblSchema)
                colvarAnoLectivoX.ColumnName = "AnoLectivo"
                ' AnsiString is a non-Unicode string type. The label is declared with MaxLength
                ' 50, as are CreatedBy and ModifiedBy.
                colvarAnoLectivoX.DataType = DbType.AnsiString
                colvarAnoLectivoX.MaxLength = 50
                colvarAnoLectivoX.AutoIncrement = False
                colvarAnoLectivoX.IsNullable = True
                colvarAnoLectivoX.IsPrimaryKey = False
                colvarAnoLectivoX.IsForeignKey = False
                colvarAnoLectivoX.IsReadOnly = False
                ' Index 3 is read by AnoLectivoXColumn. This is the only string column among the
                ' first twelve.
                tblSchema.Columns.Add(colvarAnoLectivoX)

                ' Activo, at index 4, is the first of six nullable Boolean columns. The others are
                ' DisponivelParaConsulta, the three PublicarNotas flags and
                ' BloquearNotasPelaAssiduidade.
                Dim colvarActivo As New TableSchema.TableColumn(tblSchema)
                colvarActivo.ColumnName = "Activo"
                colvarActivo.DataType = DbType.Boolean
                colvarActivo.MaxLength = 0
                colvarActivo.AutoIncrement = False
                colvarActivo.IsNullable = True
                colvarActivo.IsPrimaryKey = False
                colvarActivo.IsForeignKey = False
                colvarActivo.IsReadOnly = False
                tblSchema.Columns.Add(colvarActivo)

                ' PeriodoActivo, at index 5, is a nullable Int32. The schema places no range or
                ' check on it, so any integer can be saved.
                Dim colvarPeriodoActivo As New TableSchema.TableColumn(tblSchema)
                colvarPeriodoActivo.ColumnName = "PeriodoActivo"
                colvarPeriodoActivo.DataType = DbType.Int32
                colvarPeriodoActivo.MaxLength = 0
                colvarPeriodoActivo.AutoIncrement = False
                colvarPeriodoActivo.IsNullable = True
                colvarPeriodoActivo.IsPrimaryKey = False
                colvarPeriodoActivo.IsForeignKey = False
                colvarPeriodoActivo.IsReadOnly = False
                tblSchema.Columns.Add(colvarPeriodoActivo)

                ' The six DateTime columns at indexes 6 to 11 come in start and end pairs, P1 then
                ' P2 then P3, and each pair is declared start first.
                Dim colvarP1DataInicio As New TableSchema.TableColumn(tblSchema)
                colvarP1DataInicio.ColumnName = "P1DataInicio"
                colvarP1DataInicio.DataType = DbType.DateTime
                colvarP1DataInicio.MaxLength = 0
                colvarP1DataInicio.AutoIncrement = False
                colvarP1DataInicio.IsNullable = True
                colvarP1DataInicio.IsPrimaryKey = False
                colvarP1DataInicio.IsForeignKey = False
                colvarP1DataInicio.IsReadOnly = False
                tblSchema.Columns.Add(colvarP1DataInicio)

                ' P1DataFim is at index 7. Nothing in the schema ties it to P1DataInicio, so an
                ' end date earlier than its start date is accepted.
                Dim colvarP1DataFim As New TableSchema.TableColumn(tblSchema)
                colvarP1DataFim.ColumnName = "P1DataFim"
                colvarP1DataFim.DataType = DbType.DateTime
                colvarP1DataFim.MaxLength = 0
                colvarP1DataFim.AutoIncrement = False
                colvarP1DataFim.IsNullable = True
                colvarP1DataFim.IsPrimaryKey = False
                colvarP1DataFim.IsForeignKey = False
                colvarP1DataFim.IsReadOnly = False
                tblSchema.Columns.Add(colvarP1DataFim)

                ' P2DataInicio, at index 8, opens the second date pair.
                Dim colvarP2DataInicio As New TableSchema.TableColumn(tblSchema)
                colvarP2DataInicio.ColumnName = "P2DataInicio"
                colvarP2DataInicio.DataType = DbType.DateTime
                colvarP2DataInicio.MaxLength = 0
                colvarP2DataInicio.AutoIncrement = False
                colvarP2DataInicio.IsNullable = True
                colvarP2DataInicio.IsPrimaryKey = False
                colvarP2DataInicio.IsForeignKey = False
                colvarP2DataInicio.IsReadOnly = False
                tblSchema.Columns.Add(colvarP2DataInicio)

                ' P2DataFim is at index 9 and closes the second date pair.
                Dim colvarP2DataFim As New TableSchema.TableColumn(tblSchema)
                colvarP2DataFim.ColumnName = "P2DataFim"
                colvarP2DataFim.DataType = DbType.DateTime
                colvarP2DataFim.MaxLength = 0
                colvarP2DataFim.AutoIncrement = False
                colvarP2DataFim.IsNullable = True
                colvarP2DataFim.IsPrimaryKey = False
                colvarP2DataFim.IsForeignKey = False
                colvarP2DataFim.IsReadOnly = False
                tblSchema.Columns.Add(colvarP2DataFim)

                ' P3DataInicio is at index 10, and P3DataFim at index 11 ends the block of dates.
                Dim colvarP3DataInicio As New TableSchema.TableColumn(tblSchema)
                colvarP3DataInicio.ColumnName = "P3DataInicio"
                colvarP3DataInicio.DataType = DbType.DateTime
                colvarP3DataInicio.MaxLength = 0
                colvarP3DataInicio.AutoIncrement = False
                colvarP3DataInicio.IsNullable = True
                colvarP3DataInicio.IsPrimaryKey = False
                colvarP3DataInicio.IsForeignKey = False
                colvarP3DataInicio.IsReadOnly = False
                tblSchema.Columns.Add(colvarP3DataInicio)

                Dim colvarP3DataFim As New TableSchema.TableColumn(tblSchema)
                colvarP3DataFim.ColumnName = "P3DataFim"
                colvarP3DataFim.DataType = DbType.DateTime
                colvarP3DataFim.MaxLength = 0
                colvarP3DataFim.AutoIncrement = False
                colvarP3DataFim.IsNullable = True
                colvarP3DataFim.IsPrimaryKey = False
                colvarP3DataFim.IsForeignKey = False
                colvarP3DataFim.IsReadOnly = False
                tblSchema.Columns.Add(colvarP3DataFim)

                ' CreatedOn, at index 12, starts the four audit columns. Two are DateTime values
                ' at indexes 12 and 14, and two are AnsiString names at indexes 13 and 15.
                Dim colvarCreatedOn As New TableSchema.TableColumn(tblSchema)
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                tblSchema.Columns.Add(colvarCreatedOn)

                ' CreatedBy, at index 13, is a nullable AnsiString declared with length 50. Its
                ' property is a plain String with no HasValue pair.
                Dim colvarCreatedBy As New TableSchema.TableColumn(tblSchema)
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                tblSchema.Columns.Add(colvarCreatedBy)

                ' ModifiedOn, at index 14, has the same declaration as CreatedOn.
                Dim colvarModifiedOn As New TableSchema.TableColumn(tblSchema)
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                tblSchema.Columns.Add(colvarModifiedOn)

                ' ModifiedBy, at index 15, is the last audit column. It has the same declaration
                ' as CreatedBy.
                Dim colvarModifiedBy As New TableSchema.TableColumn(tblSchema)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                tblSchema.Columns.Add(colvarModifiedBy)

                ' NumMinutosTempoLetivo, at index 16, is one of two Double columns. Both can hold
                ' fractional values, unlike the Int32 columns.
                Dim colvarNumMinutosTempoLetivo As New TableSchema.TableColumn(tblSchema)
                colvarNumMinutosTempoLetivo.ColumnName = "NumMinutosTempoLetivo"
                colvarNumMinutosTempoLetivo.DataType = DbType.Double
                colvarNumMinutosTempoLetivo.MaxLength = 0
                colvarNumMinutosTempoLetivo.AutoIncrement = False
                colvarNumMinutosTempoLetivo.IsNullable = True
                colvarNumMinutosTempoLetivo.IsPrimaryKey = False
                colvarNumMinutosTempoLetivo.IsForeignKey = False
                colvarNumMinutosTempoLetivo.IsReadOnly = False
                tblSchema.Columns.Add(colvarNumMinutosTempoLetivo)

                ' DisponivelParaConsulta, at index 17, is a nullable Boolean with the same pattern
                ' as Activo.
                Dim colvarDisponivelParaConsulta As New TableSchema.TableColumn(tblSchema)
                colvarDisponivelParaConsulta.ColumnName = "DisponivelParaConsulta"
                colvarDisponivelParaConsulta.DataType = DbType.Boolean
                colvarDisponivelParaConsulta.MaxLength = 0
                colvarDisponivelParaConsulta.AutoIncrement = False
                colvarDisponivelParaConsulta.IsNullable = True
                colvarDisponivelParaConsulta.IsPrimaryKey = False
                colvarDisponivelParaConsulta.IsForeignKey = False
                colvarDisponivelParaConsulta.IsReadOnly = False
                tblSchema.Columns.Add(colvarDisponivelParaConsulta)

                ' PublicarNotas1P, 2P and 3P occupy indexes 18, 19 and 20. They are numbered 1 to
                ' 3, like the P1 to P3 date pairs.
                Dim colvarPublicarNotas1P As New TableSchema.TableColumn(tblSchema)
                colvarPublicarNotas1P.ColumnName = "PublicarNotas1P"
                colvarPublicarNotas1P.DataType = DbType.Boolean
                colvarPublicarNotas1P.MaxLength = 0
                colvarPublicarNotas1P.AutoIncrement = False
                colvarPublicarNotas1P.IsNullable = True
                colvarPublicarNotas1P.IsPrimaryKey = False
                colvarPublicarNotas1P.IsForeignKey = False
                colvarPublicarNotas1P.IsReadOnly = False
                tblSchema.Columns.Add(colvarPublicarNotas1P)

                Dim colvarPublicarNotas2P As New TableSchema.TableColumn(tblSchema)
                colvarPublicarNotas2P.ColumnName = "PublicarNotas2P"
                colvarPublicarNotas2P.DataType = DbType.Boolean
                colvarPublicarNotas2P.MaxLength = 0
                colvarPublicarNotas2P.AutoIncrement = False
                colvarPublicarNotas2P.IsNullable = True
                colvarPublicarNotas2P.IsPrimaryKey = False
                colvarPublicarNotas2P.IsForeignKey = False
                colvarPublicarNotas2P.IsReadOnly = False
                tblSchema.Columns.Add(colvarPublicarNotas2P)

                Dim colvarPublicarNotas3P As New TableSchema.TableColumn(tblSchema)
                colvarPublicarNotas3P.ColumnName = "PublicarNotas3P"
                colvarPublicarNotas3P.DataType = DbType.Boolean
                colvarPublicarNotas3P.MaxLength = 0
                colvarPublicarNotas3P.AutoIncrement = False
                colvarPublicarNotas3P.IsNullable = True
                colvarPublicarNotas3P.IsPrimaryKey = False
                colvarPublicarNotas3P.IsForeignKey = False
                colvarPublicarNotas3P.IsReadOnly = False
                tblSchema.Columns.Add(colvarPublicarNotas3P)

                ' BloquearNotasPelaAssiduidade, at index 21, is the last Boolean column. The
                ' Double column ValorMinimoAssiduidadeParaNotas follows it.
                Dim colvarBloquearNotasPelaAssiduidade As New TableSchema.TableColumn(tblSchema)
                colvarBloquearNotasPelaAssiduidade.ColumnName = "BloquearNotasPelaAssiduidade"
                colvarBloquearNotasPelaAssiduidade.DataType = DbType.Boolean
                colvarBloquearNotasPelaAssiduidade.MaxLength = 0
                colvarBloquearNotasPelaAssiduidade.AutoIncrement = False
                colvarBloquearNotasPelaAssiduidade.IsNullable = True
                colvarBloquearNotasPelaAssiduidade.IsPrimaryKey = False
                colvarBloquearNotasPelaAssiduidade.IsForeignKey = False
                colvarBloquearNotasPelaAssiduidade.IsReadOnly = False
                tblSchema.Columns.Add(colvarBloquearNotasPelaAssiduidade)

                ' This is index 22 and the last column added. A new column appended after this
                ' block gets index 23 and needs its own typed Column property that reads that
                ' index.
                Dim colvarValorMinimoAssiduidadeParaNotas As New TableSchema.TableColumn(tblSchema)
                colvarValorMinimoAssiduidadeParaNotas.ColumnName = "ValorMinimoAssiduidadeParaNotas"
                colvarValorMinimoAssiduidadeParaNotas.DataType = DbType.Double
                colvarValorMinimoAssiduidadeParaNotas.MaxLength = 0
                colvarValorMinimoAssiduidadeParaNotas.AutoIncrement = False
                colvarValorMinimoAssiduidadeParaNotas.IsNullable = True
                colvarValorMinimoAssiduidadeParaNotas.IsPrimaryKey = False
                colvarValorMinimoAssiduidadeParaNotas.IsForeignKey = False
                colvarValorMinimoAssiduidadeParaNotas.IsReadOnly = False
                tblSchema.Columns.Add(colvarValorMinimoAssiduidadeParaNotas)

                ' BaseSchema is assigned before registration, so Schema returns this table. The
                ' provider stores it under "D_AnoLectivo", the name later queries use to find it.
                BaseSchema = tblSchema
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProvider").AddSchema("D_AnoLectivo", tblSchema)
            End If
        End Sub

        ''' <summary>
        ''' CreateQuery gives callers a query over D_AnoLectivo without creating an AnoLectivo.
        ''' Filter it with the strings in Columns, which hold database names such as AnoLectivo, not
        ''' property names such as AnoLectivoX.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            ' Each call returns a fresh query over D_AnoLectivo. Reading Schema builds the schema
            ' first if needed.
            Return New Query(Schema)
        End Function

#End Region

#Region "Props"

        ''' <summary>
        ''' XmlAttribute writes the key as an attribute named Pk_AnoLectivo, which is the property
        ''' spelling, not the column name PK_AnoLectivo.
        ''' </summary>
        <XmlAttribute("Pk_AnoLectivo")> _
        Public Property Pk_AnoLectivo() As Integer
            Get
                ' Read as a plain Integer with no null check, because the column is declared not
                ' nullable.
                Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivo)
            End Get
            Set(ByVal value As Integer)
                ' Insert never calls this setter. Update calls it to point Save at an existing
                ' row.
                SetColumnValue(Columns.Pk_AnoLectivo, value)
            End Set
        End Property

        ''' <summary>
        ''' The value is always written as an XML attribute, even when the column is null; in that
        ''' case it carries the 0 from the getter.
        ''' </summary>
        <XmlAttribute("Fk_Escola")> _
        Public Property Fk_Escola() As Integer
            Get
                ' Reading through Nullable(Of Integer) keeps a database null visible as an empty
                ' Nullable for the check below. The substitution to 0 happens only there.
                Dim myCol As Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
                ' A null school key reads as 0, the same as a stored 0. Check Fk_EscolaHasValue
                ' before treating 0 as "no school".
                If Not myCol.HasValue Then
                    Return 0
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Integer)
                ' Example: on a null column, Fk_Escola = 0 leaves Fk_Escola reading 0 as before,
                ' but Fk_EscolaHasValue changes from False to True.
                SetColumnValue(Columns.Fk_Escola, value)
            End Set
        End Property
        ''' <summary>
        ''' XmlIgnore keeps this flag out of XML, so a serialized record cannot show whether
        ''' FK_Escola was null. Fk_Escola="0" is written either way.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Fk_EscolaHasValue() As Boolean
            Get
                ' IsNot Nothing on a Nullable tests HasValue. It is True whenever the column holds
                ' a value, including 0.
                If Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                ' The current value is read first, because the True branch below writes only when
                ' the column is still null.
                Dim myCol As Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
                ' Setting the flag to False clears the column to null. Through these properties
                ' this is the only way to store a null, since the typed setter always writes a
                ' value.
                If value = False Then
                    ' Nothing is passed to SetColumnValue as an Object without conversion, so the
                    ' column becomes null rather than the Integer 0.
                    SetColumnValue(Columns.Fk_Escola, Nothing)
                Else
                    ' "Is" binds tighter than "And", and value is already True in this branch, so
                    ' the test reduces to myCol Is Nothing. Turning the flag on writes 0 only when
                    ' the column is null and leaves an existing value untouched.
                    If value And myCol Is Nothing Then
                        ' Example: with FK_Escola null, setting the flag to True stores 0 and
                        ' Fk_Escola still reads 0. With FK_Escola already 7, the same assignment
                        ' leaves 7 in place.
                        SetColumnValue(Columns.Fk_Escola, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ano follows the same nullable-Integer pattern as Fk_Escola. The getter substitutes 0 for
        ''' null, the setter always stores a value, and AnoHasValue alone can write a null.
        ''' </summary>
        <XmlAttribute("Ano")> _
        Public Property Ano() As Integer
            Get
                Dim myCol As Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
                ' A null year reads as 0, indistinguishable from a stored 0; AnoHasValue tells
                ' them apart.
                If Not myCol.HasValue Then
                    Return 0
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Integer)
                ' Assigning any Integer, 0 included, makes AnoHasValue return True afterwards.
                SetColumnValue(Columns.Ano, value)
            End Set
        End Property
        ''' <summary>
        ''' The flag is not serialized, so XML output cannot tell a null year from Ano 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property AnoHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
                If value = False Then
                    ' False always clears the year to null, even when it held a value such as 5;
                    ' that earlier number is lost.
                    SetColumnValue(Columns.Ano, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning AnoHasValue on for a null year stores 0, the value the getter
                        ' already showed.
                        SetColumnValue(Columns.Ano, 0)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' The XML attribute is named after the property, so the label serializes as "AnoLectivoX",
        ''' not as the column name.
        ''' </summary>
        <XmlAttribute("AnoLectivoX")> _
        Public Property AnoLectivoX() As String
            Get
                ' String columns have no HasValue companion and no default substitution. Callers
                ' must handle a missing label themselves.
                Return GetColumnValue(Of String)(Columns.AnoLectivoX)
            End Get
            Set(ByVal value As String)
                ' The setter passes the string on unchanged. It does not trim text longer than the
                ' schema's MaxLength of 50, and Nothing is stored as a null label.
                SetColumnValue(Columns.AnoLectivoX, value)
            End Set
        End Property

        ''' <summary>
        ''' When the column is null, the attribute is written as Activo="false", the same text as an
        ''' explicit False.
        ''' </summary>
        <XmlAttribute("Activo")> _
        Public Property Activo() As Boolean
            Get
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
                ' A null reads as False, the same as inactive; ActivoHasValue distinguishes the
                ' two.
                If Not myCol.HasValue Then
                    Return False
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Boolean)
                ' Assigning False stores an explicit False, and ActivoHasValue then reports True.
                SetColumnValue(Columns.Activo, value)
            End Set
        End Property
        ''' <summary>
        ''' The flag is excluded from XML, like every HasValue property in this class.
        ''' </summary>
        <XmlIgnore()> _
        Public Property ActivoHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
                If value = False Then
                    ' After this clear, Activo reads False, exactly as it does for an explicit
                    ' False, so only ActivoHasValue shows the change.
                    SetColumnValue(Columns.Activo, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning the flag on stores False, so the record becomes explicitly
                        ' inactive rather than unset.
                        SetColumnValue(Columns.Activo, False)
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' PeriodoActivo uses the nullable-Integer pattern. The 0 the getter returns for null is
        ''' also a value the setter can store.
        ''' </summary>
        <XmlAttribute("PeriodoActivo")> _
        Public Property PeriodoActivo() As Integer
            Get
                Dim myCol As Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo)
                ' A null term reads as 0. Nothing here limits the range, so any integer given to
                ' the setter is stored as is.
                If Not myCol.HasValue Then
                    Return 0
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Integer)
                ' Example: PeriodoActivo = 2 stores 2 and PeriodoActivoHasValue becomes True.
                ' Nothing compares this value with the date columns.
                SetColumnValue(Columns.PeriodoActivo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property PeriodoActivoHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Integer) = Me.GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo)
                If value = False Then
                    ' After this clear, PeriodoActivo reads 0 again.
                    SetColumnValue(Columns.PeriodoActivo, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning the flag on for a null term stores 0.
                        SetColumnValue(Columns.PeriodoActivo, 0)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("P1DataInicio")> _
        Public Property P1DataInicio() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio)
                ' A null date reads back as 1 January 1900, so a stored null and a stored
                ' 1900-01-01 look the same; use P1DataInicioHasValue to tell them apart. The
                ' HasValue properties carry XmlIgnore, so XML serialization writes 1900-01-01 for
                ' a null, and the null is lost on a round trip.
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                ' Any DateTime is accepted, including one later than P1DataFim; the setter does
                ' not order the pair.
                SetColumnValue(Columns.P1DataInicio, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property P1DataInicioHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio)
                If value = False Then
                    ' The null stored here is what the getter turns back into 1900-01-01 on the
                    ' next read.
                    SetColumnValue(Columns.P1DataInicio, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning the flag on for a null date stores 1900-01-01, the same value
                        ' the getter already reported. Reads of P1DataInicio look identical before
                        ' and after, but HasValue changes and the value is saved as a real date.
                        SetColumnValue(Columns.P1DataInicio, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("P1DataFim")> _
        Public Property P1DataFim() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataFim)
                ' Null end date reads as 1900-01-01, the same convention as P1DataInicio.
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                ' As with P1DataInicio, the DateTime passed in is stored as given, 1900-01-01
                ' included, and P1DataFimHasValue then reads True.
                SetColumnValue(Columns.P1DataFim, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property P1DataFimHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataFim) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataFim)
                If value = False Then
                    SetColumnValue(Columns.P1DataFim, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Example: with P1DataFim null and the flag set to True, 1900-01-01 is
                        ' stored. The getter still shows 1900-01-01, but P1DataFimHasValue is now
                        ' True.
                        SetColumnValue(Columns.P1DataFim, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("P2DataInicio")> _
        Public Property P2DataInicio() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataInicio)
                ' The P2 and P3 dates follow the same rule: null reads as 1900-01-01, and only the
                ' HasValue property reveals a real null.
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.P2DataInicio, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property P2DataInicioHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataInicio) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataInicio)
                If value = False Then
                    SetColumnValue(Columns.P2DataInicio, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' This is the same 1900-01-01 fill used for the P1 dates.
                        SetColumnValue(Columns.P2DataInicio, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("P2DataFim")> _
        Public Property P2DataFim() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataFim)
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.P2DataFim, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property P2DataFimHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataFim) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataFim)
                If value = False Then
                    SetColumnValue(Columns.P2DataFim, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' The same fill applies to the end date of the second pair; an existing
                        ' date is never replaced here.
                        SetColumnValue(Columns.P2DataFim, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("P3DataInicio")> _
        Public Property P3DataInicio() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataInicio)
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.P3DataInicio, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property P3DataInicioHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataInicio) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataInicio)
                If value = False Then
                    SetColumnValue(Columns.P3DataInicio, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' The third pair follows the same rule: only a null start date is filled
                        ' with 1900-01-01.
                        SetColumnValue(Columns.P3DataInicio, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("P3DataFim")> _
        Public Property P3DataFim() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim)
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                SetColumnValue(Columns.P3DataFim, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property P3DataFimHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim)
                If value = False Then
                    SetColumnValue(Columns.P3DataFim, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' The last date column fills a null with 1900-01-01, like the other five
                        ' date columns.
                        SetColumnValue(Columns.P3DataFim, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("CreatedOn")> _
        Public Property CreatedOn() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                ' A null creation time also reads as 1900-01-01. Update always writes whatever
                ' CreatedOn it is given.
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                ' Insert and Update set this directly from their varCreatedOn argument.
                SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property CreatedOnHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
                If value = False Then
                    SetColumnValue(Columns.CreatedOn, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' A CreatedOn stored as 1900-01-01 this way is a real date in the row, not
                        ' a null.
                        SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' CreatedBy is a plain string: a null reads as Nothing, with no substitute and no HasValue
        ''' pair.
        ''' </summary>
        <XmlAttribute("CreatedBy")> _
        Public Property CreatedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.CreatedBy)
            End Get
            Set(ByVal value As String)
                ' Both Insert and Update assign this from varCreatedBy. The user name given to
                ' Save is a separate argument.
                SetColumnValue(Columns.CreatedBy, value)
            End Set
        End Property

        <XmlAttribute("ModifiedOn")> _
        Public Property ModifiedOn() As DateTime
            Get
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                ' A null modification time reads as 1900-01-01, so 1900 here means "unset" unless
                ' ModifiedOnHasValue says otherwise.
                If Not myCol.HasValue Then
                    Return New DateTime(1900, 1, 1)
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As DateTime)
                ' Insert and Update set ModifiedOn from their argument, so it holds whatever the
                ' caller passes.
                SetColumnValue(Columns.ModifiedOn, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property ModifiedOnHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of DateTime) = Me.GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
                If value = False Then
                    SetColumnValue(Columns.ModifiedOn, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like CreatedBy, ModifiedBy reads a null as Nothing. Its length of 50 is declared in the
        ''' schema, and the setter does not check it.
        ''' </summary>
        <XmlAttribute("ModifiedBy")> _
        Public Property ModifiedBy() As String
            Get
                Return GetColumnValue(Of String)(Columns.ModifiedBy)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.ModifiedBy, value)
            End Set
        End Property

        <XmlAttribute("NumMinutosTempoLetivo")> _
        Public Property NumMinutosTempoLetivo() As Double
            Get
                Dim myCol As Nullable(Of Double) = Me.GetColumnValue(Of Nullable(Of Double))(Columns.NumMinutosTempoLetivo)
                ' A null minute count reads as 0. The type is Double, so fractional values such as
                ' 45.5 are kept.
                If Not myCol.HasValue Then
                    Return 0
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Double)
                ' Example: assigning 45.5 stores 45.5 and reads back as 45.5, because the
                ' property, the parameter and the column are all Double.
                SetColumnValue(Columns.NumMinutosTempoLetivo, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property NumMinutosTempoLetivoHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Double))(Columns.NumMinutosTempoLetivo) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Double) = Me.GetColumnValue(Of Nullable(Of Double))(Columns.NumMinutosTempoLetivo)
                If value = False Then
                    SetColumnValue(Columns.NumMinutosTempoLetivo, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning the flag on for a null minute count stores 0.
                        SetColumnValue(Columns.NumMinutosTempoLetivo, 0)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("DisponivelParaConsulta")> _
        Public Property DisponivelParaConsulta() As Boolean
            Get
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.DisponivelParaConsulta)
                ' A null reads as False, the same as "not available"; use
                ' DisponivelParaConsultaHasValue to tell them apart.
                If Not myCol.HasValue Then
                    Return False
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Boolean)
                ' Insert and Update always pass a Boolean here, so rows they write never have a
                ' null DisponivelParaConsulta.
                SetColumnValue(Columns.DisponivelParaConsulta, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property DisponivelParaConsultaHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.DisponivelParaConsulta) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.DisponivelParaConsulta)
                If value = False Then
                    SetColumnValue(Columns.DisponivelParaConsulta, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' A null becomes False, which matches what the getter was already
                        ' returning.
                        SetColumnValue(Columns.DisponivelParaConsulta, False)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("PublicarNotas1P")> _
        Public Property PublicarNotas1P() As Boolean
            Get
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas1P)
                ' A null publish flag reads as False. PublicarNotas2P and PublicarNotas3P behave
                ' the same way, one flag per term.
                If Not myCol.HasValue Then
                    Return False
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Boolean)
                ' Example: PublicarNotas1P = True stores True, and PublicarNotas1PHasValue then
                ' reads True as well.
                SetColumnValue(Columns.PublicarNotas1P, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property PublicarNotas1PHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas1P) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas1P)
                If value = False Then
                    SetColumnValue(Columns.PublicarNotas1P, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning the flag on stores False, so the term's grades stay unpublished
                        ' but the value is no longer null.
                        SetColumnValue(Columns.PublicarNotas1P, False)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("PublicarNotas2P")> _
        Public Property PublicarNotas2P() As Boolean
            Get
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas2P)
                If Not myCol.HasValue Then
                    Return False
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Boolean)
                ' Setting one publish flag never changes the other two; each is stored in its own
                ' column.
                SetColumnValue(Columns.PublicarNotas2P, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property PublicarNotas2PHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas2P) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas2P)
                If value = False Then
                    SetColumnValue(Columns.PublicarNotas2P, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        SetColumnValue(Columns.PublicarNotas2P, False)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("PublicarNotas3P")> _
        Public Property PublicarNotas3P() As Boolean
            Get
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas3P)
                If Not myCol.HasValue Then
                    Return False
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Boolean)
                SetColumnValue(Columns.PublicarNotas3P, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property PublicarNotas3PHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas3P) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarNotas3P)
                If value = False Then
                    SetColumnValue(Columns.PublicarNotas3P, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' This is the same False fill used for PublicarNotas1P and
                        ' PublicarNotas2P.
                        SetColumnValue(Columns.PublicarNotas3P, False)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("BloquearNotasPelaAssiduidade")> _
        Public Property BloquearNotasPelaAssiduidade() As Boolean
            Get
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.BloquearNotasPelaAssiduidade)
                ' A null reads as False, so grades are treated as not blocked unless the flag is
                ' set to True.
                If Not myCol.HasValue Then
                    Return False
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Boolean)
                ' The flag is stored independently of ValorMinimoAssiduidadeParaNotas; this class
                ' does not evaluate either value.
                SetColumnValue(Columns.BloquearNotasPelaAssiduidade, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property BloquearNotasPelaAssiduidadeHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.BloquearNotasPelaAssiduidade) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Boolean) = Me.GetColumnValue(Of Nullable(Of Boolean))(Columns.BloquearNotasPelaAssiduidade)
                If value = False Then
                    SetColumnValue(Columns.BloquearNotasPelaAssiduidade, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' A null becomes False, so the stored value matches the False the getter
                        ' already reported.
                        SetColumnValue(Columns.BloquearNotasPelaAssiduidade, False)
                    End If
                End If
            End Set
        End Property

        <XmlAttribute("ValorMinimoAssiduidadeParaNotas")> _
        Public Property ValorMinimoAssiduidadeParaNotas() As Double
            Get
                Dim myCol As Nullable(Of Double) = Me.GetColumnValue(Of Nullable(Of Double))(Columns.ValorMinimoAssiduidadeParaNotas)
                ' A null minimum reads as 0, the same as an explicit minimum of 0. Nothing here
                ' limits the range of the Double.
                If Not myCol.HasValue Then
                    Return 0
                End If
                Return myCol.Value
            End Get
            Set(ByVal value As Double)
                ' Example: assigning 0.75 stores 0.75, and a negative number is stored unchanged,
                ' since nothing here checks the sign.
                SetColumnValue(Columns.ValorMinimoAssiduidadeParaNotas, value)
            End Set
        End Property
        <XmlIgnore()> _
        Public Property ValorMinimoAssiduidadeParaNotasHasValue() As Boolean
            Get
                If Me.GetColumnValue(Of Nullable(Of Double))(Columns.ValorMinimoAssiduidadeParaNotas) IsNot Nothing Then
                    Return True
                Else
                    Return False
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim myCol As Nullable(Of Double) = Me.GetColumnValue(Of Nullable(Of Double))(Columns.ValorMinimoAssiduidadeParaNotas)
                If value = False Then
                    ' After this clear, the getter returns 0 again.
                    SetColumnValue(Columns.ValorMinimoAssiduidadeParaNotas, Nothing)
                Else
                    If value And myCol Is Nothing Then
                        ' Turning the flag on for a null minimum stores 0.
                        SetColumnValue(Columns.ValorMinimoAssiduidadeParaNotas, 0)
                    End If
                End If
            End Set
        End Property

#End Region

#Region "Typed Columns"

        Public Shared ReadOnly Property Pk_AnoLectivoColumn() As TableSchema.TableColumn
            Get
                ' Columns are read by position, so this index and the ones below hold only while
                ' GetTableSchema adds the columns in exactly this order. Inserting or moving a
                ' column there shifts every later index; index 3 would then no longer be the
                ' AnoLectivo column.
                Return Schema.Columns(0)
            End Get
        End Property


        Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
            Get
                ' Index 1 holds FK_Escola. The TableColumn returned is the object inside the
                ' shared schema, so changing its settings affects every later use of that schema.
                Return Schema.Columns(1)
            End Get
        End Property


        Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property


        Public Shared ReadOnly Property AnoLectivoXColumn() As TableSchema.TableColumn
            Get
                ' Index 3 holds the column the schema knows only as AnoLectivo, so looking it up
                ' under the property name AnoLectivoX would not match.
                Return Schema.Columns(3)
            End Get
        End Property


        Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property


        Public Shared ReadOnly Property PeriodoActivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property


        Public Shared ReadOnly Property P1DataInicioColumn() As TableSchema.TableColumn
            Get
                ' Index 6 is the first date column. Indexes 6 to 11 alternate between start and
                ' end dates for P1, P2 and P3.
                Return Schema.Columns(6)
            End Get
        End Property


        Public Shared ReadOnly Property P1DataFimColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property


        Public Shared ReadOnly Property P2DataInicioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property


        Public Shared ReadOnly Property P2DataFimColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(9)
            End Get
        End Property


        Public Shared ReadOnly Property P3DataInicioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property


        Public Shared ReadOnly Property P3DataFimColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(11)
            End Get
        End Property


        Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
            Get
                ' Index 12 begins the audit columns, CreatedOn through ModifiedBy at indexes 12 to
                ' 15.
                Return Schema.Columns(12)
            End Get
        End Property


        Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(13)
            End Get
        End Property


        Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property


        Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(15)
            End Get
        End Property


        Public Shared ReadOnly Property NumMinutosTempoLetivoColumn() As TableSchema.TableColumn
            Get
                ' Index 16 is the first of the two Double columns.
                Return Schema.Columns(16)
            End Get
        End Property


        Public Shared ReadOnly Property DisponivelParaConsultaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(17)
            End Get
        End Property


        Public Shared ReadOnly Property PublicarNotas1PColumn() As TableSchema.TableColumn
            Get
                ' Indexes 18 to 20 hold the three PublicarNotas flags in the order 1P, 2P, 3P.
                Return Schema.Columns(18)
            End Get
        End Property


        Public Shared ReadOnly Property PublicarNotas2PColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(19)
            End Get
        End Property


        Public Shared ReadOnly Property PublicarNotas3PColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(20)
            End Get
        End Property


        Public Shared ReadOnly Property BloquearNotasPelaAssiduidadeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(21)
            End Get
        End Property


        Public Shared ReadOnly Property ValorMinimoAssiduidadeParaNotasColumn() As TableSchema.TableColumn
            Get
                ' Index 22 is the highest valid index. The schema has 23 columns, so
                ' Schema.Columns(23) does not exist.
                Return Schema.Columns(22)
            End Get
        End Property

#End Region

#Region "Columns Struct"

        ''' <summary>
        ''' Column-name strings for queries and LoadByParam. Each must equal its ColumnName in
        ''' GetTableSchema.
        ''' </summary>
        Public Structure Columns

            ''' <summary>
            ''' A Visual Basic structure must declare at least one instance member, and the shared
            ''' fields below do not count. This field exists only so the structure compiles.
            ''' </summary>
            Dim x As Integer

            ''' <summary>
            ''' This holds PK_AnoLectivo with the database's upper-case prefix, while the property
            ''' is Pk_AnoLectivo. These strings are what GetColumnValue and SetColumnValue receive,
            ''' so they must follow the database spelling.
            ''' </summary>
            Public Shared Pk_AnoLectivo As String = "PK_AnoLectivo"
            ''' <summary>
            ''' FK_Escola likewise keeps the database spelling, not the property spelling.
            ''' </summary>
            Public Shared Fk_Escola As String = "FK_Escola"
            Public Shared Ano As String = "Ano"
            ''' <summary>
            ''' The property is named AnoLectivoX, but the database column is "AnoLectivo". Queries,
            ''' LoadByParam and SetColumnValue use this string, so it must stay equal to the
            ''' ColumnName set in GetTableSchema, not to the property name.
            ''' </summary>
            Public Shared AnoLectivoX As String = "AnoLectivo"
            Public Shared Activo As String = "Activo"
            Public Shared PeriodoActivo As String = "PeriodoActivo"
            ''' <summary>
            ''' The six date names follow one pattern, P&lt;n&gt;DataInicio and P&lt;n&gt;DataFim
            ''' for n from 1 to 3, in the same order as the schema.
            ''' </summary>
            Public Shared P1DataInicio As String = "P1DataInicio"
            Public Shared P1DataFim As String = "P1DataFim"
            Public Shared P2DataInicio As String = "P2DataInicio"
            Public Shared P2DataFim As String = "P2DataFim"
            Public Shared P3DataInicio As String = "P3DataInicio"
            Public Shared P3DataFim As String = "P3DataFim"
            ''' <summary>
            ''' In this schema, CreatedOn, CreatedBy, ModifiedOn and ModifiedBy are ordinary
            ''' columns, read and written through their properties like any other.
            ''' </summary>
            Public Shared CreatedOn As String = "CreatedOn"
            Public Shared CreatedBy As String = "CreatedBy"
            Public Shared ModifiedOn As String = "ModifiedOn"
            Public Shared ModifiedBy As String = "ModifiedBy"
            Public Shared NumMinutosTempoLetivo As String = "NumMinutosTempoLetivo"
            Public Shared DisponivelParaConsulta As String = "DisponivelParaConsulta"
            ''' <summary>
            ''' These are the names of the three PublicarNotas flags, 1P to 3P.
            ''' </summary>
            Public Shared PublicarNotas1P As String = "PublicarNotas1P"
            Public Shared PublicarNotas2P As String = "PublicarNotas2P"
            Public Shared PublicarNotas3P As String = "PublicarNotas3P"
            Public Shared BloquearNotasPelaAssiduidade As String = "BloquearNotasPelaAssiduidade"
            ''' <summary>
            ''' This is the last name and matches the last column added in GetTableSchema. A new
            ''' column needs both a ColumnName there and a string here with the same text.
            ''' </summary>
            Public Shared ValorMinimoAssiduidadeParaNotas As String = "ValorMinimoAssiduidadeParaNotas"
        End Structure

#End Region

#Region "Shared Querys"

        ''' <summary>
        ''' The key is not set here: PK_AnoLectivo is auto-increment, so the database assigns it on
        ''' Save. As with Update, no argument can carry a null, so every nullable column receives a
        ''' concrete value.
        ''' </summary>
        Public Shared Sub Insert(ByVal varFk_Escola As Integer, ByVal varAno As Integer, ByVal varAnoLectivoX As String, ByVal varActivo As Boolean, ByVal varPeriodoActivo As Integer, ByVal varP1DataInicio As DateTime, ByVal varP1DataFim As DateTime, ByVal varP2DataInicio As DateTime, ByVal varP2DataFim As DateTime, ByVal varP3DataInicio As DateTime, ByVal varP3DataFim As DateTime, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varNumMinutosTempoLetivo As Double, ByVal varDisponivelParaConsulta As Boolean, ByVal varPublicarNotas1P As Boolean, ByVal varPublicarNotas2P As Boolean, ByVal varPublicarNotas3P As Boolean, ByVal varBloquearNotasPelaAssiduidade As Boolean, ByVal varValorMinimoAssiduidadeParaNotas As Double)
            ' New() applies defaults and marks the item new, so Save inserts a row.
            Dim item As New AnoLectivo()

            ' Each assignment goes through the typed setter, so a value is always written. A
            ' varFk_Escola of 0 stores 0, and Fk_EscolaHasValue then reads True.
            item.Fk_Escola = varFk_Escola

            item.Ano = varAno

            ' Strings are the exception to always writing a value: a varAnoLectivoX of Nothing
            ' leaves the label null in the new row.
            item.AnoLectivoX = varAnoLectivoX

            item.Activo = varActivo

            item.PeriodoActivo = varPeriodoActivo

            ' Example: passing New DateTime(1900, 1, 1) stores that date. It reads the same as a
            ' null, but P1DataInicioHasValue is True for the saved row.
            item.P1DataInicio = varP1DataInicio

            item.P1DataFim = varP1DataFim

            item.P2DataInicio = varP2DataInicio

            item.P2DataFim = varP2DataFim

            item.P3DataInicio = varP3DataInicio

            item.P3DataFim = varP3DataFim

            ' CreatedOn and CreatedBy come from the arguments like the other fields. The user name
            ' given to Save below is passed separately.
            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.NumMinutosTempoLetivo = varNumMinutosTempoLetivo

            item.DisponivelParaConsulta = varDisponivelParaConsulta

            item.PublicarNotas1P = varPublicarNotas1P

            item.PublicarNotas2P = varPublicarNotas2P

            item.PublicarNotas3P = varPublicarNotas3P

            item.BloquearNotasPelaAssiduidade = varBloquearNotasPelaAssiduidade

            ' This is the last assignment. Up to here only the in-memory item has changed; Save
            ' writes the row.
            item.ValorMinimoAssiduidadeParaNotas = varValorMinimoAssiduidadeParaNotas

            ' Outside a web request HttpContext.Current is Nothing, so the name of the thread's
            ' current principal is used instead. Whichever name is chosen is the user name passed
            ' to Save.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' During a web request, the request user's identity name is the userName argument
                ' to Save.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Outside a request, the identity name of Thread.CurrentPrincipal is passed to
                ' Save in the same way.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        ''' <summary>
        ''' Callers must pass the full record, not just the fields they mean to change. The
        ''' parameters are not nullable, so this method can never set a column to null. A 0 for
        ''' varFk_Escola or a 1900-01-01 date is written as that value.
        ''' </summary>
        Public Shared Sub Update(ByVal varPk_AnoLectivo As Integer, ByVal varFk_Escola As Integer, ByVal varAno As Integer, ByVal varAnoLectivoX As String, ByVal varActivo As Boolean, ByVal varPeriodoActivo As Integer, ByVal varP1DataInicio As DateTime, ByVal varP1DataFim As DateTime, ByVal varP2DataInicio As DateTime, ByVal varP2DataFim As DateTime, ByVal varP3DataInicio As DateTime, ByVal varP3DataFim As DateTime, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String, ByVal varNumMinutosTempoLetivo As Double, ByVal varDisponivelParaConsulta As Boolean, ByVal varPublicarNotas1P As Boolean, ByVal varPublicarNotas2P As Boolean, ByVal varPublicarNotas3P As Boolean, ByVal varBloquearNotasPelaAssiduidade As Boolean, ByVal varValorMinimoAssiduidadeParaNotas As Double)
            ' The same constructor as Insert, so the item counts as new until IsNew is cleared
            ' below.
            Dim item As New AnoLectivo()

            ' The key goes through the ordinary setter. Once IsNew is cleared below, this value
            ' selects the row that Save updates.
            item.Pk_AnoLectivo = varPk_AnoLectivo

            item.Fk_Escola = varFk_Escola

            item.Ano = varAno

            ' A Nothing label is written as null, so a caller changing only other fields must pass
            ' the current label back or lose it.
            item.AnoLectivoX = varAnoLectivoX

            item.Activo = varActivo

            item.PeriodoActivo = varPeriodoActivo

            item.P1DataInicio = varP1DataInicio

            item.P1DataFim = varP1DataFim

            item.P2DataInicio = varP2DataInicio

            item.P2DataFim = varP2DataFim

            item.P3DataInicio = varP3DataInicio

            item.P3DataFim = varP3DataFim

            ' Example: passing New DateTime(1900, 1, 1) stores 1900-01-01, and CreatedOnHasValue
            ' is then True for that row, even though CreatedOn reads the same as a null.
            item.CreatedOn = varCreatedOn

            item.CreatedBy = varCreatedBy

            item.ModifiedOn = varModifiedOn

            item.ModifiedBy = varModifiedBy

            item.NumMinutosTempoLetivo = varNumMinutosTempoLetivo

            item.DisponivelParaConsulta = varDisponivelParaConsulta

            item.PublicarNotas1P = varPublicarNotas1P

            item.PublicarNotas2P = varPublicarNotas2P

            item.PublicarNotas3P = varPublicarNotas3P

            item.BloquearNotasPelaAssiduidade = varBloquearNotasPelaAssiduidade

            ' All 23 columns now hold caller values. The order of these assignments does not
            ' matter, because nothing reaches the database until Save.
            item.ValorMinimoAssiduidadeParaNotas = varValorMinimoAssiduidadeParaNotas

            ' The item was built with New(), which marks it new. Clearing IsNew makes Save update
            ' the existing row with key varPk_AnoLectivo instead of inserting. No row is read
            ' first, so every column is overwritten with the arguments given, CreatedOn and
            ' CreatedBy included.
            item.IsNew = False
            ' Same user selection as Insert. The web user is preferred whenever a request context
            ' exists.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' Save receives the request user name, exactly as in Insert.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Outside a request, the thread principal's name is passed instead, matching
                ' Insert.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

    End Class
End Namespace
