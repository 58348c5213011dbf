Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_AreaParametroCurriculoDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AreaParametroCurriculoDisciplina
		Inherits ActiveRecord(Of AreaParametroCurriculoDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs the shared schema setup first, because column reads and writes depend on it. It
		''' then applies the column defaults through the base class and marks the record as new, so
		''' a later save is treated as a new row rather than an update of an existing one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults at all are applied, so every column
		''' starts unset. Unlike the parameterless constructor, this path never calls SetDefaults;
		''' the True path calls ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Adds nothing to SetDefaults; it is the single point the other constructors call to apply
		''' the column defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first and then overwritten by whatever LoadByKey reads for the given
		''' primary key value. MarkNew is not called here, so the record's state comes from the
		''' load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Same order as the key constructor, but the row is located by matching columnName to
		''' columnValue. Pass one of the names in the Columns structure, such as Columns.Codigo, so
		''' the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Can be called repeatedly, because GetTableSchema builds the schema only while
		''' IsSchemaInitialized is false. Every constructor calls it before touching a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when this is read before any instance exists, for example
		''' from a typed column property or CreateQuery. After the first build it returns the cached
		''' BaseSchema.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard means the table definition is built and registered with the provider only
			' once for this type; later calls do nothing.
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used for AddSchema at the end of this
				' method, or the schema is registered with a different provider than the one the
				' table uses.
				Dim schema As New TableSchema.Table("C_AreaParametroCurriculoDisciplina", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Columns.Add calls fixes each column's position, which the typed
				' column properties read by index: PK_AreaParametroCurriculoDisciplina is 0,
				' AbreviaturaArea 1, and so on up to OrdemArea at 7. Inserting or moving a column
				' here shifts every index after it.
				Dim colvarPk_AreaParametroCurriculoDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_AreaParametroCurriculoDisciplina.ColumnName = "PK_AreaParametroCurriculoDisciplina"
				colvarPk_AreaParametroCurriculoDisciplina.DataType = DbType.Int32
				colvarPk_AreaParametroCurriculoDisciplina.MaxLength = 0
				' The key is auto-increment and not nullable, which is why its property reads a
				' plain Integer with no HasValue companion.
				colvarPk_AreaParametroCurriculoDisciplina.AutoIncrement = True
				colvarPk_AreaParametroCurriculoDisciplina.IsNullable = False
				colvarPk_AreaParametroCurriculoDisciplina.IsPrimaryKey = True
				colvarPk_AreaParametroCurriculoDisciplina.IsForeignKey = False
				colvarPk_AreaParametroCurriculoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_AreaParametroCurriculoDisciplina)

				Dim colvarAbreviaturaArea As New TableSchema.TableColumn(schema)
				colvarAbreviaturaArea.ColumnName = "AbreviaturaArea"
				colvarAbreviaturaArea.DataType = DbType.String
				colvarAbreviaturaArea.MaxLength = 0
				colvarAbreviaturaArea.AutoIncrement = False
				' Nullable string column; its property hands back Nothing unchanged, so no
				' HasValue companion is needed.
				colvarAbreviaturaArea.IsNullable = True
				colvarAbreviaturaArea.IsPrimaryKey = False
				colvarAbreviaturaArea.IsForeignKey = False
				colvarAbreviaturaArea.IsReadOnly = False
				schema.Columns.Add(colvarAbreviaturaArea)

				Dim colvarAnoLectivoAreaParametro As New TableSchema.TableColumn(schema)
				colvarAnoLectivoAreaParametro.ColumnName = "AnoLectivoAreaParametro"
				colvarAnoLectivoAreaParametro.DataType = DbType.Int32
				colvarAnoLectivoAreaParametro.MaxLength = 0
				colvarAnoLectivoAreaParametro.AutoIncrement = False
				colvarAnoLectivoAreaParametro.IsNullable = True
				colvarAnoLectivoAreaParametro.IsPrimaryKey = False
				colvarAnoLectivoAreaParametro.IsForeignKey = False
				colvarAnoLectivoAreaParametro.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoAreaParametro)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarDescricaoArea As New TableSchema.TableColumn(schema)
				colvarDescricaoArea.ColumnName = "DescricaoArea"
				colvarDescricaoArea.DataType = DbType.String
				colvarDescricaoArea.MaxLength = 0
				colvarDescricaoArea.AutoIncrement = False
				colvarDescricaoArea.IsNullable = True
				colvarDescricaoArea.IsPrimaryKey = False
				colvarDescricaoArea.IsForeignKey = False
				colvarDescricaoArea.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoArea)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarOrdemArea As New TableSchema.TableColumn(schema)
				colvarOrdemArea.ColumnName = "OrdemArea"
				colvarOrdemArea.DataType = DbType.Int32
				colvarOrdemArea.MaxLength = 0
				colvarOrdemArea.AutoIncrement = False
				colvarOrdemArea.IsNullable = True
				colvarOrdemArea.IsPrimaryKey = False
				colvarOrdemArea.IsForeignKey = False
				colvarOrdemArea.IsReadOnly = False
				schema.Columns.Add(colvarOrdemArea)

				' BaseSchema is set before registration, and the Schema property tests BaseSchema
				' to decide whether to build.
				BaseSchema = schema
				' Registers the schema with the provider under the table name, so the provider can
				' find the schema by that name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_AreaParametroCurriculoDisciplina", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so a query can be created even before any record has
		''' been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name is the property name, while the database lookup uses
		''' Columns.Pk_AreaParametroCurriculoDisciplina, whose value is spelled with an upper-case
		''' PK.
		''' </summary>
		<XmlAttribute("Pk_AreaParametroCurriculoDisciplina")> _
		Public Property Pk_AreaParametroCurriculoDisciplina() As Integer
			Get
				' Read as a non-nullable Integer, matching the column's IsNullable = False.
				Return GetColumnValue(Of Integer)(Columns.Pk_AreaParametroCurriculoDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AreaParametroCurriculoDisciplina, value)
			End Set
		End Property

		<XmlAttribute("AbreviaturaArea")> _
		Public Property AbreviaturaArea() As String
			Get
				Return GetColumnValue(Of String)(Columns.AbreviaturaArea)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AbreviaturaArea, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivoAreaParametro")> _
		Public Property AnoLectivoAreaParametro() As Integer
			Get
				' The Integer property cannot hold null, so a null column reads as 0. Callers that
				' must tell a stored 0 from a missing value should check
				' AnoLectivoAreaParametroHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoAreaParametro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivoAreaParametro, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for the nullable column. XmlIgnore keeps it out of XML output, so only
		''' the value attribute is serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoAreaParametroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoAreaParametro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only if the column is currently
				' null, and leaves an existing value untouched. For example, with the column null,
				' setting True stores 0; with the column holding 2009, setting True keeps 2009.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoAreaParametro)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoAreaParametro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoAreaParametro, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("DescricaoArea")> _
		Public Property DescricaoArea() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoArea)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoArea, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A null school key reads as 0, the same as a stored 0; Fk_EscolaHasValue is the
				' only way to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False clears the column to null, and
				' True fills in 0 only when it is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("OrdemArea")> _
		Public Property OrdemArea() As Integer
			Get
				' OrdemArea is nullable Int32; null becomes 0 here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemArea)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemArea, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemAreaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemArea) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For example, clearing with False and then setting True leaves OrdemArea at 0,
				' not its earlier value, because the old value is lost once null is written.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemArea)
				If Not value Then
					SetColumnValue(Columns.OrdemArea, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemArea, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 depends on the primary key being the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_AreaParametroCurriculoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoAreaParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last column added; keep these indexes in step with the add order.
		''' </summary>
		Public Shared ReadOnly Property OrdemAreaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by GetColumnValue and SetColumnValue, so property
		''' code never spells a column name inline.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field, which this unused
			''' field provides.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_AreaParametroCurriculoDisciplina As String = "PK_AreaParametroCurriculoDisciplina"
			Public Shared AbreviaturaArea As String = "AbreviaturaArea"
			Public Shared AnoLectivoAreaParametro As String = "AnoLectivoAreaParametro"
			Public Shared Codigo As String = "Codigo"
			Public Shared DescricaoArea As String = "DescricaoArea"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared OrdemArea As String = "OrdemArea"
		End Structure
#End Region
	End Class
End Namespace
