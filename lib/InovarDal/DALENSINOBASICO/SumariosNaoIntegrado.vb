Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumariosNaoIntegrados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumariosNaoIntegrado
		Inherits ActiveRecord(Of SumariosNaoIntegrado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Calls SetSQLProps before SetDefaults so that the shared table schema exists before any
		''' default values are applied. MarkNew then flags the instance as not yet stored, so a
		''' later save through ActiveRecord inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. Passing True
		''' applies ForceDefaults instead. Passing False leaves every column unset apart from the
		''' new-record mark.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column-value constructors, so each of them starts
		''' from the same SetDefaults state before any loading happens.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Builds the schema and applies defaults before LoadByKey, so the load maps onto a known
		''' column set. The record is not marked new, so it is treated as an existing row. The key
		''' is typed Object, but the primary key column is declared DbType.Int32.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column and value rather than by key. Take columnName from the Columns
		''' structure, for example Columns.Fk_Turma, which holds the exact stored name "FK_Turma".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema. It only delegates to
		''' GetTableSchema, whose initialization guard makes repeated calls cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. Because of this, shared
		''' members such as CreateQuery and the typed column properties work even before any
		''' instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the table definition only once, behind the IsSchemaInitialized guard, and adds
		''' the columns in a fixed order. The typed column properties read Schema.Columns by
		''' position from 0 to 15, so inserting or reordering a column here shifts every later index
		''' and makes those properties return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderEnsinoBasico". The
				' same provider name is used when the schema is registered at the end of this
				' method, so the two must stay identical.
				Dim schema As New TableSchema.Table("P_SumariosNaoIntegrados", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Primary key marked AutoIncrement, so its value comes from the database on insert
				' rather than being set by the caller. It is also the only column declared
				' non-nullable.
				Dim colvarPk_SumarioNaoIntegrado As New TableSchema.TableColumn(schema)
				colvarPk_SumarioNaoIntegrado.ColumnName = "PK_SumarioNaoIntegrado"
				colvarPk_SumarioNaoIntegrado.DataType = DbType.Int32
				colvarPk_SumarioNaoIntegrado.MaxLength = 0
				colvarPk_SumarioNaoIntegrado.AutoIncrement = True
				colvarPk_SumarioNaoIntegrado.IsNullable = False
				colvarPk_SumarioNaoIntegrado.IsPrimaryKey = True
				colvarPk_SumarioNaoIntegrado.IsForeignKey = False
				colvarPk_SumarioNaoIntegrado.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumarioNaoIntegrado)

				Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
				colvarDataGravacao.ColumnName = "DataGravacao"
				colvarDataGravacao.DataType = DbType.DateTime
				colvarDataGravacao.MaxLength = 0
				colvarDataGravacao.AutoIncrement = False
				colvarDataGravacao.IsNullable = True
				colvarDataGravacao.IsPrimaryKey = False
				colvarDataGravacao.IsForeignKey = False
				colvarDataGravacao.IsReadOnly = False
				schema.Columns.Add(colvarDataGravacao)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				' A MaxLength of 0 on this and the other String columns means the schema records
				' no length limit for them.
				Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
				colvarDescricaoSumario.ColumnName = "DescricaoSumario"
				colvarDescricaoSumario.DataType = DbType.String
				colvarDescricaoSumario.MaxLength = 0
				colvarDescricaoSumario.AutoIncrement = False
				colvarDescricaoSumario.IsNullable = True
				colvarDescricaoSumario.IsPrimaryKey = False
				colvarDescricaoSumario.IsForeignKey = False
				colvarDescricaoSumario.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSumario)

				' None of the FK_ columns is flagged IsForeignKey, so this schema records no
				' relation to any other table; these columns are plain nullable integers as far as
				' the schema is concerned.
				Dim colvarFk_DisciplinaDoSumario As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaDoSumario.ColumnName = "FK_DisciplinaDoSumario"
				colvarFk_DisciplinaDoSumario.DataType = DbType.Int32
				colvarFk_DisciplinaDoSumario.MaxLength = 0
				colvarFk_DisciplinaDoSumario.AutoIncrement = False
				colvarFk_DisciplinaDoSumario.IsNullable = True
				colvarFk_DisciplinaDoSumario.IsPrimaryKey = False
				colvarFk_DisciplinaDoSumario.IsForeignKey = False
				colvarFk_DisciplinaDoSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaDoSumario)

				Dim colvarFk_OfertaTurnoDoSumario As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoDoSumario.ColumnName = "FK_OfertaTurnoDoSumario"
				colvarFk_OfertaTurnoDoSumario.DataType = DbType.Int32
				colvarFk_OfertaTurnoDoSumario.MaxLength = 0
				colvarFk_OfertaTurnoDoSumario.AutoIncrement = False
				colvarFk_OfertaTurnoDoSumario.IsNullable = True
				colvarFk_OfertaTurnoDoSumario.IsPrimaryKey = False
				colvarFk_OfertaTurnoDoSumario.IsForeignKey = False
				colvarFk_OfertaTurnoDoSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoDoSumario)

				Dim colvarFk_ProfessorAQuemVaiSubstituir As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorAQuemVaiSubstituir.ColumnName = "FK_ProfessorAQuemVaiSubstituir"
				colvarFk_ProfessorAQuemVaiSubstituir.DataType = DbType.Int32
				colvarFk_ProfessorAQuemVaiSubstituir.MaxLength = 0
				colvarFk_ProfessorAQuemVaiSubstituir.AutoIncrement = False
				colvarFk_ProfessorAQuemVaiSubstituir.IsNullable = True
				colvarFk_ProfessorAQuemVaiSubstituir.IsPrimaryKey = False
				colvarFk_ProfessorAQuemVaiSubstituir.IsForeignKey = False
				colvarFk_ProfessorAQuemVaiSubstituir.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorAQuemVaiSubstituir)

				Dim colvarFk_ProfessorDoSumario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDoSumario.ColumnName = "FK_ProfessorDoSumario"
				colvarFk_ProfessorDoSumario.DataType = DbType.Int32
				colvarFk_ProfessorDoSumario.MaxLength = 0
				colvarFk_ProfessorDoSumario.AutoIncrement = False
				colvarFk_ProfessorDoSumario.IsNullable = True
				colvarFk_ProfessorDoSumario.IsPrimaryKey = False
				colvarFk_ProfessorDoSumario.IsForeignKey = False
				colvarFk_ProfessorDoSumario.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDoSumario)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' HoraInicio and HoraTermo are declared as DbType.String, not as a time type, so
				' the schema applies no time format or ordering rule to them.
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				Dim colvarSumarioAulasConjuntas As New TableSchema.TableColumn(schema)
				colvarSumarioAulasConjuntas.ColumnName = "SumarioAulasConjuntas"
				colvarSumarioAulasConjuntas.DataType = DbType.String
				colvarSumarioAulasConjuntas.MaxLength = 0
				colvarSumarioAulasConjuntas.AutoIncrement = False
				colvarSumarioAulasConjuntas.IsNullable = True
				colvarSumarioAulasConjuntas.IsPrimaryKey = False
				colvarSumarioAulasConjuntas.IsForeignKey = False
				colvarSumarioAulasConjuntas.IsReadOnly = False
				schema.Columns.Add(colvarSumarioAulasConjuntas)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarFk_DisciplinaSubstituida As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaSubstituida.ColumnName = "FK_DisciplinaSubstituida"
				colvarFk_DisciplinaSubstituida.DataType = DbType.Int32
				colvarFk_DisciplinaSubstituida.MaxLength = 0
				colvarFk_DisciplinaSubstituida.AutoIncrement = False
				colvarFk_DisciplinaSubstituida.IsNullable = True
				colvarFk_DisciplinaSubstituida.IsPrimaryKey = False
				colvarFk_DisciplinaSubstituida.IsForeignKey = False
				colvarFk_DisciplinaSubstituida.IsReadOnly = False
				schema.Columns.Add(colvarFk_DisciplinaSubstituida)

				Dim colvarFk_OfertaTurnoDiscSubstituida As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoDiscSubstituida.ColumnName = "FK_OfertaTurnoDiscSubstituida"
				colvarFk_OfertaTurnoDiscSubstituida.DataType = DbType.Int32
				colvarFk_OfertaTurnoDiscSubstituida.MaxLength = 0
				colvarFk_OfertaTurnoDiscSubstituida.AutoIncrement = False
				colvarFk_OfertaTurnoDiscSubstituida.IsNullable = True
				colvarFk_OfertaTurnoDiscSubstituida.IsPrimaryKey = False
				colvarFk_OfertaTurnoDiscSubstituida.IsForeignKey = False
				colvarFk_OfertaTurnoDiscSubstituida.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoDiscSubstituida)

				Dim colvarNumeroSumario As New TableSchema.TableColumn(schema)
				colvarNumeroSumario.ColumnName = "NumeroSumario"
				colvarNumeroSumario.DataType = DbType.Int32
				colvarNumeroSumario.MaxLength = 0
				colvarNumeroSumario.AutoIncrement = False
				colvarNumeroSumario.IsNullable = True
				colvarNumeroSumario.IsPrimaryKey = False
				colvarNumeroSumario.IsForeignKey = False
				colvarNumeroSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSumario)

				' Assigning BaseSchema is what lets the Schema property skip rebuilding on later
				' calls. AddSchema then registers the same table object with the named provider
				' under "P_SumariosNaoIntegrados".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumariosNaoIntegrados", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema means a query can be created first, and it still triggers the lazy
		''' schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null mapping, because the column is declared
		''' non-nullable. That is also why it has no HasValue companion property.
		''' </summary>
		<XmlAttribute("Pk_SumarioNaoIntegrado")> _
		Public Property Pk_SumarioNaoIntegrado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioNaoIntegrado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioNaoIntegrado, value)
			End Set
		End Property

		''' <summary>
		''' A null column is read back as 1900-01-01. A stored date of 1900-01-01 therefore looks
		''' the same as null through this getter; use DataGravacaoHasValue to tell the two apart.
		''' The setter always stores a non-null date.
		''' </summary>
		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null. Setting True only writes 1900-01-01 when the column is
		''' currently null, and it leaves an existing date untouched. Example: with the column null,
		''' setting True stores 1900-01-01, after which this property returns True and DataGravacao
		''' returns 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null mapping as DataGravacao: null reads as 1900-01-01, and DataSumarioHasValue
		''' tells a real value apart from that placeholder.
		''' </summary>
		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		''' <summary>
		''' False clears the date to null. True fills in 1900-01-01 only when the column is null, so
		''' a real date already present is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String columns pass null through as Nothing, with no placeholder. That is why no
		''' HasValue property exists for them.
		''' </summary>
		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		''' <summary>
		''' Null is read as 0, so code that treats 0 as meaning "no discipline" depends on that
		''' placeholder. Fk_DisciplinaDoSumarioHasValue separates null from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_DisciplinaDoSumario")> _
		Public Property Fk_DisciplinaDoSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaDoSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaDoSumario, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0, which is then written as an actual 0 rather than
		''' null. Setting True when a value already exists changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaDoSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaDoSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaDoSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaDoSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaDoSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null is read as 0. Use Fk_OfertaTurnoDoSumarioHasValue to tell null apart from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurnoDoSumario")> _
		Public Property Fk_OfertaTurnoDoSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDoSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoDoSumario, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoDoSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDoSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDoSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoDoSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoDoSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same 0-for-null mapping as the other integer columns; check
		''' Fk_ProfessorAQuemVaiSubstituirHasValue before relying on a 0.
		''' </summary>
		<XmlAttribute("Fk_ProfessorAQuemVaiSubstituir")> _
		Public Property Fk_ProfessorAQuemVaiSubstituir() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAQuemVaiSubstituir)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorAQuemVaiSubstituir, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True stores 0 only if the column is null, and keeps any existing
		''' value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorAQuemVaiSubstituirHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAQuemVaiSubstituir) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAQuemVaiSubstituir)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorAQuemVaiSubstituir, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorAQuemVaiSubstituir, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null is read as 0. The setter always stores a non-null integer, so assigning 0 does not
		''' clear the column; only the HasValue setter with False writes null.
		''' </summary>
		<XmlAttribute("Fk_ProfessorDoSumario")> _
		Public Property Fk_ProfessorDoSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDoSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDoSumario, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorDoSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDoSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDoSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDoSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDoSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null is read as 0. Fk_TurmaHasValue distinguishes a missing value from an explicit 0.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only if the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text is read and written unchanged, with null passed through as Nothing. Nothing in this
		''' class checks its format or compares it with HoraTermo.
		''' </summary>
		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		''' <summary>
		''' Text as stored, with null passed through as Nothing.
		''' </summary>
		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		''' <summary>
		''' Text as stored, with no null placeholder.
		''' </summary>
		<XmlAttribute("SumarioAulasConjuntas")> _
		Public Property SumarioAulasConjuntas() As String
			Get
				Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioAulasConjuntas, value)
			End Set
		End Property

		''' <summary>
		''' Null is read as 1900-01-01, like the other date columns. CreatedOnHasValue tells a real
		''' value apart from the placeholder.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 1900-01-01 only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null is read as 0. Fk_DisciplinaSubstituidaHasValue separates a null column from a
		''' stored 0.
		''' </summary>
		<XmlAttribute("Fk_DisciplinaSubstituida")> _
		Public Property Fk_DisciplinaSubstituida() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSubstituida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaSubstituida, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaSubstituidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSubstituida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaSubstituida)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaSubstituida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaSubstituida, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null is read as 0. Check Fk_OfertaTurnoDiscSubstituidaHasValue before treating 0 as a
		''' real value.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurnoDiscSubstituida")> _
		Public Property Fk_OfertaTurnoDiscSubstituida() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDiscSubstituida)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoDiscSubstituida, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 0 only if the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoDiscSubstituidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDiscSubstituida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoDiscSubstituida)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoDiscSubstituida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoDiscSubstituida, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null is read as 0, so an unset summary number and a stored 0 look the same here. Use
		''' NumeroSumarioHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("NumeroSumario")> _
		Public Property NumeroSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroSumario, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True fills in 0 only when it is null, and leaves an
		''' existing number unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroSumario, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads Schema.Columns by position, so the lazy schema build
		''' also runs here. The indexes follow the order of the Columns.Add calls in GetTableSchema,
		''' where PK_SumarioNaoIntegrado is added first and so sits at index 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioNaoIntegradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaDoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoDoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorAQuemVaiSubstituirColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaSubstituidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoDiscSubstituidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
			Get
				' Index 15 is the last of the 16 columns, because NumeroSumario is the final
				' column added in GetTableSchema.
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the stored column names used by every GetColumnValue and SetColumnValue call.
		''' Several differ in case from the property names, for example property Fk_Turma maps to
		''' "FK_Turma", so use these fields rather than property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Each string here must match the ColumnName set for that column in GetTableSchema, or
			''' reads and writes will target a column the schema does not have.
			''' </summary>
			Public Shared Pk_SumarioNaoIntegrado As String = "PK_SumarioNaoIntegrado"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared Fk_DisciplinaDoSumario As String = "FK_DisciplinaDoSumario"
			Public Shared Fk_OfertaTurnoDoSumario As String = "FK_OfertaTurnoDoSumario"
			Public Shared Fk_ProfessorAQuemVaiSubstituir As String = "FK_ProfessorAQuemVaiSubstituir"
			Public Shared Fk_ProfessorDoSumario As String = "FK_ProfessorDoSumario"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Fk_DisciplinaSubstituida As String = "FK_DisciplinaSubstituida"
			Public Shared Fk_OfertaTurnoDiscSubstituida As String = "FK_OfertaTurnoDiscSubstituida"
			Public Shared NumeroSumario As String = "NumeroSumario"
		End Structure
#End Region
	End Class
End Namespace
